Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Updates a version 185 of INTER_SERVICES database to version 186
''' </summary>
Friend NotInheritable Class Version0185To0186Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        ' 185 is the version this step expects to find, and 186 is the one it leaves.
        MyBase.New(InterServicesDataWorker.NewInstance _
                   , New InterServicesDataChecker _
                   , 185 _
                   , 186)
    End Sub

    ''' <summary>
    ''' Fill bag with commands.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Order matters here. ExtraData must exist before AddNewReferences inserts CIMF with a
        ' value for it.
        Update_REF_DIVERS()
        ' Inserts the COTESP, COSELE and COSSTY codes and the IPGMI category that the new
        ' prestations and Create_Cotisation2026 refer to.
        AddNewReferences()
        ' Runs before Update_Various_Procedures because the altered checks read EspeceRegroupement
        ' through the view rebuilt here.
        Maj_FAC_COMPL_COTISATION()
        ' Creates dbo.sp_extract_cheptel_for_cotisation_SuiviApcaEtOC with CREATE, so this command
        ' fails if a procedure of that name already exists. From FAC_COMPL_COTISATION the
        ' procedure reads only IdComplCotisation, NumeroTiers and CdTypeCotisation. This step does
        ' not add, drop or alter any of those columns. The procedure reads neither view, so it
        ' needs nothing that Maj_FAC_COMPL_COTISATION builds.
        Create_Procedure_ExtractionMixte()
        ' Every procedure in this method is re-issued with ALTER, so each one must already exist.
        ' Each ALTER replaces the whole body, so a later change to any of them must restate its
        ' full text. The Bellemex query selects from V_FAC_FACTURE, which exists again only after
        ' Maj_FAC_COMPL_COTISATION has recreated it. That query therefore also depends on that
        ' method running first.
        Update_Various_Procedures()
        ' Last, because it relies on the codes from AddNewReferences and on the COMODE groupings
        ' set by Update_REF_DIVERS.
        Create_Cotisation2026()
    End Sub

    ''' <summary>
    ''' Tags each COMODE counting mode with the ESPREG grouping of the animals it bills: 'B' bovine,
    ''' 'Z' small ruminant, 'V' poultry. An update naming a ValRef that does not exist changes
    ''' nothing and raises no error. COMODE codes not listed keep the value the new column starts
    ''' with.
    ''' </summary>
    Private Sub Update_REF_DIVERS()
        ' Must exist before the updates below and before the CIMF insert in AddNewReferences,
        ' which writes it. One character holds one grouping code.
        EnqueueCreateColumn("dbo", "REF_DIVERS", "ExtraData", "varchar(1)", True)

        ' 'B' block: bovine counting modes, including FIEB, SQ, SMVT, N10F, N10H, BN98, BR2C,
        ' R2EF, R2EH, FICP, VXCP and CVOB, which the 2026 type uses.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BN10';")
        ' BN98 is the counting mode that Create_Cotisation2026 pairs with the IPGBO tariff 'N98'.
        ' Each update in this block names a different ValRef, so the rows they touch do not
        ' overlap and their order changes nothing. They are listed in alphabetical order of
        ' ValRef. Each writes a single character, which fits the varchar(1) column. SQL Server
        ' would reject a longer value.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BN98';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BNAI';")
        ' BR2C is the mode the 2026 type prices with the IPGBO tariff 'R2'. R2EF and R2EH, further
        ' down, take 'R2_FDX' and 'R2_HDX' instead.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BR2C';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BR2E';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='BREB';")
        ' CVOB is the mode the 2026 type bills with the CIEEQ tariff 'BOVINS'. The same string is
        ' also a CodePrestation that AddNewReferences closes for ATMRU. That is a different table,
        ' and this update only touches the REF_DIVERS row whose CodeRef is 'COMODE'.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='CVOB';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIAS';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIBF';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIBG';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIC2';")
        ' FICP is inserted in the 2026 type with the CPB tariff 'COTIS' and a QuantiteFixe of
        ' 1.000. It is one of four fixed-quantity articles, with FIEB, FIOC and DOOC.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FICP';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FICS';")
        ' FIEB is the first article the 2026 type inserts. It is priced with the IPGBO tariff
        ' 'FORF_ELEVA' and has a QuantiteFixe of 1.000.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIEB';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIED';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIEL';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIFD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIGD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='FIIP';")
        ' ValRef lengths differ: 'LB' here and 'SQ' further down have two characters. The WHERE
        ' tests equality, so 'LB' matches only that code and not LBAS, LBC2 or the other codes
        ' that start with it. Each of those has its own update.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LB';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBAS';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBC2';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBCL';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBCS';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBFD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBGD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBHC';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='LBRE';")
        ' N10F, and N10H on the next line, are the modes the 2026 type prices with the IPGBO
        ' tariffs 'N10_FDX' and 'N10_HDX'. Neither has a fixed quantity.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='N10F';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='N10H';")
        ' R2EF, and R2EH on the next line, take the IPGBO tariffs 'R2_FDX' and 'R2_HDX' in the
        ' 2026 type, alongside BR2C on 'R2'.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='R2EF';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='R2EH';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='REBO';")
        ' SMVT takes the IPGBO tariff 'SAISIE_MVT' in the 2026 type and has no fixed quantity.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SMVT';")
        ' SQ is priced with the IPGBO tariff 'COT_IPG' in the 2026 type. The match is exact, so
        ' each SQ-prefixed code below needs its own update.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQ';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQAJ';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQAS';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQAV';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQAX';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQC2';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQCD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQCS';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQFD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQFM';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQGA';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQGD';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='SQRE';")
        ' VXCP closes the 'B' block. The 2026 type prices it with the CPB tariff 'COTIS_VX' and no
        ' fixed quantity, next to FICP on 'COTIS'.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'B' WHERE CodeRef='COMODE' AND ValRef='VXCP';")

        ' 'Z' block: small-ruminant modes, among them FIOC, DOOC, CIOR, CIOE, CICR and CICE, which
        ' the 2026 type uses.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CICE';")
        ' CICR is priced with the CIEEQ tariff 'CAP_REPRO' in the 2026 type. CICE, just above,
        ' takes 'CAP_ENGR'.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CICR';")
        ' CIOE takes the CIEEQ tariff 'OV_ENGR', and CIOR, on the next line, takes 'OV_REPRO'.
        ' These four CIEEQ modes are the last articles the 2026 type inserts, after CVOB on
        ' 'BOVINS'.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CIOE';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CIOR';")
        ' CVOC and CVOO share their first three letters with CVOB in the 'B' block and CVOV in the
        ' 'V' block. Even so, each ValRef sits in exactly one block, so no update in this method
        ' overwrites another.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CVOC';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='CVOO';")
        ' DOOC is inserted in the 2026 type with the IPGOC tariff 'SAI_DOC_CI' and a QuantiteFixe
        ' of 1.000.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='DOOC';")
        ' FIOC takes the IPGOC tariff 'FORF_ELEV', also with a QuantiteFixe of 1.000. The bovine
        ' flat-rate article FIEB looks up 'FORF_ELEVA' under IPGBO, so the two lookups differ in
        ' both category and reference.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='FIOC';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='FIOF';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='FIOG';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='FIRT';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='OCFM';")
        ' This is the last 'Z' code. No ESPREG row exists yet when these updates run, because
        ' AddNewReferences inserts them afterwards. Nothing in this step ties ExtraData to ESPREG,
        ' so that order causes no failure.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'Z' WHERE CodeRef='COMODE' AND ValRef='OCGD';")

        ' 'V' block: poultry modes. None of them appears in the 2026 type.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'V' WHERE CodeRef='COMODE' AND ValRef='CDVO';")
        ' 'V' is also the grouping the EspeceRegroupement backfill gives cotisations whose type
        ' Espece is 'VO'. The MvtBovins check always drops such cotisations. The other two bovine
        ' checks drop them unless @ShowNonBovin is 1.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'V' WHERE CodeRef='COMODE' AND ValRef='CVOV';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = 'V' WHERE CodeRef='COMODE' AND ValRef='FIVO';")

        ' '*' is not one of the ESPREG values added in AddNewReferences, so looking these two up
        ' in ESPREG finds nothing.
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = '*' WHERE CodeRef='COMODE' AND ValRef='FIXE';")
        Enqueue("UPDATE dbo.REF_DIVERS SET ExtraData = '*' WHERE CodeRef='COMODE' AND ValRef='REMI';")
    End Sub

    ''' <summary>
    ''' Adds the codes and billing items for the mixed cotisation. It ends the separate bovine and
    ''' ovine/caprine prestations on the day before the new ones start. None of these inserts checks
    ''' for an existing row, so a second run would attempt duplicates.
    ''' </summary>
    Private Sub AddNewReferences()
        ' The only COMODE code grouped as 'M'. The 2026 type uses it as an article with no tariff.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, ExtraData) VALUES ('COMODE','CIMF','C.V.O Forfait - Mixte B/O/C','M');")
        ' 'MI' is the Espece the 2026 type is created with.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COTESP','MI','Mixte (B, O, C)');")
        ' 'SQOC' is the ModeSelection of the 2026 type.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSELE','SQOC','SQ Bovins et OC actifs à la date de recherche');")
        ' 'COMI' is both the TypeSpecial of the new prestations and the SousTypeCotisation of the
        ' 2026 type.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COMI','Cotisation bovins/ovins/caprins');")

        ' Must come before the two inserts below, which use IPGMI as their CdCategorie.
        Enqueue("INSERT INTO dbo.FAC_CATEGORIE_PRESTATIONS (IdCategorie, CdOrganisme, LibCategorie, EstTypeSpecial, PrefixeCategorieBellemex) " & Environment.NewLine &
                " VALUES " & Environment.NewLine &
                "('IPGMI','CAIAE','I.P.G Bovins/Ovins/Caprins',0,'IPG');")

        ' Valid from 2026-01-01 with no end date, the day after the replaced CAIAE items are
        ' closed below.
        Enqueue("INSERT INTO dbo.FAC_PRESTATIONS (CodePrestation, CdOrganisme, CdCategorie, LibPrestation, LibForPrint, DtDebValidite, DtFinValidite, TypeSpecial, TauxRemisePrelAuto, Groupe) " & Environment.NewLine &
                " VALUES " & Environment.NewLine &
                "('COT_MI','CAIAE','IPGMI','Cotisation annuelle Bovins/Ovins/Caprins','Cotisation annuelle Bovins/Ovins/Caprins','2026-01-01',NULL,'COMI',0,'IPG');")
        ' Together with COT_MI above, this item takes over from the four CAIAE items closed just
        ' below, so the bovine and ovine/caprine pairs each become one mixed item. The insert
        ' supplies no IdPrestation, and nothing in this step reads the new key back.
        Enqueue("INSERT INTO dbo.FAC_PRESTATIONS (CodePrestation, CdOrganisme, CdCategorie, LibPrestation, LibForPrint, DtDebValidite, DtFinValidite, TypeSpecial, TauxRemisePrelAuto, Groupe) " & Environment.NewLine &
                " VALUES " & Environment.NewLine &
                "('CIE_MI','CAIAE','IPGMI','Cotisation CIE Bovins/Ovins/Caprins','Cotisation CIE Bovins/Ovins/Caprins','2026-01-01',NULL,'COMI',0,'IPG');")
        ' Closes the replaced CAIAE items on 2025-12-31, so exactly one set is valid on any date.
        ' Only open items are touched; an item already closed keeps its end date.
        Enqueue("UPDATE dbo.FAC_PRESTATIONS SET DtFinValidite = '2025-12-31' WHERE CodePrestation IN ('COT_BOV','COT_OC','CIE_BOV', 'CIE_OC') AND DtFinValidite IS NULL AND CdOrganisme = 'CAIAE';")

        ' The ATMRU counterpart, under category CVO and with no Groupe.
        Enqueue("INSERT INTO dbo.FAC_PRESTATIONS (CodePrestation, CdOrganisme, CdCategorie, LibPrestation, LibForPrint, DtDebValidite, DtFinValidite, TypeSpecial, TauxRemisePrelAuto, Groupe) " & Environment.NewLine &
                " VALUES " & Environment.NewLine &
                "('CIEMI','ATMRU','CVO','C.I.E Bovins/Ovins/Caprins','C.I.E annuelle Bovins/Ovins/Caprins','2026-01-01',NULL,'COMI',0,NULL);")
        ' Same closing rule for the ATMRU items replaced by CIEMI.
        Enqueue("UPDATE dbo.FAC_PRESTATIONS SET DtFinValidite = '2025-12-31' WHERE CodePrestation IN ('CVOB','CVOOC') AND DtFinValidite IS NULL AND CdOrganisme = 'ATMRU';")

        ' Grouping codes used by FAC_COMPL_COTISATION.EspeceRegroupement and COMODE ExtraData. 'M'
        ' is the mixed grouping that the bovine checks treat like 'B'.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ESPREG','B','Bovins');")
        ' 'Z' matches what Update_REF_DIVERS has already written into the small-ruminant COMODE
        ' rows. It is also what the backfill in Maj_FAC_COMPL_COTISATION gives cotisations whose
        ' type Espece is 'OC'.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ESPREG','Z','Petits ruminants');")
        ' 'M' is the one grouping the EspeceRegroupement backfill never produces, because no type
        ' Espece maps to it there. It reaches COMODE ExtraData only through the CIMF insert above.
        ' It reaches FAC_COMPL_COTISATION only through callers of Action_FAC_COMPL_COTISATION.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ESPREG','M','Mixte');")
        ' The backfill gives 'V' to cotisations of Espece 'VO'. The NOT NULL EspeceRegroupement
        ' column built in Maj_FAC_COMPL_COTISATION gets no check or foreign key against these
        ' ESPREG rows. It therefore accepts any single character, including letters not listed
        ' here.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ESPREG','V','Volailles');")
    End Sub

    ''' <summary>
    ''' Replaces the per-species CVO and forfait flags with two merged flags, adds the species
    ''' grouping, and rebuilds the write procedure and the two views around those columns. The order
    ''' is fixed: views dropped, new columns filled from old ones, old columns dropped, grouping
    ''' tightened, then procedure and views recreated.
    ''' </summary>
    Private Sub Maj_FAC_COMPL_COTISATION()
        ' Both views are WITH SCHEMABINDING, so while they exist SQL Server refuses to drop or
        ' alter the FAC_COMPL_COTISATION columns they name. They are dropped before the column
        ' changes below and recreated at the end of this method. V_FAC_FACTURE_COTISATION reads
        ' from V_FAC_FACTURE, so it goes first, because an object cannot be dropped while a
        ' schema-bound view still references it.
        EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
        ' Dropped second and recreated first further down, because the cotisation view is built on
        ' it and schema binding needs it in place when that view is created.
        EnqueueDropView("dbo.V_FAC_FACTURE", True)

        ' The updates that follow only ever write 1, so a row matching none of the old flags keeps
        ' whatever value this column is created with.
        EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecCieEquarrissage", "bit", True, False, "0")
        ' These four updates fold the four old CVO flags into one, so a row gets 1 if any of them
        ' is 1. Example: AvecCvoBovins 0 and AvecCvoOvins 1 give AvecCieEquarrissage 1. Rows where
        ' all four are 0 or NULL are never touched here. All four must run before the drops below,
        ' which destroy the source values.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecCieEquarrissage = 1 WHERE AvecCvoBovins = 1;")
        ' A row already set by the previous statement is set to 1 again and stays unchanged. The
        ' four updates therefore give the same result in any order among themselves. A NULL old
        ' flag fails the '= 1' test just as 0 does.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecCieEquarrissage = 1 WHERE AvecCvoOvins = 1;")
        ' Example: a row whose only flag at 1 is AvecCvoCaprins is reached first here, and the
        ' statements before and after this one leave it alone.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecCieEquarrissage = 1 WHERE AvecCvoCaprins = 1;")
        ' Example: a row with AvecCvoOvins 1 and AvecCvoOvinsCaprins 1 is set by two statements,
        ' and AvecCieEquarrissage ends at 1 either way. The merged flag no longer records which
        ' species carried it, and after the drops below nothing else does.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecCieEquarrissage = 1 WHERE AvecCvoOvinsCaprins = 1;")
        ' Dropping the old flags needs the schema-bound views gone, which is done at the top, and
        ' the copies above done. The procedure recreated below no longer takes or writes these
        ' columns.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecCvoBovins", True)
        ' The four drops only need to come after all four copies. Among themselves their order is
        ' free, because no statement after this point reads any of these columns.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecCvoOvins", True)
        ' The V_FAC_FACTURE_COTISATION recreated at the end of this method no longer lists any of
        ' these flags. The drops therefore do not block the views from being rebuilt.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecCvoCaprins", True)
        ' After this drop, none of the four merged CVO flags remains in the table. AvecCvoVolaille
        ' is not part of the merge and stays. The procedure below still takes it as a parameter
        ' and writes it.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecCvoOvinsCaprins", True)

        ' Same merge as for AvecCieEquarrissage. AvecForfaitCie becomes 1 when any of
        ' AvecForfaitCvoOC, AvecForfaitCvoBovins or AvecNewForfaitCvoOC was 1.
        EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecForfaitCie", "bit", True, False, "0")
        ' These follow the same pattern as the CVO merge. Each statement only raises rows to 1, so
        ' a row with all three old forfait flags at 0 or NULL keeps the column's starting value.
        ' Their order among the three does not matter.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitCie = 1 WHERE AvecForfaitCvoOC = 1;")
        ' AvecForfaitCvoBovins goes into the same merged flag as the two ovine/caprine forfaits.
        ' AvecForfaitBovins and AvecForfaitOC are separate columns. This step leaves them
        ' untouched, and they stay in the table, the procedure and the view.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitCie = 1 WHERE AvecForfaitCvoBovins = 1;")
        ' Example: with AvecForfaitCvoOC 0, AvecForfaitCvoBovins NULL and AvecNewForfaitCvoOC 1,
        ' the two statements above leave AvecForfaitCie at its starting value, and this statement
        ' sets it to 1.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitCie = 1 WHERE AvecNewForfaitCvoOC = 1;")
        ' Only after the three copies above, because once these columns are dropped this step has
        ' no other source for the old forfait values.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecForfaitCvoOC", True)
        ' The three drops depend only on the three copies above, not on each other. None of these
        ' columns appears in the recreated views or procedure.
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecForfaitCvoBovins", True)
        EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "AvecNewForfaitCvoOC", True)

        ' Added without NOT NULL because the table already holds rows and no grouping is known for
        ' them yet. Adding a NOT NULL column with no default to a populated table would fail. The
        ' updates below fill it, and it is tightened afterwards.
        EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "EspeceRegroupement", "varchar(1)", True)
        ' Backfill from the species of the cotisation type: 'BO' gives 'B', 'OC' gives 'Z' and
        ' 'VO' gives 'V'.
        Enqueue("UPDATE c" & Environment.NewLine &
                "SET c.EspeceRegroupement = 'B'" & Environment.NewLine &
                "FROM dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                "INNER JOIN dbo.FAC_TYPE_COTISATION t ON (c.CdTypeCotisation = t.IdTypeCotisation)" & Environment.NewLine &
                "WHERE t.Espece = 'BO';")
        ' This uses the same join as the 'B' update, mapping Espece 'OC' to 'Z'. 'Z' is also the
        ' letter Update_REF_DIVERS gives the small-ruminant counting modes, so the COMODE tags and
        ' the cotisation grouping share one set of codes.
        Enqueue("UPDATE c" & Environment.NewLine &
                "SET c.EspeceRegroupement = 'Z'" & Environment.NewLine &
                "FROM dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                "INNER JOIN dbo.FAC_TYPE_COTISATION t ON (c.CdTypeCotisation = t.IdTypeCotisation)" & Environment.NewLine &
                "WHERE t.Espece = 'OC';")
        ' Espece 'VO' maps to 'V'. Unless @ShowNonBovin is 1, the bovine checks in
        ' Update_Various_Procedures keep only 'B' and 'M'. Rows set here, and rows set to 'Z'
        ' above, are therefore left out of those checks by default.
        Enqueue("UPDATE c" & Environment.NewLine &
                "SET c.EspeceRegroupement = 'V'" & Environment.NewLine &
                "FROM dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                "INNER JOIN dbo.FAC_TYPE_COTISATION t ON (c.CdTypeCotisation = t.IdTypeCotisation)" & Environment.NewLine &
                "WHERE t.Espece = 'VO';")
        ' Must come after the three updates above. The column becomes char(1) NOT NULL, and the
        ' ALTER fails if any row is still NULL. That happens to a row whose type has an Espece
        ' other than BO, OC or VO, or whose CdTypeCotisation matches no type. From here on, every
        ' insert through Action_FAC_COMPL_COTISATION has to supply a grouping.
        Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EspeceRegroupement char(1) NOT NULL;")

        ' Re-issued after the column changes so it writes AvecCieEquarrissage, AvecForfaitCie and
        ' EspeceRegroupement and no longer names the dropped flags. A caller still passing an old
        ' flag by name fails. None of the parameters has a default, so every caller must now pass
        ' the three new ones. @EspeceRegroupement is declared as char with no length, which T-SQL
        ' reads as char(1). A NULL there makes insert and update fail now that the column is NOT
        ' NULL. @MODE 'I' inserts and returns the new key in @IdComplCotisation through
        ' SCOPE_IDENTITY. 'U' rewrites every column except DtCreation for the given key, and 'D'
        ' deletes that row. Any other mode does nothing and raises no error.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
                        "       @TypeTiers int," & Environment.NewLine &
                        "       @CdAnnee char(2)," & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @TypeFacture char(1)," & Environment.NewLine &
                        "       @Commentaire varchar(255)," & Environment.NewLine &
                        "       @Categorie varchar(4)," & Environment.NewLine &
                        "       @AdhNotifElectronique bit," & Environment.NewLine &
                        "       @SectCL varchar(3)," & Environment.NewLine &
                        "       @DtEditLivreBovin datetime," & Environment.NewLine &
                        "       @NbBovins decimal(6,2)," & Environment.NewLine &
                        "       @NbPagesLivreBovin tinyint," & Environment.NewLine &
                        "       @NbMvtPapier int," & Environment.NewLine &
                        "       @NbMvtElectronique int," & Environment.NewLine &
                        "       @NbMvtIgnore int," & Environment.NewLine &
                        "       @AvecRemise bit," & Environment.NewLine &
                        "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
                        "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                        "       @AvecPartASDA bit," & Environment.NewLine &
                        "       @AvecPartGDS bit," & Environment.NewLine &
                        "       @AvecPartFDSEA bit," & Environment.NewLine &
                        "       @AvecPartEDE bit," & Environment.NewLine &
                        "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
                        "       @AvecRemboursementN98 bit," & Environment.NewLine &
                        "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
                        "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
                        "       @UbeVache decimal(6,2)," & Environment.NewLine &
                        "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
                        "       @AvecForfaitBovins bit," & Environment.NewLine &
                        "       @AvecNbBovins bit," & Environment.NewLine &
                        "       @AvecForfaitOC bit," & Environment.NewLine &
                        "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                        "       @OvinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
                        "       @OvinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
                        "       @CaprinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
                        "       @CaprinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
                        "       @OvinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @CaprinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @DtValeur datetime," & Environment.NewLine &
                        "       @NumDetenteur varchar(12)," & Environment.NewLine &
                        "       @ModeNbBovins varchar(4)," & Environment.NewLine &
                        "       @AvecAboNotifElec bit," & Environment.NewLine &
                        "       @EstAboEstElevageBovin bit," & Environment.NewLine &
                        "       @EstAboEstElevageOvin bit," & Environment.NewLine &
                        "       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
                        "       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
                        "       @EstAboFTP bit," & Environment.NewLine &
                        "       @AvecAboCPB bit," & Environment.NewLine &
                        "       @AvecDocCircOC bit," & Environment.NewLine &
                        "       @NbDocCircOC int," & Environment.NewLine &
                        "       @CdTransfertDetteAtm int," & Environment.NewLine &
                        "       @AvecForfaitElevageBovin bit," & Environment.NewLine &
                        "       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine &
                        "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                        "       @AvecCvoVolaille bit," & Environment.NewLine &
                        "       @AvecPartCaisseSolidarite2 bit," & Environment.NewLine &
                        "       @AvecFactBouclesN10 bit," & Environment.NewLine &
                        "       @NbBouclesN10HDX smallint," & Environment.NewLine &
                        "       @NbBouclesN10FDX smallint," & Environment.NewLine &
                        "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
                        "       @NbBouclesR2HDX smallint," & Environment.NewLine &
                        "       @NbBouclesR2FDX smallint," & Environment.NewLine &
                        "       @NumeroTiers varchar(16)," & Environment.NewLine &
                        "       @CdComplCotisTrfAtm int," & Environment.NewLine &
                        "       @CdOrganismePrest char(5)," & Environment.NewLine &
                        "       @AvecPartGdsAsdaRech bit," & Environment.NewLine &
                        "       @AvecPartFMSE bit," & Environment.NewLine &
                        "       @AvecPartCaisseCoupDur bit," & Environment.NewLine &
                        "       @AvecForfaitElevageOcGds bit," & Environment.NewLine &
                        "       @AvecPartGdsOC bit," & Environment.NewLine &
                        "       @AvecPartFmseOC bit," & Environment.NewLine &
                        "       @OvinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @OvinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @CaprinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @CaprinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                        "       @AvecPartAsdaVerte bit," & Environment.NewLine &
                        "       @AvecPartAsdaJaune bit," & Environment.NewLine &
                        "       @AvecPartAsdaVerteJaune bit," & Environment.NewLine &
                        "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine &
                        "       @NbCaisseCoupDurVolaille decimal(9,3)," & Environment.NewLine &
                        "       @AvecFactMouvements bit," & Environment.NewLine &
                        "       @DtMinAboNotifBovin datetime," & Environment.NewLine &
                        "       @AvecFactBouclesNaisBov bit," & Environment.NewLine &
                        "       @AvecFactBouclesR2 bit," & Environment.NewLine &
                        "       @AvecFactBouclesN98 bit," & Environment.NewLine &
                        "       @NbBouclesN98 smallint," & Environment.NewLine &
                        "       @AvecFactBouclesR2Conv bit," & Environment.NewLine &
                        "       @NbBouclesR2Conv smallint," & Environment.NewLine &
                        "       @AvecFactVeauxCPB bit," & Environment.NewLine &
                        "       @NbVeauxCPB smallint," & Environment.NewLine &
                        "       @AvecCieEquarrissage bit," & Environment.NewLine &
                        "       @AvecForfaitCie bit," & Environment.NewLine &
                        "       @EspeceRegroupement char" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "                   (TypeTiers," & Environment.NewLine &
                        "                    CdAnnee," & Environment.NewLine &
                        "                    CdOrganisme," & Environment.NewLine &
                        "                    CdTypeCotisation," & Environment.NewLine &
                        "                    TypeFacture," & Environment.NewLine &
                        "                    DtCreation," & Environment.NewLine &
                        "                    Commentaire," & Environment.NewLine &
                        "                    Categorie," & Environment.NewLine &
                        "                    AdhNotifElectronique," & Environment.NewLine &
                        "                    SectCL," & Environment.NewLine &
                        "                    DtEditLivreBovin," & Environment.NewLine &
                        "                    NbBovins," & Environment.NewLine &
                        "                    NbPagesLivreBovin," & Environment.NewLine &
                        "                    NbMvtPapier," & Environment.NewLine &
                        "                    NbMvtElectronique," & Environment.NewLine &
                        "                    NbMvtIgnore," & Environment.NewLine &
                        "                    AvecRemise," & Environment.NewLine &
                        "                    QuantiteRemise," & Environment.NewLine &
                        "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                        "                    AvecPartASDA," & Environment.NewLine &
                        "                    AvecPartGDS," & Environment.NewLine &
                        "                    AvecPartFDSEA," & Environment.NewLine &
                        "                    AvecPartEDE," & Environment.NewLine &
                        "                    AvecPartCaisseSolidarite," & Environment.NewLine &
                        "                    AvecRemboursementN98," & Environment.NewLine &
                        "                    NbTotalN98," & Environment.NewLine &
                        "                    NbRemboursementN98," & Environment.NewLine &
                        "                    UbeVache," & Environment.NewLine &
                        "                    UbeAutreBovins," & Environment.NewLine &
                        "                    AvecForfaitBovins," & Environment.NewLine &
                        "                    AvecNbBovins," & Environment.NewLine &
                        "                    AvecForfaitOC," & Environment.NewLine &
                        "                    AnneeRecensementOC," & Environment.NewLine &
                        "                    OvinsLaitReproducteurs," & Environment.NewLine &
                        "                    OvinsViandeReproducteurs," & Environment.NewLine &
                        "                    CaprinsLaitReproducteurs," & Environment.NewLine &
                        "                    CaprinsViandeReproducteurs," & Environment.NewLine &
                        "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
                        "                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
                        "                    DtValeur," & Environment.NewLine &
                        "                    NumDetenteur," & Environment.NewLine &
                        "                    ModeNbBovins," & Environment.NewLine &
                        "                    AvecAboNotifElec," & Environment.NewLine &
                        "                    EstAboEstElevageBovin," & Environment.NewLine &
                        "                    EstAboEstElevageOvin," & Environment.NewLine &
                        "                    EstAboSiteNeutreBovin," & Environment.NewLine &
                        "                    EstAboSiteNeutreOvin," & Environment.NewLine &
                        "                    EstAboFTP," & Environment.NewLine &
                        "                    AvecAboCPB," & Environment.NewLine &
                        "                    AvecDocCircOC," & Environment.NewLine &
                        "                    NbDocCircOC," & Environment.NewLine &
                        "                    CdTransfertDetteAtm," & Environment.NewLine &
                        "                    AvecForfaitElevageBovin," & Environment.NewLine &
                        "                    AvecForfaitElevageBovinGDS," & Environment.NewLine &
                        "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                        "                    AvecCvoVolaille," & Environment.NewLine &
                        "                    AvecPartCaisseSolidarite2," & Environment.NewLine &
                        "                    AvecFactBouclesN10," & Environment.NewLine &
                        "                    NbBouclesN10HDX," & Environment.NewLine &
                        "                    NbBouclesN10FDX," & Environment.NewLine &
                        "                    AvecFactBouclesR2Elec," & Environment.NewLine &
                        "                    NbBouclesR2HDX," & Environment.NewLine &
                        "                    NbBouclesR2FDX," & Environment.NewLine &
                        "                    NumeroTiers," & Environment.NewLine &
                        "                    CdComplCotisTrfAtm," & Environment.NewLine &
                        "                    CdOrganismePrest," & Environment.NewLine &
                        "                    AvecPartGdsAsdaRech," & Environment.NewLine &
                        "                    AvecPartFMSE," & Environment.NewLine &
                        "                    AvecPartCaisseCoupDur," & Environment.NewLine &
                        "                    AvecForfaitElevageOcGds," & Environment.NewLine &
                        "                    AvecPartGdsOC," & Environment.NewLine &
                        "                    AvecPartFmseOC," & Environment.NewLine &
                        "                    OvinsLaitNesAnneePassee," & Environment.NewLine &
                        "                    OvinsViandeNesAnneePassee," & Environment.NewLine &
                        "                    CaprinsLaitNesAnneePassee," & Environment.NewLine &
                        "                    CaprinsViandeNesAnneePassee," & Environment.NewLine &
                        "                    AvecPartAsdaVerte," & Environment.NewLine &
                        "                    AvecPartAsdaJaune," & Environment.NewLine &
                        "                    AvecPartAsdaVerteJaune," & Environment.NewLine &
                        "                    AvecCaisseCoupDurVolaille," & Environment.NewLine &
                        "                    NbCaisseCoupDurVolaille," & Environment.NewLine &
                        "                    AvecFactMouvements," & Environment.NewLine &
                        "                    DtMinAboNotifBovin," & Environment.NewLine &
                        "                    AvecFactBouclesNaisBov," & Environment.NewLine &
                        "                    AvecFactBouclesR2," & Environment.NewLine &
                        "                    AvecFactBouclesN98," & Environment.NewLine &
                        "                    NbBouclesN98," & Environment.NewLine &
                        "                    AvecFactBouclesR2Conv," & Environment.NewLine &
                        "                    NbBouclesR2Conv," & Environment.NewLine &
                        "                    AvecFactVeauxCPB," & Environment.NewLine &
                        "                    NbVeauxCPB," & Environment.NewLine &
                        "                    AvecCieEquarrissage," & Environment.NewLine &
                        "                    AvecForfaitCie," & Environment.NewLine &
                        "                    EspeceRegroupement)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@TypeTiers," & Environment.NewLine &
                        "                    @CdAnnee," & Environment.NewLine &
                        "                    @CdOrganisme," & Environment.NewLine &
                        "                    @CdTypeCotisation," & Environment.NewLine &
                        "                    @TypeFacture," & Environment.NewLine &
                        "                    GETDATE()," & Environment.NewLine &
                        "                    @Commentaire," & Environment.NewLine &
                        "                    @Categorie," & Environment.NewLine &
                        "                    @AdhNotifElectronique," & Environment.NewLine &
                        "                    @SectCL," & Environment.NewLine &
                        "                    @DtEditLivreBovin," & Environment.NewLine &
                        "                    @NbBovins," & Environment.NewLine &
                        "                    @NbPagesLivreBovin," & Environment.NewLine &
                        "                    @NbMvtPapier," & Environment.NewLine &
                        "                    @NbMvtElectronique," & Environment.NewLine &
                        "                    @NbMvtIgnore," & Environment.NewLine &
                        "                    @AvecRemise," & Environment.NewLine &
                        "                    @QuantiteRemise," & Environment.NewLine &
                        "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                        "                    @AvecPartASDA," & Environment.NewLine &
                        "                    @AvecPartGDS," & Environment.NewLine &
                        "                    @AvecPartFDSEA," & Environment.NewLine &
                        "                    @AvecPartEDE," & Environment.NewLine &
                        "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
                        "                    @AvecRemboursementN98," & Environment.NewLine &
                        "                    @NbTotalN98," & Environment.NewLine &
                        "                    @NbRemboursementN98," & Environment.NewLine &
                        "                    @UbeVache," & Environment.NewLine &
                        "                    @UbeAutreBovins," & Environment.NewLine &
                        "                    @AvecForfaitBovins," & Environment.NewLine &
                        "                    @AvecNbBovins," & Environment.NewLine &
                        "                    @AvecForfaitOC," & Environment.NewLine &
                        "                    @AnneeRecensementOC," & Environment.NewLine &
                        "                    @OvinsLaitReproducteurs," & Environment.NewLine &
                        "                    @OvinsViandeReproducteurs," & Environment.NewLine &
                        "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
                        "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
                        "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
                        "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
                        "                    @DtValeur," & Environment.NewLine &
                        "                    @NumDetenteur," & Environment.NewLine &
                        "                    @ModeNbBovins," & Environment.NewLine &
                        "                    @AvecAboNotifElec," & Environment.NewLine &
                        "                    @EstAboEstElevageBovin," & Environment.NewLine &
                        "                    @EstAboEstElevageOvin," & Environment.NewLine &
                        "                    @EstAboSiteNeutreBovin," & Environment.NewLine &
                        "                    @EstAboSiteNeutreOvin," & Environment.NewLine &
                        "                    @EstAboFTP," & Environment.NewLine &
                        "                    @AvecAboCPB," & Environment.NewLine &
                        "                    @AvecDocCircOC," & Environment.NewLine &
                        "                    @NbDocCircOC," & Environment.NewLine &
                        "                    @CdTransfertDetteAtm," & Environment.NewLine &
                        "                    @AvecForfaitElevageBovin," & Environment.NewLine &
                        "                    @AvecForfaitElevageBovinGDS," & Environment.NewLine &
                        "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                        "                    @AvecCvoVolaille," & Environment.NewLine &
                        "                    @AvecPartCaisseSolidarite2," & Environment.NewLine &
                        "                    @AvecFactBouclesN10," & Environment.NewLine &
                        "                    @NbBouclesN10HDX," & Environment.NewLine &
                        "                    @NbBouclesN10FDX," & Environment.NewLine &
                        "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
                        "                    @NbBouclesR2HDX," & Environment.NewLine &
                        "                    @NbBouclesR2FDX," & Environment.NewLine &
                        "                    @NumeroTiers," & Environment.NewLine &
                        "                    @CdComplCotisTrfAtm," & Environment.NewLine &
                        "                    @CdOrganismePrest," & Environment.NewLine &
                        "                    @AvecPartGdsAsdaRech," & Environment.NewLine &
                        "                    @AvecPartFMSE," & Environment.NewLine &
                        "                    @AvecPartCaisseCoupDur," & Environment.NewLine &
                        "                    @AvecForfaitElevageOcGds," & Environment.NewLine &
                        "                    @AvecPartGdsOC," & Environment.NewLine &
                        "                    @AvecPartFmseOC," & Environment.NewLine &
                        "                    @OvinsLaitNesAnneePassee," & Environment.NewLine &
                        "                    @OvinsViandeNesAnneePassee," & Environment.NewLine &
                        "                    @CaprinsLaitNesAnneePassee," & Environment.NewLine &
                        "                    @CaprinsViandeNesAnneePassee," & Environment.NewLine &
                        "                    @AvecPartAsdaVerte," & Environment.NewLine &
                        "                    @AvecPartAsdaJaune," & Environment.NewLine &
                        "                    @AvecPartAsdaVerteJaune," & Environment.NewLine &
                        "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine &
                        "                    @NbCaisseCoupDurVolaille," & Environment.NewLine &
                        "                    @AvecFactMouvements," & Environment.NewLine &
                        "                    @DtMinAboNotifBovin," & Environment.NewLine &
                        "                    @AvecFactBouclesNaisBov," & Environment.NewLine &
                        "                    @AvecFactBouclesR2," & Environment.NewLine &
                        "                    @AvecFactBouclesN98," & Environment.NewLine &
                        "                    @NbBouclesN98," & Environment.NewLine &
                        "                    @AvecFactBouclesR2Conv," & Environment.NewLine &
                        "                    @NbBouclesR2Conv," & Environment.NewLine &
                        "                    @AvecFactVeauxCPB," & Environment.NewLine &
                        "                    @NbVeauxCPB," & Environment.NewLine &
                        "                    @AvecCieEquarrissage," & Environment.NewLine &
                        "                    @AvecForfaitCie," & Environment.NewLine &
                        "                    @EspeceRegroupement)" & Environment.NewLine &
                        "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                        "                CdAnnee=@CdAnnee," & Environment.NewLine &
                        "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                        "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                        "                TypeFacture=@TypeFacture," & Environment.NewLine &
                        "                Commentaire=@Commentaire," & Environment.NewLine &
                        "                Categorie=@Categorie," & Environment.NewLine &
                        "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
                        "                SectCL=@SectCL," & Environment.NewLine &
                        "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                        "                NbBovins=@NbBovins," & Environment.NewLine &
                        "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
                        "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
                        "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
                        "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
                        "                AvecRemise=@AvecRemise," & Environment.NewLine &
                        "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
                        "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                        "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
                        "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
                        "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
                        "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
                        "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
                        "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                        "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
                        "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
                        "                UbeVache=@UbeVache," & Environment.NewLine &
                        "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
                        "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
                        "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
                        "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
                        "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
                        "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
                        "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
                        "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
                        "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
                        "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
                        "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
                        "                DtValeur=@DtValeur," & Environment.NewLine &
                        "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                        "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
                        "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
                        "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
                        "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
                        "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
                        "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
                        "                EstAboFTP=@EstAboFTP," & Environment.NewLine &
                        "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
                        "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                        "                NbDocCircOC=@NbDocCircOC," & Environment.NewLine &
                        "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
                        "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine &
                        "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine &
                        "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                        "                AvecCvoVolaille=@AvecCvoVolaille," & Environment.NewLine &
                        "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & Environment.NewLine &
                        "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
                        "                NbBouclesN10HDX=@NbBouclesN10HDX," & Environment.NewLine &
                        "                NbBouclesN10FDX=@NbBouclesN10FDX," & Environment.NewLine &
                        "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
                        "                NbBouclesR2HDX=@NbBouclesR2HDX," & Environment.NewLine &
                        "                NbBouclesR2FDX=@NbBouclesR2FDX," & Environment.NewLine &
                        "                NumeroTiers=@NumeroTiers," & Environment.NewLine &
                        "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & Environment.NewLine &
                        "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
                        "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & Environment.NewLine &
                        "                AvecPartFMSE=@AvecPartFMSE," & Environment.NewLine &
                        "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & Environment.NewLine &
                        "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & Environment.NewLine &
                        "                AvecPartGdsOC=@AvecPartGdsOC," & Environment.NewLine &
                        "                AvecPartFmseOC=@AvecPartFmseOC," & Environment.NewLine &
                        "                OvinsLaitNesAnneePassee=@OvinsLaitNesAnneePassee," & Environment.NewLine &
                        "                OvinsViandeNesAnneePassee=@OvinsViandeNesAnneePassee," & Environment.NewLine &
                        "                CaprinsLaitNesAnneePassee=@CaprinsLaitNesAnneePassee," & Environment.NewLine &
                        "                CaprinsViandeNesAnneePassee=@CaprinsViandeNesAnneePassee," & Environment.NewLine &
                        "                AvecPartAsdaVerte=@AvecPartAsdaVerte," & Environment.NewLine &
                        "                AvecPartAsdaJaune=@AvecPartAsdaJaune," & Environment.NewLine &
                        "                AvecPartAsdaVerteJaune=@AvecPartAsdaVerteJaune," & Environment.NewLine &
                        "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine &
                        "                NbCaisseCoupDurVolaille=@NbCaisseCoupDurVolaille," & Environment.NewLine &
                        "                AvecFactMouvements=@AvecFactMouvements," & Environment.NewLine &
                        "                DtMinAboNotifBovin=@DtMinAboNotifBovin," & Environment.NewLine &
                        "                AvecFactBouclesNaisBov=@AvecFactBouclesNaisBov," & Environment.NewLine &
                        "                AvecFactBouclesR2=@AvecFactBouclesR2," & Environment.NewLine &
                        "                AvecFactBouclesN98=@AvecFactBouclesN98," & Environment.NewLine &
                        "                NbBouclesN98=@NbBouclesN98," & Environment.NewLine &
                        "                AvecFactBouclesR2Conv=@AvecFactBouclesR2Conv," & Environment.NewLine &
                        "                NbBouclesR2Conv=@NbBouclesR2Conv," & Environment.NewLine &
                        "                AvecFactVeauxCPB=@AvecFactVeauxCPB," & Environment.NewLine &
                        "                NbVeauxCPB=@NbVeauxCPB," & Environment.NewLine &
                        "                AvecCieEquarrissage=@AvecCieEquarrissage," & Environment.NewLine &
                        "                AvecForfaitCie=@AvecForfaitCie," & Environment.NewLine &
                        "                EspeceRegroupement=@EspeceRegroupement" & Environment.NewLine &
                        "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

        ' Schema binding is why every table carries its schema name and each REF_DIVERS subquery
        ' lists its columns instead of using *. The REF_DIVERS lookups, the prestation and the
        ' organisme are inner joins. An invoice whose TypeFacture, OrigineCreation, Statut,
        ' CdPrestation or CdOrganisme has no match is therefore missing from the view. A ValRef
        ' repeated under one CodeRef repeats the invoice. Statut must exist under both FASTAC and
        ' FASTAL. The billing request and the title are left joins, so ExerciceDemFact and the
        ' title columns are NULL when absent.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "  SELECT f.IdFacture," & Environment.NewLine &
                        "         f.TypeTiers," & Environment.NewLine &
                        "         f.NumeroTiers," & Environment.NewLine &
                        "         f.NumDetenteur," & Environment.NewLine &
                        "         f.TypeFacture," & Environment.NewLine &
                        "         f.Annee," & Environment.NewLine &
                        "         f.NumOrdre," & Environment.NewLine &
                        "         f.CdOrganisme," & Environment.NewLine &
                        "         f.Destinataire1," & Environment.NewLine &
                        "         f.Destinataire2," & Environment.NewLine &
                        "         f.ComplAdresse," & Environment.NewLine &
                        "         f.AdresseVoie," & Environment.NewLine &
                        "         f.DistribSpeciale," & Environment.NewLine &
                        "         f.CPostal," & Environment.NewLine &
                        "         f.Commune," & Environment.NewLine &
                        "         f.Pays," & Environment.NewLine &
                        "         f.DtCreation," & Environment.NewLine &
                        "         f.UserCreation," & Environment.NewLine &
                        "         f.OrigineCreation," & Environment.NewLine &
                        "         f.DtMiseEnFact," & Environment.NewLine &
                        "         f.CdDemandeFact," & Environment.NewLine &
                        "         df.Annee AS ExerciceDemFact," & Environment.NewLine &
                        "         f.DtLimitePaiement," & Environment.NewLine &
                        "         f.Annule," & Environment.NewLine &
                        "         f.DtValeur," & Environment.NewLine &
                        "         f.Statut," & Environment.NewLine &
                        "         f.DtAnnulation," & Environment.NewLine &
                        "         f.MotifAnnulation," & Environment.NewLine &
                        "         f.UserAnnulation," & Environment.NewLine &
                        "         f.Observations," & Environment.NewLine &
                        "         f.SectCL," & Environment.NewLine &
                        "         f.MoisCL," & Environment.NewLine &
                        "         f.DtRealisationPrestation," & Environment.NewLine &
                        "         f.CdCommande," & Environment.NewLine &
                        "         f.CdComplCotisation," & Environment.NewLine &
                        "         f.CdPrestation," & Environment.NewLine &
                        "         f.CdLotPaiements," & Environment.NewLine &
                        "         f.OrdreLotPaiements," & Environment.NewLine &
                        "         p.CodePrestation," & Environment.NewLine &
                        "         p.CdCategorie AS CategoriePrestation," & Environment.NewLine &
                        "         p.LibPrestation," & Environment.NewLine &
                        "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine &
                        "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine &
                        "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine &
                        "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine &
                        "         o.CodeComptabilite," & Environment.NewLine &
                        "         o.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine &
                        "         o.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine &
                        "         f.NbArticles," & Environment.NewLine &
                        "         f.BrutHT," & Environment.NewLine &
                        "         f.BrutTVA," & Environment.NewLine &
                        "         f.BrutTTC," & Environment.NewLine &
                        "         f.RemiseHT," & Environment.NewLine &
                        "         f.RemiseTVA," & Environment.NewLine &
                        "         f.RemiseTTC," & Environment.NewLine &
                        "         f.NetHT," & Environment.NewLine &
                        "         f.NetTVA," & Environment.NewLine &
                        "         f.NetTTC," & Environment.NewLine &
                        "         f.NbPaiements," & Environment.NewLine &
                        "         f.DerniereDatePaiement," & Environment.NewLine &
                        "         f.TotalPaye," & Environment.NewLine &
                        "         f.ResteAPayer," & Environment.NewLine &
                        "         f.CdBordereauATM," & Environment.NewLine &
                        "         f.CdMuseTitre," & Environment.NewLine &
                        "         f.AjustementSuiteTitre," & Environment.NewLine &
                        "         f.BellemexUserCreation," & Environment.NewLine &
                        "         tit.CdComptabilite," & Environment.NewLine &
                        "         tit.Exercice," & Environment.NewLine &
                        "         tit.DtTitre," & Environment.NewLine &
                        "         tit.NumTitre," & Environment.NewLine &
                        "         tit.ResteAPayer AS ResteAPayerTitre," & Environment.NewLine &
                        "         tit.TotalTTC AS TotalTtcTitre," & Environment.NewLine &
                        "         tit.DtDerniereRelance," & Environment.NewLine &
                        "         tit.NiveauRelance" & Environment.NewLine &
                        "  FROM (((((((dbo.FAC_FACTURE f" & Environment.NewLine &
                        "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                        "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                        "  LEFT JOIN dbo.FAC_DEMANDE_FACTURATION df ON f.CdDemandeFact = df.IdDemFact)" & Environment.NewLine &
                        "  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)" & Environment.NewLine &
                        "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                        "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                        "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                        "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

        ' Created after V_FAC_FACTURE, which it selects from. The inner join keeps only invoices
        ' linked to a FAC_COMPL_COTISATION row. TauxNotifElectronique is the electronic share of
        ' all movements, with NULL counts taken as 0. It returns 0 when there are no movements
        ' instead of dividing by zero. Example: 3 paper and 1 electronic give 1 / 4 = 0.25. Both
        ' operands are converted to decimal(5,0), so a total above 99999 overflows.
        ' NbElementsVolaille counts FAC_COMPL_COTISATION_VOLAILLES rows per cotisation and is 0
        ' when there are none. The bovine checks in Update_Various_Procedures filter on
        ' EspeceRegroupement through this view, so it must carry that column before they are
        ' altered.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "  SELECT f.IdFacture," & Environment.NewLine &
                        "         f.TypeTiers," & Environment.NewLine &
                        "         f.NumeroTiers," & Environment.NewLine &
                        "         f.NumDetenteur," & Environment.NewLine &
                        "         f.TypeFacture," & Environment.NewLine &
                        "         f.Annee," & Environment.NewLine &
                        "         f.NumOrdre," & Environment.NewLine &
                        "         f.CdOrganisme," & Environment.NewLine &
                        "         f.Destinataire1," & Environment.NewLine &
                        "         f.Destinataire2," & Environment.NewLine &
                        "         f.ComplAdresse," & Environment.NewLine &
                        "         f.AdresseVoie," & Environment.NewLine &
                        "         f.DistribSpeciale," & Environment.NewLine &
                        "         f.CPostal," & Environment.NewLine &
                        "         f.Commune," & Environment.NewLine &
                        "         f.Pays," & Environment.NewLine &
                        "         f.DtCreation," & Environment.NewLine &
                        "         f.UserCreation," & Environment.NewLine &
                        "         f.OrigineCreation," & Environment.NewLine &
                        "         f.DtMiseEnFact," & Environment.NewLine &
                        "         f.CdDemandeFact," & Environment.NewLine &
                        "         f.ExerciceDemFact," & Environment.NewLine &
                        "         f.DtLimitePaiement," & Environment.NewLine &
                        "         f.Annule," & Environment.NewLine &
                        "         f.DtValeur," & Environment.NewLine &
                        "         f.Statut," & Environment.NewLine &
                        "         f.DtAnnulation," & Environment.NewLine &
                        "         f.MotifAnnulation," & Environment.NewLine &
                        "         f.UserAnnulation," & Environment.NewLine &
                        "         f.Observations," & Environment.NewLine &
                        "         f.SectCL," & Environment.NewLine &
                        "         f.MoisCL," & Environment.NewLine &
                        "         f.DtRealisationPrestation," & Environment.NewLine &
                        "         f.CdCommande," & Environment.NewLine &
                        "         f.CdComplCotisation," & Environment.NewLine &
                        "         f.CdPrestation," & Environment.NewLine &
                        "         f.CdLotPaiements," & Environment.NewLine &
                        "         f.OrdreLotPaiements," & Environment.NewLine &
                        "         f.CodePrestation," & Environment.NewLine &
                        "         f.CategoriePrestation," & Environment.NewLine &
                        "         f.LibPrestation," & Environment.NewLine &
                        "         f.LibTypeFacture," & Environment.NewLine &
                        "         f.LibOrigineCreation," & Environment.NewLine &
                        "         f.LibStatutLong," & Environment.NewLine &
                        "         f.LibStatutCourt," & Environment.NewLine &
                        "         f.CodeComptabilite," & Environment.NewLine &
                        "         f.LibOrganismeNomCourt," & Environment.NewLine &
                        "         f.LibOrganismeNomLong," & Environment.NewLine &
                        "         f.NbArticles," & Environment.NewLine &
                        "         f.BrutHT," & Environment.NewLine &
                        "         f.BrutTVA," & Environment.NewLine &
                        "         f.BrutTTC," & Environment.NewLine &
                        "         f.RemiseHT," & Environment.NewLine &
                        "         f.RemiseTVA," & Environment.NewLine &
                        "         f.RemiseTTC," & Environment.NewLine &
                        "         f.NetHT," & Environment.NewLine &
                        "         f.NetTVA," & Environment.NewLine &
                        "         f.NetTTC," & Environment.NewLine &
                        "         f.NbPaiements," & Environment.NewLine &
                        "         f.DerniereDatePaiement," & Environment.NewLine &
                        "         f.TotalPaye," & Environment.NewLine &
                        "         f.ResteAPayer," & Environment.NewLine &
                        "         f.CdBordereauATM," & Environment.NewLine &
                        "         f.CdMuseTitre," & Environment.NewLine &
                        "         f.AjustementSuiteTitre," & Environment.NewLine &
                        "         f.BellemexUserCreation," & Environment.NewLine &
                        "         f.CdComptabilite," & Environment.NewLine &
                        "         f.Exercice," & Environment.NewLine &
                        "         f.DtTitre," & Environment.NewLine &
                        "         f.NumTitre," & Environment.NewLine &
                        "         f.TotalTtcTitre," & Environment.NewLine &
                        "         f.ResteAPayerTitre," & Environment.NewLine &
                        "         f.DtDerniereRelance," & Environment.NewLine &
                        "         f.NiveauRelance," & Environment.NewLine &
                        "         c.CdTypeCotisation," & Environment.NewLine &
                        "         c.Commentaire," & Environment.NewLine &
                        "         c.Categorie," & Environment.NewLine &
                        "         c.AdhNotifElectronique," & Environment.NewLine &
                        "         c.DtEditLivreBovin," & Environment.NewLine &
                        "         c.NbBovins," & Environment.NewLine &
                        "         c.NbPagesLivreBovin," & Environment.NewLine &
                        "         c.NbMvtPapier," & Environment.NewLine &
                        "         c.NbMvtElectronique," & Environment.NewLine &
                        "         c.NbMvtIgnore," & Environment.NewLine &
                        "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine &
                        "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine &
                        "          WHEN 0" & Environment.NewLine &
                        "          THEN 0" & Environment.NewLine &
                        "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine &
                        "          END) AS TauxNotifElectronique," & Environment.NewLine &
                        "         c.AvecRemise," & Environment.NewLine &
                        "         c.QuantiteRemise," & Environment.NewLine &
                        "         c.AvecRemiseNotifElectronique," & Environment.NewLine &
                        "         c.AvecPartASDA," & Environment.NewLine &
                        "         c.AvecPartGDS," & Environment.NewLine &
                        "         c.AvecPartFDSEA," & Environment.NewLine &
                        "         c.AvecPartEDE," & Environment.NewLine &
                        "         c.AvecPartCaisseSolidarite," & Environment.NewLine &
                        "         c.AvecRemboursementN98," & Environment.NewLine &
                        "         c.NbTotalN98," & Environment.NewLine &
                        "         c.NbRemboursementN98," & Environment.NewLine &
                        "         c.UbeVache," & Environment.NewLine &
                        "         c.UbeAutreBovins," & Environment.NewLine &
                        "         c.AvecForfaitBovins," & Environment.NewLine &
                        "         c.AvecNbBovins," & Environment.NewLine &
                        "         c.AvecForfaitOC," & Environment.NewLine &
                        "         c.AnneeRecensementOC," & Environment.NewLine &
                        "         c.OvinsLaitReproducteurs," & Environment.NewLine &
                        "         c.OvinsViandeReproducteurs," & Environment.NewLine &
                        "         c.CaprinsLaitReproducteurs," & Environment.NewLine &
                        "         c.CaprinsViandeReproducteurs," & Environment.NewLine &
                        "         c.OvinsEngraissesAnneePassee," & Environment.NewLine &
                        "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                        "         c.ModeNbBovins," & Environment.NewLine &
                        "         c.AvecAboNotifElec," & Environment.NewLine &
                        "         c.EstAboEstElevageBovin," & Environment.NewLine &
                        "         c.EstAboEstElevageOvin," & Environment.NewLine &
                        "         c.EstAboSiteNeutreBovin," & Environment.NewLine &
                        "         c.EstAboSiteNeutreOvin," & Environment.NewLine &
                        "         c.EstAboFTP," & Environment.NewLine &
                        "         c.AvecAboCPB," & Environment.NewLine &
                        "         c.AvecDocCircOC," & Environment.NewLine &
                        "         c.NbDocCircOC," & Environment.NewLine &
                        "         c.CdTransfertDetteAtm," & Environment.NewLine &
                        "         c.AvecForfaitElevageBovin," & Environment.NewLine &
                        "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine &
                        "         c.AvecForfaitElevageVolaille," & Environment.NewLine &
                        "         c.AvecCvoVolaille," & Environment.NewLine &
                        "         c.AvecPartCaisseSolidarite2," & Environment.NewLine &
                        "         c.AvecFactBouclesN10," & Environment.NewLine &
                        "         c.NbBouclesN10HDX," & Environment.NewLine &
                        "         c.NbBouclesN10FDX," & Environment.NewLine &
                        "         c.AvecFactBouclesR2Elec," & Environment.NewLine &
                        "         c.NbBouclesR2HDX," & Environment.NewLine &
                        "         c.NbBouclesR2FDX," & Environment.NewLine &
                        "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & Environment.NewLine &
                        "         c.CdComplCotisTrfAtm," & Environment.NewLine &
                        "         c.CdOrganismePrest," & Environment.NewLine &
                        "         c.AvecPartGdsAsdaRech," & Environment.NewLine &
                        "         c.AvecPartFMSE," & Environment.NewLine &
                        "         c.AvecPartCaisseCoupDur," & Environment.NewLine &
                        "         c.AvecForfaitElevageOcGds," & Environment.NewLine &
                        "         c.AvecPartGdsOC," & Environment.NewLine &
                        "         c.AvecPartFmseOC," & Environment.NewLine &
                        "         c.OvinsLaitNesAnneePassee," & Environment.NewLine &
                        "         c.OvinsViandeNesAnneePassee," & Environment.NewLine &
                        "         c.CaprinsLaitNesAnneePassee," & Environment.NewLine &
                        "         c.CaprinsViandeNesAnneePassee," & Environment.NewLine &
                        "         c.AvecCaisseCoupDurVolaille," & Environment.NewLine &
                        "         c.NbCaisseCoupDurVolaille," & Environment.NewLine &
                        "         c.AvecFactMouvements," & Environment.NewLine &
                        "         c.DtMinAboNotifBovin," & Environment.NewLine &
                        "         c.AvecFactBouclesNaisBov," & Environment.NewLine &
                        "         c.AvecFactBouclesR2," & Environment.NewLine &
                        "         c.AvecFactBouclesN98," & Environment.NewLine &
                        "         c.NbBouclesN98," & Environment.NewLine &
                        "         c.AvecFactBouclesR2Conv," & Environment.NewLine &
                        "         c.NbBouclesR2Conv," & Environment.NewLine &
                        "         c.AvecFactVeauxCPB," & Environment.NewLine &
                        "         c.NbVeauxCPB," & Environment.NewLine &
                        "         c.AvecCieEquarrissage," & Environment.NewLine &
                        "         c.AvecForfaitCie," & Environment.NewLine &
                        "         c.EspeceRegroupement" & Environment.NewLine &
                        "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                        "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                        "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                        "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                        "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                        "  ON vol.CdComplCotisation = c.IdComplCotisation;")
    End Sub

    ''' <summary>
    ''' Adds an extraction combining bovine SuiviAPCA herds with ovine/caprine herds active at a
    ''' date.
    ''' </summary>
    Private Sub Create_Procedure_ExtractionMixte()
        ' Combines two sources with a union. One is cheptels with a positive TBE003 value in
        ' @TrimestreSuiviAPCA. The other is cheptels with an 'O' or 'C' production started on or
        ' before @DtActifOC. With @OnlyActifDtJour 0, that production must still run after
        ' @DtActifOC or have no end; with 1, it must have no end at all. UNION removes duplicates,
        ' so a cheptel found both ways is kept once per Categorie. @AllowDoublon 0 drops cheptels
        ' that already have a FAC_COMPL_COTISATION of @CdTypeCotisation; 1 keeps them. A NULL
        ' Categorie counts as HCP, and categories other than CPL, CPV, HCP and CPLV are never
        ' returned. @FiltreCheptel is a LIKE pattern: '%' keeps all and NULL keeps none. NULL
        ' flags are not replaced here. A NULL @Adh flag excludes its category. A NULL
        ' @AllowDoublon returns nothing. A NULL @OnlyActifDtJour empties the ovine/caprine part.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_SuiviApcaEtOC" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @TrimestreSuiviAPCA varchar(6)," & Environment.NewLine &
                        "       @DtActifOC datetime," & Environment.NewLine &
                        "       @OnlyActifDtJour bit," & Environment.NewLine &
                        "       @AdhHCP bit," & Environment.NewLine &
                        "       @AdhCPL bit," & Environment.NewLine &
                        "       @AdhCPV bit," & Environment.NewLine &
                        "       @AdhCPLV bit," & Environment.NewLine &
                        "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                        "       @AllowDoublon bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmp_Moyenne /* Union des recherche de la moyenne suivi APCA et des éleveurs OC actifs à la date */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT c1.Cheptel," & Environment.NewLine &
                        "                c1.Categorie" & Environment.NewLine &
                        "         FROM EDE.belterex.QVAE s" & Environment.NewLine &
                        "         INNER JOIN EDE.belterex.CHS c1 ON c1.Cheptel = s.Cheptel" & Environment.NewLine &
                        "         WHERE ((s.Valeur > 0)" & Environment.NewLine &
                        "            AND (s.Critere = 'TBE003')" & Environment.NewLine &
                        "            AND (s.Periode = @TrimestreSuiviAPCA))" & Environment.NewLine &
                        "         GROUP BY c1.Cheptel, c1.Categorie" & Environment.NewLine &
                        "         UNION" & Environment.NewLine &
                        "         SELECT p.Cheptel," & Environment.NewLine &
                        "                c2.Categorie" & Environment.NewLine &
                        "         FROM EDE.belterex.PRD p" & Environment.NewLine &
                        "         INNER JOIN EDE.belterex.CHS c2 ON c2.Cheptel = p.Cheptel" & Environment.NewLine &
                        "         WHERE ((p.Espece IN ('O','C'))" & Environment.NewLine &
                        "            And (p.TDDebPr <= @DtActifOC)" & Environment.NewLine &
                        "            And (" & Environment.NewLine &
                        "                 ((@OnlyActifDtJour=0) And ((p.TDFinPr > @DtActifOC) or (p.TDFinPr IS NULL)))" & Environment.NewLine &
                        "                 or" & Environment.NewLine &
                        "                 ((@OnlyActifDtJour=1) And (p.TDFinPr IS NULL))" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "         GROUP BY p.Cheptel, c2.Categorie" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmp_Moyenne l" & Environment.NewLine &
                        "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine &
                        "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                        "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine &
                        "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmp_FiltreCotisation" & Environment.NewLine &
                        "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                        "     SELECT c.*" & Environment.NewLine &
                        "     FROM tmp_FiltreCategorie f" & Environment.NewLine &
                        "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                        "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine &
                        "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                        "     ORDER BY c.NumeroTiers;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Re-issues the three bovine checks so they select on EspeceRegroupement, counting mixed 'M'
    ''' cotisations as bovine. It also re-issues the Bellemex invoice query.
    ''' </summary>
    Private Sub Update_Various_Procedures()
        ' Re-issued so the bovine filter reads EspeceRegroupement. With @ShowNonBovin 0, only 'B'
        ' and mixed 'M' cotisations are checked; with 1, every grouping is. Each NULL flag is
        ' first set to 0, since a NULL flag would make its criterion unknown and silently empty.
        ' TauxMinRemiseNotifElectronique is stored as a percentage and divided by 100 to match the
        ' view's ratio, so 60 becomes 0.60. A type with no rate gives 0, and @CotisNoRemiseElec
        ' then matches nothing. NbBovinsCalcule counts animals that entered on or before
        ' @DtFinLivre and had not left by then. NbBovinsDtJour counts animals with no exit date.
        ' The right joins keep cotisations with no movements and leave those counts NULL, which is
        ' the empty-herd case. A NULL NbBovinsCalcule never satisfies the equal or different
        ' tests. The criteria are ORed in one query, so a cotisation meeting several appears once.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @DtFinLivre datetime," & Environment.NewLine &
                        "       @CotisOK bit," & Environment.NewLine &
                        "       @CotisMaisCheptVide bit," & Environment.NewLine &
                        "       @CotisCalcDifNb bit," & Environment.NewLine &
                        "       @CotisNoRemiseElec bit," & Environment.NewLine &
                        "       @CotisNoSaisieElec bit," & Environment.NewLine &
                        "       @ShowNonBovin bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                        "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                        "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                        "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                        "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                        "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine &
                        "     IF (@ShowNonBovin is NULL) SELECT @ShowNonBovin=0;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                        "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                        "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                        "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                        "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmpCotExtraite /* Recherche des cotisations bovines extraites et non mises en facturation */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                        "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (DtMiseEnFact is Null)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                ((@ShowNonBovin = 0 AND ((EspeceRegroupement = 'B') OR (EspeceRegroupement = 'M')))" & Environment.NewLine &
                        "                 OR" & Environment.NewLine &
                        "                 (@ShowNonBovin = 1)" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpAvecEffectifLB /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                        "                effLB.NbBovinsCalcule" & Environment.NewLine &
                        "         FROM (" & Environment.NewLine &
                        "               SELECT Cheptel," & Environment.NewLine &
                        "                      Count(Bovin) AS NbBovinsCalcule" & Environment.NewLine &
                        "               FROM EDE.belterex.MVT" & Environment.NewLine &
                        "               WHERE ((TDentree<=@DtFinLivre)" & Environment.NewLine &
                        "                      AND" & Environment.NewLine &
                        "                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & Environment.NewLine &
                        "                     )" & Environment.NewLine &
                        "               GROUP BY Cheptel" & Environment.NewLine &
                        "              ) AS effLB" & Environment.NewLine &
                        "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                        "         ON (TmpCotExtraite.NumeroTiers = effLB.Cheptel)" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT tmpAvecEffectifLB.*," & Environment.NewLine &
                        "                eff.NbBovinsDtJour" & Environment.NewLine &
                        "         FROM (" & Environment.NewLine &
                        "               SELECT Cheptel," & Environment.NewLine &
                        "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                        "               FROM EDE.belterex.MVT" & Environment.NewLine &
                        "               WHERE TDsortie Is Null" & Environment.NewLine &
                        "               GROUP BY Cheptel" & Environment.NewLine &
                        "              ) AS eff" & Environment.NewLine &
                        "         RIGHT JOIN tmpAvecEffectifLB" & Environment.NewLine &
                        "         ON (tmpAvecEffectifLB.NumeroTiers = eff.Cheptel)" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                        "     SELECT c.*," & Environment.NewLine &
                        "            res.NbBovinsCalcule," & Environment.NewLine &
                        "            res.NbBovinsDtJour," & Environment.NewLine &
                        "            res.TauxNotifElectronique" & Environment.NewLine &
                        "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                        "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                        "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine &
                        "           )" & Environment.NewLine &
                        "     ORDER BY NumeroTiers ASC;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

        ' Same shape as the LivreBovin check, but the computed herd is the QVAE value for
        ' criterion TBE003 in @PeriodeSuivi. When the type's NbBovinsArrondi is 1, the declared
        ' NbBovins is compared with ROUND(Valeur, 0), so 12.5 compares as 13; with 0, it is
        ' compared with the raw value. If NbBovinsArrondi is NULL, neither branch holds, and
        ' @CotisOK and @CotisCalcDifNb return nothing. A cotisation with no QVAE row has NULL
        ' computed values and cannot satisfy either comparison. Every QVAE row for a cheptel and
        ' period yields its own result row. Unlike the LivreBovin check, @CotisCalcDifNb here does
        ' not require animals present today.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @PeriodeSuivi varchar(6)," & Environment.NewLine &
                        "       @CotisOK bit," & Environment.NewLine &
                        "       @CotisMaisCheptVide bit," & Environment.NewLine &
                        "       @CotisCalcDifNb bit," & Environment.NewLine &
                        "       @CotisNoRemiseElec bit," & Environment.NewLine &
                        "       @CotisNoSaisieElec bit," & Environment.NewLine &
                        "       @ShowNonBovin bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                        "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                        "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                        "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                        "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                        "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine &
                        "     IF (@ShowNonBovin is NULL) SELECT @ShowNonBovin=0;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                        "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                        "                               FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                        "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                        "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     DECLARE @AvecArrondi bit;" & Environment.NewLine &
                        "     SET @AvecArrondi = (SELECT NbBovinsArrondi" & Environment.NewLine &
                        "                         FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                        "                         WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmpCotExtraite /* Recherche des cotisations bovines extraites et non mises en facturation */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                        "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (DtMiseEnFact is Null)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                ((@ShowNonBovin = 0 AND ((EspeceRegroupement = 'B') OR (EspeceRegroupement = 'M')))" & Environment.NewLine &
                        "                 OR" & Environment.NewLine &
                        "                 (@ShowNonBovin = 1)" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                        "                effSQ.NbBovinsCalcule," & Environment.NewLine &
                        "                effSQ.NbBovinsCalculeArrondi" & Environment.NewLine &
                        "         FROM (" & Environment.NewLine &
                        "               SELECT Cheptel," & Environment.NewLine &
                        "                      Valeur AS NbBovinsCalcule," & Environment.NewLine &
                        "                      ROUND(Valeur, 0) AS NbBovinsCalculeArrondi" & Environment.NewLine &
                        "               FROM EDE.belterex.QVAE" & Environment.NewLine &
                        "               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine &
                        "                       AND" & Environment.NewLine &
                        "                      (Critere='TBE003')" & Environment.NewLine &
                        "                     )" & Environment.NewLine &
                        "              ) AS effSQ" & Environment.NewLine &
                        "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                        "         ON (tmpCotExtraite.NumeroTiers = effSQ.Cheptel)" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine &
                        "                eff.NbBovinsDtJour" & Environment.NewLine &
                        "         FROM (" & Environment.NewLine &
                        "               SELECT Cheptel," & Environment.NewLine &
                        "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                        "               FROM EDE.belterex.MVT" & Environment.NewLine &
                        "               WHERE TDsortie Is Null" & Environment.NewLine &
                        "               GROUP BY Cheptel" & Environment.NewLine &
                        "              ) AS eff" & Environment.NewLine &
                        "         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine &
                        "         ON (tmpAvecEffectifSQ.NumeroTiers = eff.Cheptel)" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                        "     SELECT c.*," & Environment.NewLine &
                        "            res.NbBovinsCalcule," & Environment.NewLine &
                        "            res.NbBovinsCalculeArrondi," & Environment.NewLine &
                        "            res.NbBovinsDtJour," & Environment.NewLine &
                        "            res.TauxNotifElectronique" & Environment.NewLine &
                        "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                        "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                        "     WHERE (((@CotisOK=1) AND (@AvecArrondi=0) AND (res.NbBovins=res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisOK=1) AND (@AvecArrondi=1) AND (res.NbBovins=res.NbBovinsCalculeArrondi) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisCalcDifNb=1) AND (@AvecArrondi=0) AND (res.NbBovins<>res.NbBovinsCalcule))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisCalcDifNb=1) AND (@AvecArrondi=1) AND (res.NbBovins<>res.NbBovinsCalculeArrondi))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine &
                        "            OR" & Environment.NewLine &
                        "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine &
                        "           )" & Environment.NewLine &
                        "     ORDER BY NumeroTiers ASC;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

        ' Always limited to the 'B' and 'M' groupings, since this check has no @ShowNonBovin. Each
        ' Test flag switches its criterion on, and its Avec flag picks the side. Example:
        ' @TestMvtPapier 1 with @AvecMvtPapier 0 keeps cotisations whose NbMvtPapier is NULL, and
        ' with 1 keeps those where it is not NULL. Presence means not NULL, so a stored 0 counts
        ' as present. A NULL AvecFactMouvements never equals @AvecFactMvt, so it is dropped
        ' whenever that test is on. The filters chain in order, each CTE reading the previous one.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_MvtBovins" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @TestFactAnnule bit," & Environment.NewLine &
                        "       @AvecFactAnnule bit," & Environment.NewLine &
                        "       @TestFactMvt bit," & Environment.NewLine &
                        "       @AvecFactMvt bit," & Environment.NewLine &
                        "       @TestMvtPapier bit," & Environment.NewLine &
                        "       @AvecMvtPapier bit," & Environment.NewLine &
                        "       @TestMvtElec bit," & Environment.NewLine &
                        "       @AvecMvtElec bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                        "     IF (@TestFactAnnule IS NULL) SELECT @TestFactAnnule=0;" & Environment.NewLine &
                        "     IF (@AvecFactAnnule IS NULL) SELECT @AvecFactAnnule=0;" & Environment.NewLine &
                        "     IF (@TestFactMvt IS NULL) SELECT @TestFactMvt=0;" & Environment.NewLine &
                        "     IF (@AvecFactMvt IS NULL) SELECT @AvecFactMvt=0;" & Environment.NewLine &
                        "     IF (@TestMvtPapier IS NULL) SELECT @TestMvtPapier=0;" & Environment.NewLine &
                        "     IF (@AvecMvtPapier IS NULL) SELECT @AvecMvtPapier=0;" & Environment.NewLine &
                        "     IF (@TestMvtElec IS NULL) SELECT @TestMvtElec=0;" & Environment.NewLine &
                        "     IF (@AvecMvtElec IS NULL) SELECT @AvecMvtElec=0;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmpCotExtraite /* Recherche des cotisations bovines extraites et non mises en facturation */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                        "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (DtMiseEnFact is Null)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                ((EspeceRegroupement = 'B') OR (EspeceRegroupement = 'M'))" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpCotAnnule /* Filtrage sur critère : Annulation de la cotisation */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmpCotExtraite" & Environment.NewLine &
                        "         WHERE ((@TestFactAnnule=0)" & Environment.NewLine &
                        "                OR" & Environment.NewLine &
                        "                 ((@TestFactAnnule=1)" & Environment.NewLine &
                        "                  AND" & Environment.NewLine &
                        "                  (((@AvecFactAnnule=0) AND (DtAnnulation IS NULL))" & Environment.NewLine &
                        "                    OR" & Environment.NewLine &
                        "                   ((@AvecFactAnnule=1) AND (DtAnnulation IS NOT NULL)))" & Environment.NewLine &
                        "                 )" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpCotFactMvt /* Filtrage sur critère : Facturation des mouvements */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmpCotAnnule" & Environment.NewLine &
                        "         WHERE ((@TestFactMvt=0)" & Environment.NewLine &
                        "                OR" & Environment.NewLine &
                        "                (@TestFactMvt=1 AND AvecFactMouvements=@AvecFactMvt)" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpCotMvtPapier /* Filtrage sur critère : Présence de mouvement papier */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmpCotFactMvt" & Environment.NewLine &
                        "         WHERE ((@TestMvtPapier=0)" & Environment.NewLine &
                        "                OR" & Environment.NewLine &
                        "                 ((@TestMvtPapier=1)" & Environment.NewLine &
                        "                  AND" & Environment.NewLine &
                        "                  (((@AvecMvtPapier=0) AND (NbMvtPapier IS NULL))" & Environment.NewLine &
                        "                    OR" & Environment.NewLine &
                        "                   ((@AvecMvtPapier=1) AND (NbMvtPapier IS NOT NULL)))" & Environment.NewLine &
                        "                 )" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmpCotMvtElec /* Filtrage sur critère : Présence de mouvement electronique */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmpCotMvtPapier" & Environment.NewLine &
                        "         WHERE ((@TestMvtElec=0)" & Environment.NewLine &
                        "                OR" & Environment.NewLine &
                        "                 ((@TestMvtElec=1)" & Environment.NewLine &
                        "                  AND" & Environment.NewLine &
                        "                  (((@AvecMvtElec=0) AND (NbMvtElectronique IS NULL))" & Environment.NewLine &
                        "                    OR" & Environment.NewLine &
                        "                   ((@AvecMvtElec=1) AND (NbMvtElectronique IS NOT NULL)))" & Environment.NewLine &
                        "                 )" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                        "     SELECT c.*" & Environment.NewLine &
                        "     FROM tmpCotMvtElec res" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                        "     ON (res.CdComplCotisation = c.IdComplCotisation)" & Environment.NewLine &
                        "     ORDER BY c.NumeroTiers ASC;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

        ' Keeps only non-cancelled invoices with at least one row in V_FAC_FACTURE_RDO.
        ' @ExerciceDemFact and @CdOrganisme are LIKE patterns, so '%' selects all. ExerciceDemFact
        ' comes from a left join, so an invoice with no billing request is never returned.
        ' @CdPrest below 0 means any prestation, above 0 means that one prestation, and 0 matches
        ' nothing. With @TestPaye 1, paid means ResteAPayer 0 or Statut 'PA'. Unpaid means
        ' ResteAPayer above 0 and Statut other than 'PA'. A NULL ResteAPayer counts as paid only
        ' when Statut is 'PA', and never as unpaid. The rows returned are full FAC_FACTURE records
        ' in IdFacture order.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_TransmisBellemex" & Environment.NewLine &
                        "       @ExerciceDemFact varchar(2)," & Environment.NewLine &
                        "       @CdOrganisme varchar(5)," & Environment.NewLine &
                        "       @TestPaye bit," & Environment.NewLine &
                        "       @EstPaye bit," & Environment.NewLine &
                        "       @CdPrest int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmpListeFactBellemex /* Recherche des factures non annulées transmises à BELLEMEX selon les critères définis */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT f.IdFacture," & Environment.NewLine &
                        "                f.Statut," & Environment.NewLine &
                        "                f.ResteAPayer," & Environment.NewLine &
                        "                COUNT(oct.BellemexCleRDO) AS NbBellemexCleRDO," & Environment.NewLine &
                        "                f.CdPrestation" & Environment.NewLine &
                        "         FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                        "         LEFT JOIN dbo.V_FAC_FACTURE_RDO oct ON f.IdFacture = oct.IdFacture" & Environment.NewLine &
                        "         WHERE (" & Environment.NewLine &
                        "                (f.ExerciceDemFact like @ExerciceDemFact)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (f.Annule=0)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (f.CdOrganisme like @CdOrganisme)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (" & Environment.NewLine &
                        "                 (@CdPrest < 0)" & Environment.NewLine &
                        "                 OR" & Environment.NewLine &
                        "                 ((@CdPrest > 0) AND (CdPrestation = @CdPrest))" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "         GROUP BY f.IdFacture, f.Statut, f.ResteAPayer, f.CdPrestation" & Environment.NewLine &
                        "         HAVING COUNT(oct.BellemexCleRDO) > 0" & Environment.NewLine &
                        "         )," & Environment.NewLine &
                        "     tmpFiltrePaye /* Recherche des factures si filtre sur paiement */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM tmpListeFactBellemex fo" & Environment.NewLine &
                        "         WHERE (" & Environment.NewLine &
                        "                (@TestPaye=1)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (" & Environment.NewLine &
                        "                 ((@EstPaye=1) AND ((fo.ResteAPayer=0) OR (fo.Statut='PA')))" & Environment.NewLine &
                        "                 OR" & Environment.NewLine &
                        "                 ((@EstPaye=0) AND (fo.ResteAPayer>0) AND (fo.Statut<>'PA'))" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "               )" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               (@TestPaye=0)" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                        "     SELECT fa.*" & Environment.NewLine &
                        "     FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                        "     INNER JOIN tmpFiltrePaye pa" & Environment.NewLine &
                        "     ON (pa.IdFacture = fa.IdFacture)" & Environment.NewLine &
                        "     ORDER BY pa.IdFacture ASC;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Creates the 2026 CAIAE mixed cotisation type and its articles through a throwaway procedure
    ''' that is executed and then dropped.
    ''' </summary>
    Private Sub Create_Cotisation2026()
        ' The type and its articles are built in a procedure so T-SQL variables can carry the new
        ' type key from SCOPE_IDENTITY into each article insert. The VALUES list maps to the
        ' column list by position, 39 entries each, so a column added on one side needs its value
        ' at the same place on the other. Espece 'MI', ModeSelection 'SQOC' and SousTypeCotisation
        ' 'COMI' are the codes added in AddNewReferences. With TauxMinRemiseNotifElectronique NULL
        ' and NbBovinsArrondi 0, the SuiviAPCA check compares herd sizes unrounded and its
        ' electronic-discount criterion finds nothing for this type. Each tariff is the one valid
        ' at GETDATE() when the upgrade runs, not on 2026-01-01. Each lookup must find at most one
        ' valid row: a second one makes the SET fail, and none leaves CdTarifArticle NULL. The
        ' ModeDecompte codes mix the 'B', 'Z' and 'M' groupings set in Update_REF_DIVERS. CIMF is
        ' the only article inserted without a tariff.
        EnqueueWithInfo("CREATE PROCEDURE dbo.tmp_Create_Cotisation2026" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                        vbTab & vbTab & "(CdCampagne," & Environment.NewLine &
                        vbTab & vbTab & " Espece," & Environment.NewLine &
                        vbTab & vbTab & " CdOrganisme," & Environment.NewLine &
                        vbTab & vbTab & " CdPrestation," & Environment.NewLine &
                        vbTab & vbTab & " TauxMinRemiseNotifElectronique," & Environment.NewLine &
                        vbTab & vbTab & " AvecRemiseNotifElectronique," & Environment.NewLine &
                        vbTab & vbTab & " MinNbBovins," & Environment.NewLine &
                        vbTab & vbTab & " MaxNbBovins," & Environment.NewLine &
                        vbTab & vbTab & " Libelle," & Environment.NewLine &
                        vbTab & vbTab & " ModeSelection," & Environment.NewLine &
                        vbTab & vbTab & " DepartementSelection," & Environment.NewLine &
                        vbTab & vbTab & " SousTypeCotisation," & Environment.NewLine &
                        vbTab & vbTab & " AvecRemboursementN98," & Environment.NewLine &
                        vbTab & vbTab & " FranchiseRemboursementN98," & Environment.NewLine &
                        vbTab & vbTab & " DtRechActifOC," & Environment.NewLine &
                        vbTab & vbTab & " OnlyActifsDtJour," & Environment.NewLine &
                        vbTab & vbTab & " AvecForfaitNotifElec," & Environment.NewLine &
                        vbTab & vbTab & " AvecCotisationCPB," & Environment.NewLine &
                        vbTab & vbTab & " AvecDocCircOC," & Environment.NewLine &
                        vbTab & vbTab & " AvecForfaitElevageVolaille," & Environment.NewLine &
                        vbTab & vbTab & " AvecDetailVolaille," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesN10," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesR2Elec," & Environment.NewLine &
                        vbTab & vbTab & " NbBovinsArrondi," & Environment.NewLine &
                        vbTab & vbTab & " AvecArticleFacultatif," & Environment.NewLine &
                        vbTab & vbTab & " CodeBarreVersion," & Environment.NewLine &
                        vbTab & vbTab & " TitreArticleFacultatif," & Environment.NewLine &
                        vbTab & vbTab & " CdTypeCotisTrfAtm," & Environment.NewLine &
                        vbTab & vbTab & " CdOrganismePrest," & Environment.NewLine &
                        vbTab & vbTab & " ForcerDateValeur," & Environment.NewLine &
                        vbTab & vbTab & " DateValeurForcee," & Environment.NewLine &
                        vbTab & vbTab & " UseDtMiseFact," & Environment.NewLine &
                        vbTab & vbTab & " AvecCaisseCoupDurVolaille," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactMouvements," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesNaisBov," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesR2," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesN98," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactBouclesR2Conv," & Environment.NewLine &
                        vbTab & vbTab & " AvecFactVeauxCPB)" & Environment.NewLine &
                        vbTab & "VALUES(" & Environment.NewLine &
                        vbTab & vbTab & "'26'," & Environment.NewLine &
                        vbTab & vbTab & "'MI'," & Environment.NewLine &
                        vbTab & vbTab & "'CAIAE'," & Environment.NewLine &
                        vbTab & vbTab & "141," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "'Cotisation Identification 2026'," & Environment.NewLine &
                        vbTab & vbTab & "'SQOC'," & Environment.NewLine &
                        vbTab & vbTab & "'AL'," & Environment.NewLine &
                        vbTab & vbTab & "'COMI'," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "'2026-01-01 00:00:00.000'," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "'CAIAE'," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "NULL," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "0," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "1," & Environment.NewLine &
                        vbTab & vbTab & "1);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "DECLARE @id int;" & Environment.NewLine &
                        vbTab & "SET @id = SCOPE_IDENTITY();" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "DECLARE @tId int;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'FORF_ELEVA' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'FIEB', @tId, 1.000, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'COT_IPG' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'SQ', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'SAISIE_MVT' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'SMVT', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'N10_FDX' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'N10F', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'N10_HDX' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'N10H', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'N98' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'BN98', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'R2' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'BR2C', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'R2_FDX' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'R2EF', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGBO' AND t.CdReference = 'R2_HDX' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'R2EH', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CPB' AND t.CdReference = 'COTIS' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'FICP', @tId, 1.000, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CPB' AND t.CdReference = 'COTIS_VX' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'VXCP', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGOC' AND t.CdReference = 'FORF_ELEV' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'FIOC', @tId, 1.000, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'IPGOC' AND t.CdReference = 'SAI_DOC_CI' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'DOOC', @tId, 1.000, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CIMF', NULL, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CIEEQ' AND t.CdReference = 'BOVINS' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CVOB', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CIEEQ' AND t.CdReference = 'OV_REPRO' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CIOR', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CIEEQ' AND t.CdReference = 'OV_ENGR' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CIOE', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CIEEQ' AND t.CdReference = 'CAP_REPRO' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CICR', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "SET @tId = (SELECT t.IdTarifArticle FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "WHERE t.CdCategorie = 'CIEEQ' AND t.CdReference = 'CAP_ENGR' AND t.DtDebValidite <= GETDATE()" & Environment.NewLine &
                        vbTab & vbTab & vbTab & vbTab & "AND (t.DtFinValidite IS NULL OR t.DtFinValidite > GETDATE()) AND t.CdOrganisme = 'CAIAE');" & Environment.NewLine &
                        "" & Environment.NewLine &
                        vbTab & "INSERT INTO INTER_SERVICES.dbo.FAC_TYPE_COTIS_ARTICLES (CdTypeCotisation, ModeDecompte, CdTarifArticle, QuantiteFixe, Facultatif, FacultatifActive)" & Environment.NewLine &
                        vbTab & "VALUES(@id, 'CICE', @tId, NULL, 0, 0);" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")
        ' The EspeceRegroupement backfill ran before this type existed and maps no 'MI' Espece.
        ' Cotisations of this type therefore get their grouping only from what callers pass to
        ' Action_FAC_COMPL_COTISATION.
        Enqueue("EXEC dbo.tmp_Create_Cotisation2026;")
        ' Dropped right after use, so the one-off creation is gone from the database and cannot
        ' add a second 2026 type.
        EnqueueDropProcedure("dbo.tmp_Create_Cotisation2026", True)
    End Sub
End Class
End Namespace
