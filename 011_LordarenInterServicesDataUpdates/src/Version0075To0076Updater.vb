Option Strict On
Option Explicit On

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Schema upgrade step from version 75 to 76. It holds no state of its own and only supplies the
  ''' SQL statements for that step.
  ''' </summary>
  Friend NotInheritable Class Version0075To0076Updater : Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments and only forwards to the base constructor, so whatever builds the chain
    ''' of updaters can create this one with no extra context. The worker argument is whatever
    ''' InterServicesDataWorker.NewInstance returns, and each updater built here gets its own new
    ''' InterServicesDataChecker. Nothing here runs SQL. The statements exist only once
    ''' FillSqlCommands has queued them, and when and how that queue is sent to the server is
    ''' decided outside this class. The class is sealed and Friend, so no subclass and no other
    ''' assembly can change the statement list.
    ''' </summary>
    Public Sub New()
      ' The last two arguments are the schema version this step starts from and the one it leaves.
      ' They must stay 75 and 76 so this step links with the updaters before and after it.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 75, 76)
    End Sub

    ''' <summary>
    ''' Steps run in queue order, and that order is required. The view is created WITH SCHEMABINDING
    ''' over FAC_COMPL_COTISATION, and SQL Server refuses ALTER COLUMN on a column that a
    ''' schema-bound view references. So the view is dropped first, then the six columns are
    ''' altered, and only then is the view created again. Moving the CREATE VIEW above any ALTER
    ''' COLUMN makes that ALTER fail. Between the drop and the re-create the view does not exist, so
    ''' any query on V_FAC_FACTURE_COTISATION fails until the whole queue has run.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Arrondis en pourcentage erronés
      Enqueue("DROP VIEW dbo.V_FAC_FACTURE_COTISATION;")
      ' This statement and the five after it make each headcount column a whole number of at most
      ' five digits, so values run up to 99999. If a stored value does not fit five integer
      ' digits, that ALTER fails with an overflow and the upgrade stops there. NULL is written out
      ' so the columns stay nullable; without it, the session's null default would decide
      ' nullability. All six must keep the same type as the matching decimal(5,0) procedure
      ' parameters below.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN OvinsLaitReproducteurs decimal(5, 0) NULL")
      ' Same change for the meat-sheep breeder column. decimal(5,0) is signed, so the accepted
      ' range is -99999 to 99999. A stored 99999 or -99999 converts, while 100000 or -100000 has
      ' six integer digits and stops this statement. The column names here must match, letter for
      ' letter, the c. columns selected by the view below and the column lists in both the INSERT
      ' and the UPDATE of the procedure, since the view binds to them by name and the procedure
      ' writes them by name.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN OvinsViandeReproducteurs decimal(5, 0) NULL")
      ' The six ALTERs touch separate columns and none depends on another, so their order among
      ' themselves is free. What is fixed is that all of them sit after the DROP VIEW and before
      ' the CREATE VIEW. A seventh headcount column added to this change needs its ALTER inside
      ' that same window. It also needs the matching parameter, INSERT value and UPDATE assignment
      ' in the procedure text, or the procedure and the table disagree on that column's type.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN CaprinsLaitReproducteurs decimal(5, 0) NULL")
      ' Only the one view is dropped before these statements. Each ALTER here therefore relies on
      ' no other object that SQL Server ties to the column, such as another schema-bound view or a
      ' CHECK constraint. Any such object would make the statement fail just as the view would.
      ' The procedure does not count here, because an ordinary stored procedure is not bound to
      ' the columns it reads or writes. That is why it is left in place and only restated at the
      ' end of the queue.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN CaprinsViandeReproducteurs decimal(5, 0) NULL")
      ' The view passes each c. column straight through, so it takes its column types from the
      ' table as the table stands when the view is created. Re-creating the view only after all
      ' six ALTERs is therefore also what makes the view's six matching columns come out as
      ' decimal(5,0). The counts ending in EngraissesAnneePassee get the same type as the breeder
      ' counts, so code reading any of the six, through the view or the table, sees one type.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN OvinsEngraissesAnneePassee decimal(5, 0) NULL")
      ' Last of the six ALTERs. Once it has run, every headcount column in the table is
      ' decimal(5,0), but the procedure keeps its old parameter types until the ALTER PROCEDURE at
      ' the end of the queue runs. A call made in that gap passes values through the old types. If
      ' this statement fails, the five columns before it may already be altered. Whether they stay
      ' altered depends on how the queue is executed, which this class does not control.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN CaprinsEngraissesAnneePassee decimal(5, 0) NULL")

      ' SCHEMABINDING requires two-part names, no SELECT *, and a schema-bound dbo.V_FAC_FACTURE.
      ' Hence the dbo. prefixes and a full column list that must be edited by hand for any new
      ' column. The INNER JOIN keeps only V_FAC_FACTURE rows with a matching complement row. The
      ' volaille rows are grouped before the LEFT JOIN, so each complement gains at most one row:
      ' three volaille rows give 3, and none give NULL, shown as 0. The CASE yields 0 for a zero
      ' total. Papier 3 and electronique 1 give 1 / 4 = 0.250000 as decimal(11,6). A total above
      ' 99999 overflows the CONVERT.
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

      ' ALTER PROCEDURE needs the procedure to exist already. It replaces the whole body, so the
      ' full text is restated here, not only the changed parameters. The six headcount parameters
      ' are declared decimal(5,0) to match the altered columns. @MODE selects the action. 'I'
      ' inserts a row, stamps DtCreation with the server's GETDATE() rather than a caller value,
      ' and returns the new key through @IdComplCotisation using SCOPE_IDENTITY, which ignores
      ' identities created by triggers. 'U' overwrites every column except DtCreation on the row
      ' whose key is @IdComplCotisation, so a null parameter clears that column. An unknown key
      ' updates nothing and raises no error. 'D' deletes that row, and an unknown key is likewise
      ' silent. Any other @MODE value matches no branch, and the call changes nothing. The three
      ' IF tests are independent, but a single char(1) value can satisfy only one of them.
      ' @IdComplCotisation is an output only for 'I'; for 'U' and 'D' it must carry the existing
      ' key on input.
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
"            END" & Environment.NewLine &
Environment.NewLine &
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
"            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
Environment.NewLine &
"END")

    End Sub

  End Class

End Namespace
