' Upgrades the InterServices SQL Server schema from version 65 to 66 by handing a fixed series of
' SQL statements to the Enqueue helpers inherited from BaseSqlServerUpdater. The constructor gives
' the base class a data worker, a data checker and the version pair, and the FillSqlCommands
' override then calls four private methods in a set order. Each method supplies the statements for
' one area: the ATM debt-transfer lookups, the cotisation complement table and the view built on
' it, the cotisation type table, and new reference codes. The class keeps no state of its own. The
' order of the Enqueue calls is the order in which the statements are handed over, so statements
' that depend on earlier ones must stay after them.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

#Region " *** TABLES *** "

#Region " public class Version0065To0066Updater "

    ''' <summary>
    ''' This class upgrades the database from version 65 to version 66.
    ''' </summary>
    Friend NotInheritable Class Version0065To0066Updater : Inherits BaseSqlServerUpdater

#Region " public Sub New() "

        ''' <summary>
        ''' Creates a new instance of the Version0065To0066Updater class.
        ''' </summary>
        Public Sub New()
            ' The numbers 65 and 66 passed to the base constructor are the source and target
            ' schema versions named in the class. A new data worker comes from
            ' InterServicesDataWorker.NewInstance, and a new InterServicesDataChecker goes with
            ' it. If you copy this class for a later step, change both numbers together so they
            ' match the new class name.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(), 65, 66)
        End Sub

#End Region ' public Sub New()

#Region " protected override Sub FillSqlCommands() "

        ''' <summary>
        ''' Fills the SQL commands to be executed for this update.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The four groups are issued in this order. MajATM only touches REF_DIVERS and two
            ' read procedures, so it does not depend on the groups after it. Each later method
            ' keeps its own dependent steps together, so the methods can be reordered as a whole
            ' but their inner calls cannot.
            MajATM()
            ' Groups everything for FAC_COMPL_COTISATION in one method: the view drop, the new
            ' columns, the procedure change and the view re-creation. These must run in that
            ' internal order.
            MajCotisation()
            ' Adds the two boucle flags to FAC_TYPE_COTISATION and rewrites its action procedure
            ' to read and write them. This mirrors the flags that MajCotisation adds to the
            ' complement table.
            MajTypeCotisation()
            ' Runs last and only inserts reference rows. It has no schema dependency on the
            ' earlier groups.
            MajTbRefCotisation()

        End Sub

#End Region ' protected override Sub FillSqlCommands()

#Region " private Sub MajATM() "

        ''' <summary>
        ''' Registers a new debt-transfer invoice type code and redefines two stored procedures that
        ''' list ATM candidates. The first procedure returns unpaid cotisation invoices eligible for
        ''' a debt transfer. The second returns fully paid titled invoices not yet placed on an ATM
        ''' bordereau. Both are ALTER statements, so they require the procedures to exist already in
        ''' the version 65 schema.
        ''' </summary>
        Private Sub MajATM()

            ' Deleting the FATYPA/Z row first makes the following insert repeatable. Running the
            ' pair twice still leaves exactly one such row instead of adding a duplicate or
            ' failing on an existing key.
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE ((CodeRef='FATYPA') AND (ValRef='Z'));")
            ' The doubled apostrophe is the T-SQL escape for a single quote inside a string
            ' literal. The stored label therefore contains one apostrophe before ATM.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FATYPA','Z','Transfert dette CVO à l''ATM');")

            ' The procedure returns bilan rows for cotisation invoices of one organisme and one
            ' two-character year. An invoice qualifies only if it has no title number, still has
            ' an amount to pay, has not yet been linked to a debt transfer and is not cancelled.
            ' For example, an uncancelled invoice with ResteAPayer 12.50, NumTitre NULL and
            ' CdTransfertDetteAtm NULL is returned. Once CdTransfertDetteAtm is set, it drops out.
            ' Rows come back ordered by NumOrdre ascending. The inner join on CdComplCotisation
            ' means invoices with no matching bilan row are never listed.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Cotisation_TransfertDetteATM" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @AnneeTitre char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     SELECT bil.*" & Environment.NewLine &
                            "     FROM dbo.V_FAC_FACTURE_COTISATION fa" & Environment.NewLine &
                            "     INNER JOIN dbo.V_FAC_BILAN_CVO_ComplementCotisation bil" & Environment.NewLine &
                            "     ON fa.CdComplCotisation = bil.CdComplCotisation" & Environment.NewLine &
                            "     WHERE ((fa.Annee=@AnneeTitre)" & Environment.NewLine &
                            "        AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "        AND (fa.NumTitre IS NULL)" & Environment.NewLine &
                            "        AND (fa.ResteAPayer>0)" & Environment.NewLine &
                            "        AND (fa.CdTransfertDetteAtm IS NULL)" & Environment.NewLine &
                            "        AND (fa.Annule=0))" & Environment.NewLine &
                            "     ORDER BY fa.NumOrdre ASC;" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' The procedure lists invoices for one organisme and four-character exercice that
            ' carry a title number, have nothing left to pay, are not cancelled and are not on an
            ' ATM bordereau. @FilterCdDemFact works as an optional filter. With 0 or a negative
            ' value, every such invoice is returned. With 42, only invoices whose CdDemandeFact is
            ' 42 are returned. Because the payment view is LEFT JOINed, an invoice with no
            ' payments still passes the pa.CdBordereauATM IS NULL test. That test is applied per
            ' payment row, not per invoice. Results are ordered by NumTitre ascending.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Exercice char(4)," & Environment.NewLine &
                            "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     SELECT bil.*" & Environment.NewLine &
                            "     FROM dbo.V_FAC_FACTURE fa" & Environment.NewLine &
                            "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
                            "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture" & Environment.NewLine &
                            "     WHERE ((fa.Exercice=@Exercice)" & Environment.NewLine &
                            "        AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "        AND (fa.NumTitre IS NOT NULL)" & Environment.NewLine &
                            "        AND (fa.ResteAPayer=0)" & Environment.NewLine &
                            "        AND (fa.CdBordereauATM IS NULL)" & Environment.NewLine &
                            "        AND (fa.Annule=0)" & Environment.NewLine &
                            "        AND (pa.CdBordereauATM IS NULL)" & Environment.NewLine &
                            "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & Environment.NewLine &
                            "     ORDER BY fa.NumTitre ASC;" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

#End Region ' private Sub MajATM()

#Region " private Sub MajCotisation() "

        ''' <summary>
        ''' Extends FAC_COMPL_COTISATION with seven columns: a second solidarity-fund flag, and N10
        ''' and R2 electronic boucle flags with their HDX and FDX counts. The action procedure is
        ''' then rewritten to store them, and V_FAC_FACTURE_COTISATION is rebuilt to expose them.
        ''' The view is dropped first because the CREATE VIEW at the end would fail if it still
        ''' existed.
        ''' </summary>
        Private Sub MajCotisation()

            ' The view must be gone before the CREATE VIEW further down can run. Its new
            ' definition also names columns that only exist after the column additions below. The
            ' meaning of the True argument is set by the inherited helper.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)

            ' The three bit columns are created with a trailing "0" argument, and the four
            ' smallint count columns are created without one. Keep that pattern if you add similar
            ' flags, so existing rows get the same treatment as the columns already added here.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartCaisseSolidarite2", "bit", True, False, "0")
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesN10", "bit", True, False, "0")
            ' The N10 and R2 count columns come in HDX and FDX pairs. Each pair sits beside the
            ' bit flag that enables that kind of boucle billing.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesN10HDX", "smallint", True)
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesN10FDX", "smallint", True)
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesR2Elec", "bit", True, False, "0")
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesR2HDX", "smallint", True)
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesR2FDX", "smallint", True)

            ' The single procedure dispatches on @MODE. 'I' inserts a row, stamps DtCreation with
            ' GETDATE() and returns the new key through @IdComplCotisation using SCOPE_IDENTITY().
            ' 'U' overwrites every column except DtCreation for the row matching
            ' @IdComplCotisation. 'D' deletes that row. Any other mode value does nothing. The
            ' seven new parameters are appended at the end and have no defaults, so every caller
            ' must now supply them. A call that omits them fails, and positional callers must pass
            ' them in this order. The insert column list, the VALUES list and the UPDATE SET list
            ' must stay aligned one for one.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdComplCotisation int OUTPUT," & Environment.NewLine &
"       @CpTiers char(2)," & Environment.NewLine &
"       @NumTiers char(8)," & Environment.NewLine &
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
"       @AvecCvoBovins bit," & Environment.NewLine &
"       @UbeVache decimal(6,2)," & Environment.NewLine &
"       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
"       @AvecForfaitBovins bit," & Environment.NewLine &
"       @AvecNbBovins bit," & Environment.NewLine &
"       @AvecForfaitOC bit," & Environment.NewLine &
"       @AvecForfaitCvoOC bit," & Environment.NewLine &
"       @AvecCvoOvins bit," & Environment.NewLine &
"       @AvecCvoCaprins bit," & Environment.NewLine &
"       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
"       @OvinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
"       @OvinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
"       @CaprinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
"       @CaprinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
"       @OvinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
"       @CaprinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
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
"       @NbBouclesR2FDX smallint" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"                   (CpTiers," & Environment.NewLine &
"                    NumTiers," & Environment.NewLine &
"                    TypeTiers," & Environment.NewLine &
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
"                    AvecCvoBovins," & Environment.NewLine &
"                    UbeVache," & Environment.NewLine &
"                    UbeAutreBovins," & Environment.NewLine &
"                    AvecForfaitBovins," & Environment.NewLine &
"                    AvecNbBovins," & Environment.NewLine &
"                    AvecForfaitOC," & Environment.NewLine &
"                    AvecForfaitCvoOC," & Environment.NewLine &
"                    AvecCvoOvins," & Environment.NewLine &
"                    AvecCvoCaprins," & Environment.NewLine &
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
"                    NbBouclesR2FDX)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CpTiers," & Environment.NewLine &
"                    @NumTiers," & Environment.NewLine &
"                    @TypeTiers," & Environment.NewLine &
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
"                    @AvecCvoBovins," & Environment.NewLine &
"                    @UbeVache," & Environment.NewLine &
"                    @UbeAutreBovins," & Environment.NewLine &
"                    @AvecForfaitBovins," & Environment.NewLine &
"                    @AvecNbBovins," & Environment.NewLine &
"                    @AvecForfaitOC," & Environment.NewLine &
"                    @AvecForfaitCvoOC," & Environment.NewLine &
"                    @AvecCvoOvins," & Environment.NewLine &
"                    @AvecCvoCaprins," & Environment.NewLine &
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
"                    @NbBouclesR2FDX);" & Environment.NewLine &
"            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"            SET CpTiers=@CpTiers," & Environment.NewLine &
"                NumTiers=@NumTiers," & Environment.NewLine &
"                TypeTiers=@TypeTiers," & Environment.NewLine &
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
"                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
"                UbeVache=@UbeVache," & Environment.NewLine &
"                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
"                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
"                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
"                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
"                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
"                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
"                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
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
"                NbBouclesR2FDX=@NbBouclesR2FDX" & Environment.NewLine &
"            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
"END")

            ' The view is recreated with SCHEMABINDING, so every referenced object must use a
            ' two-part dbo name. While the view exists, the columns it reads from
            ' FAC_COMPL_COTISATION cannot be dropped or altered. The INNER JOIN keeps only
            ' invoices that have a complement row. NbMvtTotal treats NULL counts as 0.
            ' TauxNotifElectronique divides electronic by total movements: 30 paper and 10
            ' electronic give 10/40 = 0.250000, and a total of 0 returns 0 instead of dividing by
            ' zero. Counts above 99999 do not fit the decimal(5,0) conversion. NbElementsVolaille
            ' counts poultry detail rows per complement through a grouped LEFT JOIN, and ISNULL
            ' turns "no rows" into 0.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT f.IdFacture," & Environment.NewLine &
"         f.TypeTiers," & Environment.NewLine &
"         f.CpTiers," & Environment.NewLine &
"         f.NumTiers," & Environment.NewLine &
"         f.NumDetenteur," & Environment.NewLine &
"         f.TypeFacture," & Environment.NewLine &
"         f.Annee," & Environment.NewLine &
"         f.NumOrdre," & Environment.NewLine &
"         f.Civilite," & Environment.NewLine &
"         f.Nom," & Environment.NewLine &
"         f.Adresse," & Environment.NewLine &
"         f.Adresse2," & Environment.NewLine &
"         f.CodePostal," & Environment.NewLine &
"         f.Ville," & Environment.NewLine &
"         f.CdOrganisme," & Environment.NewLine &
"         f.DtCreation," & Environment.NewLine &
"         f.UserCreation," & Environment.NewLine &
"         f.OrigineCreation," & Environment.NewLine &
"         f.DtMiseEnFact," & Environment.NewLine &
"         f.CdDemandeFact," & Environment.NewLine &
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
"         c.AvecCvoBovins," & Environment.NewLine &
"         c.UbeVache," & Environment.NewLine &
"         c.UbeAutreBovins," & Environment.NewLine &
"         c.AvecForfaitBovins," & Environment.NewLine &
"         c.AvecNbBovins," & Environment.NewLine &
"         c.AvecForfaitOC," & Environment.NewLine &
"         c.AvecForfaitCvoOC," & Environment.NewLine &
"         c.AvecCvoOvins," & Environment.NewLine &
"         c.AvecCvoCaprins," & Environment.NewLine &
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
"         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & Environment.NewLine &
"  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
"  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
"  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
"             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
"             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
"  ON vol.CdComplCotisation = c.IdComplCotisation;")

        End Sub

#End Region ' private Sub MajCotisation()

#Region " private Sub MajTypeCotisation() "

        ''' <summary>
        ''' Adds the N10 and R2 electronic boucle flags to the cotisation type table, matching the
        ''' flags added to the complement table. It then rewrites Action_FAC_TYPE_COTISATION so
        ''' insert and update carry the two new columns.
        ''' </summary>
        Private Sub MajTypeCotisation()

            ' Both new type flags are bit columns created with the same trailing "0" argument as
            ' the matching complement flags. This keeps the two tables consistent for rows that
            ' existed before the upgrade.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesN10", "bit", True, False, "0")
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesR2Elec", "bit", True, False, "0")

            ' The procedure follows the same @MODE dispatch as the complement procedure. 'I'
            ' inserts and returns the new key through @IdTypeCotisation using SCOPE_IDENTITY().
            ' 'U' rewrites all listed columns for that key. 'D' deletes the row. Other modes do
            ' nothing. @AvecFactBouclesN10 and @AvecFactBouclesR2Elec are appended last without
            ' defaults, so every caller must pass them. The INSERT column list, VALUES list and
            ' UPDATE SET list must stay in the same order.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
"       @CdCampagne char(2)," & Environment.NewLine &
"       @Espece char(2)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdPrestation int," & Environment.NewLine &
"       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
"       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
"       @MinNbBovins decimal(8,2)," & Environment.NewLine &
"       @MaxNbBovins decimal(8,2)," & Environment.NewLine &
"       @Libelle varchar(100)," & Environment.NewLine &
"       @ModeSelection varchar(4)," & Environment.NewLine &
"       @DepartementSelection varchar(2)," & Environment.NewLine &
"       @SousTypeCotisation varchar(4)," & Environment.NewLine &
"       @AvecRemboursementN98 bit," & Environment.NewLine &
"       @FranchiseRemboursementN98 int," & Environment.NewLine &
"       @DtRechActifOC datetime," & Environment.NewLine &
"       @OnlyActifsDtJour bit," & Environment.NewLine &
"       @AvecForfaitNotifElec bit," & Environment.NewLine &
"       @AvecCotisationCPB bit," & Environment.NewLine &
"       @AvecDocCircOC bit," & Environment.NewLine &
"       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
"       @AvecDetailVolaille bit," & Environment.NewLine &
"       @AvecFactBouclesN10 bit," & Environment.NewLine &
"       @AvecFactBouclesR2Elec bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
"                   (CdCampagne," & Environment.NewLine &
"                    Espece," & Environment.NewLine &
"                    CdOrganisme," & Environment.NewLine &
"                    CdPrestation," & Environment.NewLine &
"                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
"                    AvecRemiseNotifElectronique," & Environment.NewLine &
"                    MinNbBovins," & Environment.NewLine &
"                    MaxNbBovins," & Environment.NewLine &
"                    Libelle," & Environment.NewLine &
"                    ModeSelection," & Environment.NewLine &
"                    DepartementSelection," & Environment.NewLine &
"                    SousTypeCotisation," & Environment.NewLine &
"                    AvecRemboursementN98," & Environment.NewLine &
"                    FranchiseRemboursementN98," & Environment.NewLine &
"                    DtRechActifOC," & Environment.NewLine &
"                    OnlyActifsDtJour," & Environment.NewLine &
"                    AvecForfaitNotifElec," & Environment.NewLine &
"                    AvecCotisationCPB," & Environment.NewLine &
"                    AvecDocCircOC," & Environment.NewLine &
"                    AvecForfaitElevageVolaille," & Environment.NewLine &
"                    AvecDetailVolaille," & Environment.NewLine &
"                    AvecFactBouclesN10," & Environment.NewLine &
"                    AvecFactBouclesR2Elec)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdCampagne," & Environment.NewLine &
"                    @Espece," & Environment.NewLine &
"                    @CdOrganisme," & Environment.NewLine &
"                    @CdPrestation," & Environment.NewLine &
"                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
"                    @AvecRemiseNotifElectronique," & Environment.NewLine &
"                    @MinNbBovins," & Environment.NewLine &
"                    @MaxNbBovins," & Environment.NewLine &
"                    @Libelle," & Environment.NewLine &
"                    @ModeSelection," & Environment.NewLine &
"                    @DepartementSelection," & Environment.NewLine &
"                    @SousTypeCotisation," & Environment.NewLine &
"                    @AvecRemboursementN98," & Environment.NewLine &
"                    @FranchiseRemboursementN98," & Environment.NewLine &
"                    @DtRechActifOC," & Environment.NewLine &
"                    @OnlyActifsDtJour," & Environment.NewLine &
"                    @AvecForfaitNotifElec," & Environment.NewLine &
"                    @AvecCotisationCPB," & Environment.NewLine &
"                    @AvecDocCircOC," & Environment.NewLine &
"                    @AvecForfaitElevageVolaille," & Environment.NewLine &
"                    @AvecDetailVolaille," & Environment.NewLine &
"                    @AvecFactBouclesN10," & Environment.NewLine &
"                    @AvecFactBouclesR2Elec);" & Environment.NewLine &
"            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
"            SET CdCampagne=@CdCampagne," & Environment.NewLine &
"                Espece=@Espece," & Environment.NewLine &
"                CdOrganisme=@CdOrganisme," & Environment.NewLine &
"                CdPrestation=@CdPrestation," & Environment.NewLine &
"                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
"                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
"                MinNbBovins=@MinNbBovins," & Environment.NewLine &
"                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
"                Libelle=@Libelle," & Environment.NewLine &
"                ModeSelection=@ModeSelection," & Environment.NewLine &
"                DepartementSelection=@DepartementSelection," & Environment.NewLine &
"                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
"                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
"                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
"                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
"                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine &
"                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine &
"                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine &
"                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
"                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
"                AvecDetailVolaille=@AvecDetailVolaille," & Environment.NewLine &
"                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
"                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec" & Environment.NewLine &
"            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
"            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
"END")

        End Sub

#End Region ' private Sub MajTypeCotisation()

#Region " private Sub MajTbRefCotisation() "

        ''' <summary>
        ''' Inserts five COMODE reference entries into REF_DIVERS, each with a four-character ValRef
        ''' and a label. Unlike the FATYPA row in MajATM, these inserts are not preceded by a
        ''' delete. They therefore require that none of these CodeRef/ValRef pairs exist yet when
        ''' the statements run.
        ''' </summary>
        Private Sub MajTbRefCotisation()

            ' The SQC2, LBC2 and FIC2 entries are the three modes labelled for the second
            ' solidarity-fund share. They sit alongside the AvecPartCaisseSolidarite2 column added
            ' in MajCotisation.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','SQC2','Moyenne Suivi APCA N-1 (Part Caisse Solidarité 2)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBC2','Nb bovins sur livre au 31/12/N-1 (Part Caisse Solidarité 2)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIC2','Nb fixe (Part Caisse Solidarité 2)');")
            ' The BN10 entry is labelled for previous-year N10 bovine boucles. It pairs with the
            ' AvecFactBouclesN10 flags and the NbBouclesN10 counts added earlier in this update.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BN10','Boucles N10 bovines (Année N-1)');")
            ' The BR2E entry is labelled for previous-year R2 electronic bovine boucles. It pairs
            ' with the AvecFactBouclesR2Elec flags and the NbBouclesR2 counts added in
            ' MajCotisation and MajTypeCotisation.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BR2E','Boucles R2 élec. bovines (Année N-1)');")

        End Sub

#End Region ' private Sub MajTbRefCotisation()

    End Class

#End Region ' public class Version0065To0066Updater

#End Region ' *** TABLES *** 

End Namespace
