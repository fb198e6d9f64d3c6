Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

''' <summary>
''' Upgrade step that retires the dbo third-party objects and builds the octave enterprise table,
''' view and lookups.
''' </summary>
Friend NotInheritable Class Version0078To0079Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Hands a new worker and a new checker to the base updater together with the source and target
    ''' versions, 78 and 79, so the base class holds all three before any statement is queued.
    ''' </summary>
    Public Sub New()
        ' Declares this step as taking the store from version 78 to version 79.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 78, 79)
    End Sub

    ''' <summary>
    ''' Every removal is queued before any creation. The drops only name dbo objects, and the
    ''' creations only name octave objects.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Queuing only adds commands to the list here, and the order of these two calls fixes
        ' their order in it. All 27 drops land ahead of all 12 creations, so the old dbo objects
        ' are removed before the octave schema is created.
        SupprAncienSystemeTiers()
        ' Adds the octave commands in dependency order: the schema, the table, five indexes, the
        ' insert procedure, the schema-bound view, and then three lookup procedures that select
        ' from that view.
        CreerElementLiaisonOctave()
    End Sub

    ''' <summary>
    ''' Queues 27 drops: 21 procedures, 5 views and the dbo.TIERS table. Each object is
    ''' schema-qualified, named once and passed the same True flag. The EntrepriseAgricole group at
    ''' the end drops only procedures and views and has no table of its own.
    ''' </summary>
    Private Sub SupprAncienSystemeTiers()
        ' Procedures go first, then views, then the table, so each object is removed before
        ' whatever it may depend on. The same order is kept for the EntrepriseAgricole group
        ' below.
        EnqueueDropProcedure("dbo.sp_cherche_edit_masse_cotisation", True)
        ' Inside this run of TIERS procedures only their place ahead of the views and the table
        ' matters. A new procedure drop can go anywhere above the first V_TIERS view without
        ' changing the order the method keeps.
        EnqueueDropProcedure("dbo.sp_cherche_tiers_avec_impaye", True)
        EnqueueDropProcedure("dbo.sp_Reload_TIERS", True)
        EnqueueDropProcedure("dbo.sp_UpdateTiers_ClientEde", True)
        ' Although its name mentions EntrepriseAgricole, this drop belongs to the TIERS block. It
        ' is queued long before the V_EntrepriseAgricole views at the end of the method.
        EnqueueDropProcedure("dbo.sp_UpdateTiers_EntrepriseAgricole", True)
        ' These two search procedures, like every procedure up to the first view drop, are removed
        ' while dbo.TIERS and its views still exist.
        EnqueueDropProcedure("dbo.sp_cherche_edit_masse_recu", True)
        EnqueueDropProcedure("dbo.sp_cherche_facture_a_relancer", True)
        ' The four sp_get_TIERS procedures are dropped here, and the five sp_getcol_TIERS
        ' procedures that follow are dropped after them. All nine go before the V_TIERS views and
        ' the table.
        EnqueueDropProcedure("dbo.sp_get_TIERS_CdBdChab67_Dernier", True)
        EnqueueDropProcedure("dbo.sp_get_TIERS_NumTiers_Dernier", True)
        EnqueueDropProcedure("dbo.sp_get_TIERS_NumTiers_Detenteur_DernierLien", True)
        EnqueueDropProcedure("dbo.sp_get_TIERS_NumTiers_DtRech", True)
        EnqueueDropProcedure("dbo.sp_getcol_TIERS_CdBdChab67", True)
        EnqueueDropProcedure("dbo.sp_getcol_TIERS_NomCommune", True)
        EnqueueDropProcedure("dbo.sp_getcol_TIERS_NumDet", True)
        EnqueueDropProcedure("dbo.sp_getcol_TIERS_NumDet_DtRech", True)
        EnqueueDropProcedure("dbo.sp_getcol_TIERS_NumTiers", True)
        ' The three V_TIERS views come after all sixteen TIERS-group procedures. Any of those
        ' procedures that reads one of these views is therefore gone before the view it names.
        EnqueueDropView("dbo.V_TIERS_CA67_DernierePeriode", True)
        EnqueueDropView("dbo.V_TIERS_Cheptel_DernierDetenteur", True)
        ' This is the last view queued ahead of dbo.TIERS. A view drop added for the TIERS group
        ' must go above the table drop, or that drop could fail.
        EnqueueDropView("dbo.V_TIERS_DernierePeriode", True)
        ' Views are dropped before dbo.TIERS, because a view created WITH SCHEMABINDING on that
        ' table would make the table drop fail.
        EnqueueDropTable("dbo.TIERS", True)
        ' From here the CA67 and EntrepriseAgricole objects are removed: five procedures first,
        ' then two views. No table is dropped in this group, so the two views end the whole drop
        ' list.
        EnqueueDropProcedure("dbo.sp_get_CA67_Critere", True)
        EnqueueDropProcedure("dbo.sp_get_CA67_EntrepriseAgricole_Id", True)
        EnqueueDropProcedure("dbo.sp_get_CA67_EntrepriseAgricole_NumDet", True)
        ' This procedure's name contains the V_EntrepriseAgricole_AdresseCourrier view name. It is
        ' queued before that view's drop, which keeps the procedures-before-views order inside
        ' this group.
        EnqueueDropProcedure("dbo.sp_get_V_EntrepriseAgricole_AdresseCourrier", True)
        EnqueueDropProcedure("dbo.sp_getcol_CA67_EntrepriseAgricole_RibElevageOnly", True)
        ' V_EntrepriseAgricole goes before V_EntrepriseAgricole_AdresseCourrier. Every command
        ' after these two creates an octave object, and none of them names either view.
        EnqueueDropView("dbo.V_EntrepriseAgricole", True)
        EnqueueDropView("dbo.V_EntrepriseAgricole_AdresseCourrier", True)
    End Sub

    ''' <summary>
    ''' Each statement needs what comes before it. The table needs the schema. The indexes, the
    ''' insert procedure and the view need the table. The three lookup procedures need the view and
    ''' filter on its aliases: ExternalTableId is EntId, NumDetenteur is EntNumDet, and both
    ''' NumeroTiers and CodeOctave carry EntCodeId. TypeTiers is the constant 2 and
    ''' CategorieCheptelBovin is always NULL. Because the procedures select *, renaming an alias
    ''' breaks the procedure that filters on it, and adding a view column changes every result set.
    ''' </summary>
    Private Sub CreerElementLiaisonOctave()
        ' CREATE SCHEMA must be the only statement in its batch, and the schema has to exist
        ' before anything is created in it. There is no existence check, so this step expects
        ' octave to be absent.
        Enqueue("CREATE SCHEMA [octave] AUTHORIZATION [dbo]")

        ' EntId is the clustered key and EntCodeId has its own unique constraint. With
        ' IGNORE_DUP_KEY OFF, a duplicate in either column raises an error and the row is rejected
        ' rather than skipped. The NOT NULL text columns must be supplied by every insert.
        EnqueueWithInfo("CREATE TABLE [octave].[ENTERPRISE] (" & System.Environment.NewLine &
            "  [EntId] varchar(16) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntCodeId] varchar(16) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntSiren] varchar(10) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntNumagrin] varchar(9) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntNumDet] varchar(255) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntPhone] varchar(20) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntFax] varchar(20) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntMobPrinc] varchar(20) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrMailPrinc] varchar(100) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntCorpName] varchar(100) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntShortCorpName] varchar(38) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntAdrJurDestinataire1] varchar(38) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntAdrJurDestinataire2] varchar(38) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCpltAdr] varchar(38) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurNumVoie] varchar(25) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurRep] varchar(16) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurRepLibelle] varchar(250) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurTypeVoie] varchar(16) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurTypeVoieLibelle] varchar(250) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurIntituleVoie] varchar(38) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurDistSpec] varchar(38) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCodeDepartement] varchar(3) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCP] varchar(10) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCommuneEtrangere] varchar(255) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCommune] varchar(16) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCommuneLibelle] varchar(250) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurInsee] varchar(5) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurPays] varchar(16) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntAdrJurPaysLibelle] varchar(250) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntAdrJurCedex] varchar(20) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCodeCedex] varchar(16) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntAdrJurCodeCedexLibelle] varchar(250) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [EntDateCreaEnt] datetime NULL," & System.Environment.NewLine &
            "  [EntDateCessJur] datetime NULL," & System.Environment.NewLine &
            "  [EntDateCessEco] datetime NULL," & System.Environment.NewLine &
            "  [EntCleRDO] varchar(50) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [EntCodeInt] varchar(50) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
            "  [Adresse] varchar(100) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [Commune] varchar(100) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
            "  [DateCessation] datetime NULL," & System.Environment.NewLine &
            "  CONSTRAINT [ENTERPRISE_pk] PRIMARY KEY CLUSTERED ([EntId])" & System.Environment.NewLine &
            "    WITH (" & System.Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & System.Environment.NewLine &
            "  CONSTRAINT [ENTERPRISE_uq] UNIQUE ([EntCodeId])" & System.Environment.NewLine &
            "    WITH (" & System.Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
            ")" & System.Environment.NewLine &
            "ON [PRIMARY]")

        ' These are secondary lookups. Searches by EntId and EntCodeId are already served by the
        ' primary key and unique constraint indexes.
        EnqueueCreateIndex("octave.ENTERPRISE", "EnterpriseIdx1", "EntNumDet", "PRIMARY")
        ' Each index call names the table, an index name, one column and the same PRIMARY name the
        ' table is created ON. Of the procedures queued below, only sp_get_ENTERPRISE_NumDet
        ' filters on an indexed column, through the NumDetenteur alias. None of them searches by
        ' EntSiren, EntNumagrin, EntCleRDO or EntCodeInt.
        EnqueueCreateIndex("octave.ENTERPRISE", "EnterpriseIdx2", "EntSiren", "PRIMARY")
        ' In sp_Insert_ENTERPRISE below, Adresse joins NumVoie, RepLibelle, TypeVoieLibelle and
        ' IntituleVoie with single spaces and reads each NULL as an empty string. Each stage is
        ' left-trimmed, so NULL leading parts leave no gap, but inner gaps stay. With parts '12',
        ' NULL, 'rue' and 'Haute', the stages give '12 ', then '12  rue', then '12  rue Haute',
        ' with two spaces where the NULL sat. When all four parts are NULL, Adresse is an empty
        ' string, not NULL.
        EnqueueCreateIndex("octave.ENTERPRISE", "EnterpriseIdx3", "EntNumagrin", "PRIMARY")
        ' Commune uses EntAdrJurCommuneLibelle when the code EntAdrJurCommune is set and
        ' EntAdrJurCommuneEtrangere when the code is NULL, then appends EntAdrJurCodeCedexLibelle
        ' after a space and trims both ends. The test is on the code, not the label. A set code
        ' with a NULL label and cedex label 'X' gives ' X', trimmed to 'X', and gives an empty
        ' string if the cedex label is NULL too. The IS NULL and IS NOT NULL tests cover every
        ' case, so exactly one assignment runs.
        EnqueueCreateIndex("octave.ENTERPRISE", "EnterpriseIdx4", "EntCleRDO", "PRIMARY")
        ' DateCessation keeps the later of the economic and legal cessation dates. Each NULL date
        ' is compared as the literal '01/01/1800', whose day and month are equal, so its meaning
        ' does not depend on the date format. The > and >= tests cover every case, and a tie goes
        ' to the legal date. With both dates NULL, the tie picks EntDateCessJur and DateCessation
        ' stays NULL. With only the economic date set, that date is later than the literal, so it
        ' is kept.
        EnqueueCreateIndex("octave.ENTERPRISE", "EnterpriseIdx5", "EntCodeInt", "PRIMARY")
        
        ' Adresse, Commune and DateCessation are not parameters; this procedure derives them from
        ' the other address and date parameters. Rows inserted any other way get NULL in them
        ' unless the caller fills them. A NULL passed for any NOT NULL column makes the insert
        ' fail.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_Insert_ENTERPRISE" & System.Environment.NewLine &
            "  	@EntId varchar(16)," & System.Environment.NewLine &
            "  	@EntCodeId varchar(16)," & System.Environment.NewLine &
            "  	@EntSiren varchar(10)," & System.Environment.NewLine &
            "  	@EntNumagrin varchar(9)," & System.Environment.NewLine &
            "  	@EntNumDet varchar(255)," & System.Environment.NewLine &
            "  	@EntPhone varchar(20)," & System.Environment.NewLine &
            "  	@EntFax varchar(20)," & System.Environment.NewLine &
            "  	@EntMobPrinc varchar(20)," & System.Environment.NewLine &
            "  	@EntAdrMailPrinc varchar(100)," & System.Environment.NewLine &
            "  	@EntCorpName varchar(100)," & System.Environment.NewLine &
            "  	@EntShortCorpName varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurDestinataire1 varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurDestinataire2 varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurCpltAdr varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurNumVoie varchar(25)," & System.Environment.NewLine &
            "  	@EntAdrJurRep varchar(16)," & System.Environment.NewLine &
            "  	@EntAdrJurRepLibelle varchar(250)," & System.Environment.NewLine &
            "  	@EntAdrJurTypeVoie varchar(16)," & System.Environment.NewLine &
            "  	@EntAdrJurTypeVoieLibelle varchar(250)," & System.Environment.NewLine &
            "  	@EntAdrJurIntituleVoie varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurDistSpec varchar(38)," & System.Environment.NewLine &
            "  	@EntAdrJurCodeDepartement varchar(3)," & System.Environment.NewLine &
            "  	@EntAdrJurCP varchar(10)," & System.Environment.NewLine &
            "  	@EntAdrJurCommuneEtrangere varchar(255)," & System.Environment.NewLine &
            "  	@EntAdrJurCommune varchar(16)," & System.Environment.NewLine &
            "  	@EntAdrJurCommuneLibelle varchar(250)," & System.Environment.NewLine &
            "  	@EntAdrJurInsee varchar(5)," & System.Environment.NewLine &
            "  	@EntAdrJurPays varchar(16)," & System.Environment.NewLine &
            "  	@EntAdrJurPaysLibelle varchar(250)," & System.Environment.NewLine &
            "  	@EntAdrJurCedex varchar(20)," & System.Environment.NewLine &
            "  	@EntAdrJurCodeCedex varchar(16)," & System.Environment.NewLine &
            "  	@EntAdrJurCodeCedexLibelle varchar(250)," & System.Environment.NewLine &
            "  	@EntDateCreaEnt datetime," & System.Environment.NewLine &
            "  	@EntDateCessJur datetime," & System.Environment.NewLine &
            "  	@EntDateCessEco datetime," & System.Environment.NewLine &
            "  	@EntCleRDO varchar(50)," & System.Environment.NewLine &
            "  	@EntCodeInt varchar(50)" & System.Environment.NewLine &
            "AS" & System.Environment.NewLine &
            "BEGIN" & System.Environment.NewLine &
            System.Environment.NewLine &
            "	DECLARE @Adresse varchar(100);" & System.Environment.NewLine &
            "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@EntAdrJurNumVoie,'') + ' ' + ISNULL(@EntAdrJurRepLibelle,'')) + ' ' + ISNULL(@EntAdrJurTypeVoieLibelle,'')) + ' ' + ISNULL(@EntAdrJurIntituleVoie,'')));" & System.Environment.NewLine &
            System.Environment.NewLine &
            "    DECLARE @Commune varchar(100);" & System.Environment.NewLine &
            "	IF (@EntAdrJurCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntAdrJurCommuneEtrangere,'') + ' ' + ISNULL(@EntAdrJurCodeCedexLibelle,'')));" & System.Environment.NewLine &
            "	IF (@EntAdrJurCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntAdrJurCommuneLibelle,'') + ' ' + ISNULL(@EntAdrJurCodeCedexLibelle,'')));" & System.Environment.NewLine &
            System.Environment.NewLine &
            "    DECLARE @DateCessation datetime;" & System.Environment.NewLine &
            "    IF (ISNULL(@EntDateCessEco,'01/01/1800')>ISNULL(@EntDateCessJur,'01/01/1800')) SET @DateCessation = @EntDateCessEco;" & System.Environment.NewLine &
            "    IF (ISNULL(@EntDateCessJur,'01/01/1800')>=ISNULL(@EntDateCessEco,'01/01/1800')) SET @DateCessation = @EntDateCessJur;" & System.Environment.NewLine &
            System.Environment.NewLine &
            "    INSERT INTO octave.ENTERPRISE" & System.Environment.NewLine &
            "    (EntId," & System.Environment.NewLine &
            "     EntCodeId," & System.Environment.NewLine &
            "     EntSiren," & System.Environment.NewLine &
            "     EntNumagrin," & System.Environment.NewLine &
            "     EntNumDet," & System.Environment.NewLine &
            "     EntPhone," & System.Environment.NewLine &
            "     EntFax," & System.Environment.NewLine &
            "     EntMobPrinc," & System.Environment.NewLine &
            "     EntAdrMailPrinc," & System.Environment.NewLine &
            "     EntCorpName," & System.Environment.NewLine &
            "     EntShortCorpName," & System.Environment.NewLine &
            "     EntAdrJurDestinataire1," & System.Environment.NewLine &
            "     EntAdrJurDestinataire2," & System.Environment.NewLine &
            "     EntAdrJurCpltAdr," & System.Environment.NewLine &
            "     EntAdrJurNumVoie," & System.Environment.NewLine &
            "     EntAdrJurRep," & System.Environment.NewLine &
            "     EntAdrJurRepLibelle," & System.Environment.NewLine &
            "     EntAdrJurTypeVoie," & System.Environment.NewLine &
            "     EntAdrJurTypeVoieLibelle," & System.Environment.NewLine &
            "     EntAdrJurIntituleVoie," & System.Environment.NewLine &
            "     EntAdrJurDistSpec," & System.Environment.NewLine &
            "     EntAdrJurCodeDepartement," & System.Environment.NewLine &
            "     EntAdrJurCP," & System.Environment.NewLine &
            "     EntAdrJurCommuneEtrangere," & System.Environment.NewLine &
            "     EntAdrJurCommune," & System.Environment.NewLine &
            "     EntAdrJurCommuneLibelle," & System.Environment.NewLine &
            "     EntAdrJurInsee," & System.Environment.NewLine &
            "     EntAdrJurPays," & System.Environment.NewLine &
            "     EntAdrJurPaysLibelle," & System.Environment.NewLine &
            "     EntAdrJurCedex," & System.Environment.NewLine &
            "     EntAdrJurCodeCedex," & System.Environment.NewLine &
            "     EntAdrJurCodeCedexLibelle," & System.Environment.NewLine &
            "     EntDateCreaEnt," & System.Environment.NewLine &
            "     EntDateCessJur," & System.Environment.NewLine &
            "     EntDateCessEco," & System.Environment.NewLine &
            "     EntCleRDO," & System.Environment.NewLine &
            "     EntCodeInt," & System.Environment.NewLine &
            "     Adresse," & System.Environment.NewLine &
            "     Commune," & System.Environment.NewLine &
            "     DateCessation)" & System.Environment.NewLine &
            "    VALUES" & System.Environment.NewLine &
            "    (@EntId," & System.Environment.NewLine &
            "     @EntCodeId," & System.Environment.NewLine &
            "     @EntSiren," & System.Environment.NewLine &
            "     @EntNumagrin," & System.Environment.NewLine &
            "     @EntNumDet," & System.Environment.NewLine &
            "     @EntPhone," & System.Environment.NewLine &
            "     @EntFax," & System.Environment.NewLine &
            "     @EntMobPrinc," & System.Environment.NewLine &
            "     @EntAdrMailPrinc," & System.Environment.NewLine &
            "     @EntCorpName," & System.Environment.NewLine &
            "     @EntShortCorpName," & System.Environment.NewLine &
            "     @EntAdrJurDestinataire1," & System.Environment.NewLine &
            "     @EntAdrJurDestinataire2," & System.Environment.NewLine &
            "     @EntAdrJurCpltAdr," & System.Environment.NewLine &
            "     @EntAdrJurNumVoie," & System.Environment.NewLine &
            "     @EntAdrJurRep," & System.Environment.NewLine &
            "     @EntAdrJurRepLibelle," & System.Environment.NewLine &
            "     @EntAdrJurTypeVoie," & System.Environment.NewLine &
            "     @EntAdrJurTypeVoieLibelle," & System.Environment.NewLine &
            "     @EntAdrJurIntituleVoie," & System.Environment.NewLine &
            "     @EntAdrJurDistSpec," & System.Environment.NewLine &
            "     @EntAdrJurCodeDepartement," & System.Environment.NewLine &
            "     @EntAdrJurCP," & System.Environment.NewLine &
            "     @EntAdrJurCommuneEtrangere," & System.Environment.NewLine &
            "     @EntAdrJurCommune," & System.Environment.NewLine &
            "     @EntAdrJurCommuneLibelle," & System.Environment.NewLine &
            "     @EntAdrJurInsee," & System.Environment.NewLine &
            "     @EntAdrJurPays," & System.Environment.NewLine &
            "     @EntAdrJurPaysLibelle," & System.Environment.NewLine &
            "     @EntAdrJurCedex," & System.Environment.NewLine &
            "     @EntAdrJurCodeCedex," & System.Environment.NewLine &
            "     @EntAdrJurCodeCedexLibelle," & System.Environment.NewLine &
            "     @EntDateCreaEnt," & System.Environment.NewLine &
            "     @EntDateCessJur," & System.Environment.NewLine &
            "     @EntDateCessEco," & System.Environment.NewLine &
            "     @EntCleRDO," & System.Environment.NewLine &
            "     @EntCodeInt," & System.Environment.NewLine &
            "     @Adresse," & System.Environment.NewLine &
            "     @Commune," & System.Environment.NewLine &
            "     @DateCessation);" & System.Environment.NewLine &
            System.Environment.NewLine &
            "END")

        ' With SCHEMABINDING, the view must name the table with its schema and list its columns
        ' explicitly. While the view exists, ENTERPRISE cannot be dropped, and the columns the
        ' view uses cannot be altered. Column changes mean dropping and recreating this view.
        EnqueueWithInfo("CREATE VIEW octave.V_ENTERPRISE_As_Tiers" & System.Environment.NewLine &
            "WITH SCHEMABINDING" & System.Environment.NewLine &
            "AS" & System.Environment.NewLine &
            "  SELECT 2 AS TypeTiers," & System.Environment.NewLine &
            "     	 e.EntId AS ExternalTableId," & System.Environment.NewLine &
            "         e.EntCodeId AS NumeroTiers," & System.Environment.NewLine &
            "         e.EntCodeId AS CodeOctave," & System.Environment.NewLine &
            "         e.EntSiren AS Siren," & System.Environment.NewLine &
            "         e.EntNumagrin AS Numagrin," & System.Environment.NewLine &
            "         e.EntNumDet AS NumDetenteur," & System.Environment.NewLine &
            "         e.EntPhone AS Tel1," & System.Environment.NewLine &
            "         e.EntFax AS Fax," & System.Environment.NewLine &
            "         e.EntMobPrinc AS Tel2," & System.Environment.NewLine &
            "         e.EntAdrMailPrinc AS Mail," & System.Environment.NewLine &
            "         e.EntCorpName AS Denomination," & System.Environment.NewLine &
            "         e.EntShortCorpName AS DenominationCourte," & System.Environment.NewLine &
            "         e.EntAdrJurDestinataire1 AS Destinataire1," & System.Environment.NewLine &
            "         e.EntAdrJurDestinataire2 AS Destinataire2," & System.Environment.NewLine &
            "         e.EntAdrJurCpltAdr AS ComplAdresse," & System.Environment.NewLine &
            "         e.EntAdrJurNumVoie," & System.Environment.NewLine &
            "         e.EntAdrJurRep," & System.Environment.NewLine &
            "         e.EntAdrJurRepLibelle," & System.Environment.NewLine &
            "         e.EntAdrJurTypeVoie," & System.Environment.NewLine &
            "         e.EntAdrJurTypeVoieLibelle," & System.Environment.NewLine &
            "         e.EntAdrJurIntituleVoie," & System.Environment.NewLine &
            "         e.EntAdrJurDistSpec AS DistribSpeciale," & System.Environment.NewLine &
            "         e.EntAdrJurCodeDepartement," & System.Environment.NewLine &
            "         e.EntAdrJurCP AS CPostal," & System.Environment.NewLine &
            "         e.EntAdrJurCommuneEtrangere," & System.Environment.NewLine &
            "         e.EntAdrJurCommune," & System.Environment.NewLine &
            "         e.EntAdrJurCommuneLibelle," & System.Environment.NewLine &
            "         e.EntAdrJurInsee," & System.Environment.NewLine &
            "         e.EntAdrJurPays," & System.Environment.NewLine &
            "         e.EntAdrJurPaysLibelle AS Pays," & System.Environment.NewLine &
            "         e.EntAdrJurCedex," & System.Environment.NewLine &
            "         e.EntAdrJurCodeCedex," & System.Environment.NewLine &
            "         e.EntAdrJurCodeCedexLibelle," & System.Environment.NewLine &
            "         e.EntDateCreaEnt AS DtDebActivite," & System.Environment.NewLine &
            "         e.EntDateCessJur," & System.Environment.NewLine &
            "         e.EntDateCessEco," & System.Environment.NewLine &
            "         e.EntCleRDO," & System.Environment.NewLine &
            "         e.EntCodeInt," & System.Environment.NewLine &
            "         e.Adresse AS AdresseVoie," & System.Environment.NewLine &
            "         e.Commune AS Commune," & System.Environment.NewLine &
            "         e.DateCessation AS DtFinActivite," & System.Environment.NewLine &
            "         NULL AS CategorieCheptelBovin" & System.Environment.NewLine &
            "  FROM octave.ENTERPRISE e")

        ' EntId is the primary key, so this returns at most one row without needing TOP.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_Id" & System.Environment.NewLine &
            "       @EntId varchar(16)" & System.Environment.NewLine &
            "AS" & System.Environment.NewLine &
            "BEGIN" & System.Environment.NewLine &
            "     SELECT * FROM octave.V_ENTERPRISE_As_Tiers" & System.Environment.NewLine &
            "     WHERE ExternalTableId=@EntId;" & System.Environment.NewLine &
            "END")
        
        ' EntNumDet is not unique, so TOP(1) without ORDER BY returns one matching row, and which
        ' one is not fixed. The parameter is varchar(12) against a varchar(255) column, so stored
        ' values longer than 12 characters can never match.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_NumDet" & System.Environment.NewLine &
            "       @NumDetenteur varchar(12)" & System.Environment.NewLine &
            "AS" & System.Environment.NewLine &
            "BEGIN" & System.Environment.NewLine &
            "     SELECT TOP(1) * FROM octave.V_ENTERPRISE_As_Tiers" & System.Environment.NewLine &
            "     WHERE NumDetenteur=@NumDetenteur;" & System.Environment.NewLine &
            "END")
        
        ' EntCodeId is unique, so TOP(1) here never has more than one candidate row.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_CodeOctave" & System.Environment.NewLine &
            "       @CodeOctave varchar(16)" & System.Environment.NewLine &
            "AS" & System.Environment.NewLine &
            "BEGIN" & System.Environment.NewLine &
            "     SELECT TOP(1) * FROM octave.V_ENTERPRISE_As_Tiers" & System.Environment.NewLine &
            "     WHERE CodeOctave=@CodeOctave;" & System.Environment.NewLine &
            "END")    
    End Sub

End Class

End Namespace
