' Upgrades a SQL Server database schema one step, from 54 to 55, by giving T-SQL text to the
' GallaTor base updater. The constructor passes the base class a data worker, a checker and the
' two numbers. FillSqlCommands then hands over every statement through the inherited Enqueue
' helpers, in one fixed sequence. That sequence adds a poultry flag column to FAC_COMPL_COTISATION
' and rebuilds the procedure and schema-bound view that read it. It also creates the
' CVO_LISTE_VOLAILLE table with its unique index and procedures, and seeds reference codes. Later
' statements depend on objects made by earlier ones, so their order is a rule.
Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' MISE A JOUR DE LA STRUCTURE DE LA BASE DE DONNEES
  ''' </summary>
  ''' <strong>METHODE DE TRAVAIL :</strong>
  ''' <div>1) Effectuer v-1 impératifs :</div>
  ''' <div>    a) Transfert des éventuelles procédures SQL dans la boite à outils de SQL Server Management Studio.</div>
  ''' <div>    b) Création et test de la (ou les) nouvelle(s) table(s).</div>
  ''' <div>2) Création de la Classe dérivée de GallaTor.Data.SqlServer.BaseSqlServerUpdater</div>
  ''' <div>3) Instanciation de la nouvelle classe de mise à jour.</div>
  ''' <code>Dim updater As GallaTor.Data.SqlServer.SqlServerUpdater = New VersionXYToXY</code> 
  ''' <div>4) Execution !</div>
  ''' <code>Call updater.UpdateDatabase()</code>
  ''' <div>5) Corrections éventuelles. Cancel, suppression de la BDD, reprise au point 1...</div>
  ''' <div>6) Si tout OK, vérification complémentaire</div>
  ''' <div>   a) Vérifier la création des valeurs nécessaires dans les tables de référence.</div>
  ''' <div>   b) Vérifier la création des Profils d'utilisateurs (de la première page).</div>
  ''' <div>   c) Vérifier la présence des droits d'accès (deuxième page, filtre Tous).</div>
  ''' <strong>CREATION DES TESTS UNITAIRES :</strong>
  ''' <div>Dans la Classe UpdaterFix de la Class Library cor_GestionInterneTest</div>
  ''' <div>A la fin, juste avant le End Sub, ajouter la ligne :</div>
  ''' <code>cor_GestionInterService.Data.Updates.classBddUpdater.cor_GestionInterService_Update_VersionXYToXY()</code>
#Region "LISTING DES NOUVEAUTES DE LA VERSION"
  ''' <div>===========================================</div>
#End Region

  ''' <summary>
  ''' Sealed and Friend, so only code in this assembly can create it and nothing can derive from it.
  ''' Its behaviour is the constructor arguments plus the statement list built in FillSqlCommands;
  ''' any state it relies on lives in the base class, which receives the statements through the
  ''' inherited helpers. The statements contain no runtime values or parameters, so every instance
  ''' produces the same text. A database that already has these objects must not receive the list
  ''' again: CREATE PROCEDURE, CREATE TABLE, CREATE VIEW and ALTER TABLE ADD all fail when their
  ''' object or column already exists.
  ''' </summary>
  Friend NotInheritable Class Version0054To0055Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "EXECUTEUR"
    ''' <summary>
    ''' Takes no arguments, so an updater can be made with a plain New, and every dependency is
    ''' chosen here rather than supplied by the caller. InterServicesDataWorker.NewInstance is read
    ''' on each construction and a new InterServicesDataChecker is created each time, so two updater
    ''' objects never share a checker made here. This constructor issues no statements itself; it
    ''' only passes its arguments on to the base class.
    ''' </summary>
    Public Sub New()
      ' The last two arguments are the integer pair 54 and 55, the same pair written in the class
      ' name. The base class gets them only as plain numbers, and nothing in this class checks
      ' them against the statements below. If the class is renamed or the statement list is moved
      ' to another step, change this pair as well.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker(),
                 54, 55)
    End Sub
#End Region

#Region "MISE A JOUR BDD"
    ''' <summary>
    ''' MISE A JOUR DE LA STRUCTURE DE LA BASE DE DONNEES
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()


      ' Creates a procedure that returns one row with one int column, NbUsed. It holds how many
      ' FAC_COMPL_COTISATION_VOLAILLES rows carry the given value in CdCategorieAtmVolaille; the
      ' counted table is that one, not the table named in the procedure name. COUNT(*) always
      ' yields a row, so an unused value gives NbUsed 0. A NULL argument also gives 0, because
      ' CdCategorieAtmVolaille=NULL is never true. For example, three rows with code 7 make a call
      ' with 7 return 3. Each fragment is joined with Environment.NewLine, and the empty strings
      ' add blank lines, so the stored procedure text keeps this layout.
      EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_REF_CATEGORIE_ATM_VOLAILLE" &
          System.Environment.NewLine & "       @IDCategorieAtmVolaille int" &
          System.Environment.NewLine & "AS" &
          System.Environment.NewLine & "BEGIN" &
          System.Environment.NewLine &
          "" &
          System.Environment.NewLine & "  DECLARE @Nb AS int;" &
          System.Environment.NewLine &
          "" &
          System.Environment.NewLine & "  SET @Nb=(SELECT COUNT(*)" &
          System.Environment.NewLine & "           FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" &
          System.Environment.NewLine & "           WHERE CdCategorieAtmVolaille=@IDCategorieAtmVolaille);" &
          System.Environment.NewLine &
          "" &
          System.Environment.NewLine & "  SELECT @Nb AS NbUsed;" &
          System.Environment.NewLine &
          "" &
          System.Environment.NewLine & "END")


      ' Removes V_FAC_FACTURE_COTISATION before the table change so it can be rebuilt further down
      ' with CREATE VIEW. CREATE VIEW fails on a name that already exists, so this drop must stay
      ' ahead of that statement. From this point until the rebuild, the view does not exist, and
      ' any query reading it in between fails. The rebuilt view ends with AvecCvoVolaille and
      ' NbElementsVolaille, so code that reads its columns by position sees these two at the end.
      EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)

      ' The new flag is added in three steps because SQL Server rejects adding a NOT NULL column
      ' without a default to a table that already has rows. First it is added as nullable, so
      ' existing rows get NULL. The UPDATE then sets every row to 0. Only after that can ALTER
      ' COLUMN make it NOT NULL, which fails if any NULL remains. For example, a table with 500
      ' rows gets 500 NULLs, then 500 zeros, and then the constraint succeeds. On an empty table
      ' all three steps still succeed, with nothing to update.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecCvoVolaille bit NULL;")
      ' There is no WHERE clause, so every existing row is made non-null before the next statement
      ' runs. 0 is the bit value false, so every cotisation stored before this step reads as false
      ' through the altered procedure and the rebuilt view. A row inserted with NULL after this
      ' UPDATE and before the next ALTER would make that ALTER fail.
      Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoVolaille=0;")
      ' After this step, every insert must supply AvecCvoVolaille, because the column has no
      ' default. The procedure altered next supplies it from @AvecCvoVolaille. This statement must
      ' also run before the view is recreated: SQL Server refuses ALTER COLUMN on a column
      ' referenced by a schema-bound view, and the recreated view selects this column.
      Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecCvoVolaille bit NOT NULL;")

      EnqueueWithInfo(
          "ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & System.Environment.NewLine &
          "       @MODE char(1)," & System.Environment.NewLine &
          "       @IdComplCotisation int OUTPUT," & System.Environment.NewLine &
          "       @CpTiers char(2)," & System.Environment.NewLine &
          "       @NumTiers char(8)," & System.Environment.NewLine &
          "       @TypeTiers int," & System.Environment.NewLine &
          "       @CdAnnee char(2)," & System.Environment.NewLine &
          "       @CdOrganisme char(5)," & System.Environment.NewLine &
          "       @CdTypeCotisation int," & System.Environment.NewLine &
          "       @TypeFacture char(1)," & System.Environment.NewLine &
          "       @Commentaire varchar(255)," & System.Environment.NewLine &
          "       @Categorie varchar(4)," & System.Environment.NewLine &
          "       @AdhNotifElectronique bit," & System.Environment.NewLine &
          "       @SectCL varchar(3)," & System.Environment.NewLine &
          "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
          "       @NbBovins decimal(6,2)," & System.Environment.NewLine &
          "       @NbPagesLivreBovin tinyint," & System.Environment.NewLine &
          "       @NbMvtPapier int," & System.Environment.NewLine &
          "       @NbMvtElectronique int," & System.Environment.NewLine &
          "       @NbMvtIgnore int," & System.Environment.NewLine &
          "       @AvecRemise bit," & System.Environment.NewLine &
          "       @QuantiteRemise decimal(8,2)," & System.Environment.NewLine &
          "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
          "       @AvecPartASDA bit," & System.Environment.NewLine &
          "       @AvecPartGDS bit," & System.Environment.NewLine &
          "       @AvecPartFDSEA bit," & System.Environment.NewLine &
          "       @AvecPartEDE bit," & System.Environment.NewLine &
          "       @AvecPartCaisseSolidarite bit," & System.Environment.NewLine &
          "       @AvecRemboursementN98 bit," & System.Environment.NewLine &
          "       @NbTotalN98 decimal(3,0)," & System.Environment.NewLine &
          "       @NbRemboursementN98 decimal(3,0)," & System.Environment.NewLine &
          "       @AvecCvoBovins bit," & System.Environment.NewLine &
          "       @UbeVache decimal(6,2)," & System.Environment.NewLine &
          "       @UbeAutreBovins decimal(6,2)," & System.Environment.NewLine &
          "       @AvecForfaitBovins bit," & System.Environment.NewLine &
          "       @AvecNbBovins bit," & System.Environment.NewLine &
          "       @AvecForfaitOC bit," & System.Environment.NewLine &
          "       @AvecForfaitCvoOC bit," & System.Environment.NewLine &
          "       @AvecCvoOvins bit," & System.Environment.NewLine &
          "       @AvecCvoCaprins bit," & System.Environment.NewLine &
          "       @AnneeRecensementOC varchar(4)," & System.Environment.NewLine &
          "       @OvinsLaitReproducteurs decimal(4,0)," & System.Environment.NewLine &
          "       @OvinsViandeReproducteurs decimal(4,0)," & System.Environment.NewLine &
          "       @CaprinsLaitReproducteurs decimal(4,0)," & System.Environment.NewLine &
          "       @CaprinsViandeReproducteurs decimal(4,0)," & System.Environment.NewLine &
          "       @OvinsEngraissesAnneePassee decimal(4,0)," & System.Environment.NewLine &
          "       @CaprinsEngraissesAnneePassee decimal(4,0)," & System.Environment.NewLine &
          "       @DtValeur datetime," & System.Environment.NewLine &
          "       @NumDetenteur varchar(12)," & System.Environment.NewLine &
          "       @ModeNbBovins varchar(4)," & System.Environment.NewLine &
          "       @AvecAboNotifElec bit," & System.Environment.NewLine &
          "       @EstAboEstElevageBovin bit," & System.Environment.NewLine &
          "       @EstAboEstElevageOvin bit," & System.Environment.NewLine &
          "       @EstAboSiteNeutreBovin bit," & System.Environment.NewLine &
          "       @EstAboSiteNeutreOvin bit," & System.Environment.NewLine &
          "       @EstAboFTP bit," & System.Environment.NewLine &
          "       @AvecAboCPB bit," & System.Environment.NewLine &
          "       @AvecDocCircOC bit," & System.Environment.NewLine &
          "       @NbDocCircOC int," & System.Environment.NewLine &
          "       @CdTransfertDetteAtm int," & System.Environment.NewLine &
          "       @AvecForfaitElevageBovin bit," & System.Environment.NewLine &
          "       @AvecForfaitElevageBovinGDS bit," & System.Environment.NewLine &
          "       @AvecForfaitElevageVolaille bit," & System.Environment.NewLine &
          "       @AvecCvoVolaille bit" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     IF (@MODE='I')" & System.Environment.NewLine &
          "            BEGIN" & System.Environment.NewLine &
          "            INSERT INTO dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
          "                   (CpTiers," & System.Environment.NewLine &
          "                    NumTiers," & System.Environment.NewLine &
          "                    TypeTiers," & System.Environment.NewLine &
          "                    CdAnnee," & System.Environment.NewLine &
          "                    CdOrganisme," & System.Environment.NewLine &
          "                    CdTypeCotisation," & System.Environment.NewLine &
          "                    TypeFacture," & System.Environment.NewLine &
          "                    DtCreation," & System.Environment.NewLine &
          "                    Commentaire," & System.Environment.NewLine &
          "                    Categorie," & System.Environment.NewLine &
          "                    AdhNotifElectronique," & System.Environment.NewLine &
          "                    SectCL," & System.Environment.NewLine &
          "                    DtEditLivreBovin," & System.Environment.NewLine &
          "                    NbBovins," & System.Environment.NewLine &
          "                    NbPagesLivreBovin," & System.Environment.NewLine &
          "                    NbMvtPapier," & System.Environment.NewLine &
          "                    NbMvtElectronique," & System.Environment.NewLine &
          "                    NbMvtIgnore," & System.Environment.NewLine &
          "                    AvecRemise," & System.Environment.NewLine &
          "                    QuantiteRemise," & System.Environment.NewLine &
          "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
          "                    AvecPartASDA," & System.Environment.NewLine &
          "                    AvecPartGDS," & System.Environment.NewLine &
          "                    AvecPartFDSEA," & System.Environment.NewLine &
          "                    AvecPartEDE," & System.Environment.NewLine &
          "                    AvecPartCaisseSolidarite," & System.Environment.NewLine &
          "                    AvecRemboursementN98," & System.Environment.NewLine &
          "                    NbTotalN98," & System.Environment.NewLine &
          "                    NbRemboursementN98," & System.Environment.NewLine &
          "                    AvecCvoBovins," & System.Environment.NewLine &
          "                    UbeVache," & System.Environment.NewLine &
          "                    UbeAutreBovins," & System.Environment.NewLine &
          "                    AvecForfaitBovins," & System.Environment.NewLine &
          "                    AvecNbBovins," & System.Environment.NewLine &
          "                    AvecForfaitOC," & System.Environment.NewLine &
          "                    AvecForfaitCvoOC," & System.Environment.NewLine &
          "                    AvecCvoOvins," & System.Environment.NewLine &
          "                    AvecCvoCaprins," & System.Environment.NewLine &
          "                    AnneeRecensementOC," & System.Environment.NewLine &
          "                    OvinsLaitReproducteurs," & System.Environment.NewLine &
          "                    OvinsViandeReproducteurs," & System.Environment.NewLine &
          "                    CaprinsLaitReproducteurs," & System.Environment.NewLine &
          "                    CaprinsViandeReproducteurs," & System.Environment.NewLine &
          "                    OvinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                    CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                    DtValeur," & System.Environment.NewLine &
          "                    NumDetenteur," & System.Environment.NewLine &
          "                    ModeNbBovins," & System.Environment.NewLine &
          "                    AvecAboNotifElec," & System.Environment.NewLine &
          "                    EstAboEstElevageBovin," & System.Environment.NewLine &
          "                    EstAboEstElevageOvin," & System.Environment.NewLine &
          "                    EstAboSiteNeutreBovin," & System.Environment.NewLine &
          "                    EstAboSiteNeutreOvin," & System.Environment.NewLine &
          "                    EstAboFTP," & System.Environment.NewLine &
          "                    AvecAboCPB," & System.Environment.NewLine &
          "                    AvecDocCircOC," & System.Environment.NewLine &
          "                    NbDocCircOC," & System.Environment.NewLine &
          "                    CdTransfertDetteAtm," & System.Environment.NewLine &
          "                    AvecForfaitElevageBovin," & System.Environment.NewLine &
          "                    AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
          "                    AvecForfaitElevageVolaille," & System.Environment.NewLine &
          "                    AvecCvoVolaille)" & System.Environment.NewLine &
          "            VALUES" & System.Environment.NewLine &
          "                   (@CpTiers," & System.Environment.NewLine &
          "                    @NumTiers," & System.Environment.NewLine &
          "                    @TypeTiers," & System.Environment.NewLine &
          "                    @CdAnnee," & System.Environment.NewLine &
          "                    @CdOrganisme," & System.Environment.NewLine &
          "                    @CdTypeCotisation," & System.Environment.NewLine &
          "                    @TypeFacture," & System.Environment.NewLine &
          "                    GETDATE()," & System.Environment.NewLine &
          "                    @Commentaire," & System.Environment.NewLine &
          "                    @Categorie," & System.Environment.NewLine &
          "                    @AdhNotifElectronique," & System.Environment.NewLine &
          "                    @SectCL," & System.Environment.NewLine &
          "                    @DtEditLivreBovin," & System.Environment.NewLine &
          "                    @NbBovins," & System.Environment.NewLine &
          "                    @NbPagesLivreBovin," & System.Environment.NewLine &
          "                    @NbMvtPapier," & System.Environment.NewLine &
          "                    @NbMvtElectronique," & System.Environment.NewLine &
          "                    @NbMvtIgnore," & System.Environment.NewLine &
          "                    @AvecRemise," & System.Environment.NewLine &
          "                    @QuantiteRemise," & System.Environment.NewLine &
          "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
          "                    @AvecPartASDA," & System.Environment.NewLine &
          "                    @AvecPartGDS," & System.Environment.NewLine &
          "                    @AvecPartFDSEA," & System.Environment.NewLine &
          "                    @AvecPartEDE," & System.Environment.NewLine &
          "                    @AvecPartCaisseSolidarite," & System.Environment.NewLine &
          "                    @AvecRemboursementN98," & System.Environment.NewLine &
          "                    @NbTotalN98," & System.Environment.NewLine &
          "                    @NbRemboursementN98," & System.Environment.NewLine &
          "                    @AvecCvoBovins," & System.Environment.NewLine &
          "                    @UbeVache," & System.Environment.NewLine &
          "                    @UbeAutreBovins," & System.Environment.NewLine &
          "                    @AvecForfaitBovins," & System.Environment.NewLine &
          "                    @AvecNbBovins," & System.Environment.NewLine &
          "                    @AvecForfaitOC," & System.Environment.NewLine &
          "                    @AvecForfaitCvoOC," & System.Environment.NewLine &
          "                    @AvecCvoOvins," & System.Environment.NewLine &
          "                    @AvecCvoCaprins," & System.Environment.NewLine &
          "                    @AnneeRecensementOC," & System.Environment.NewLine &
          "                    @OvinsLaitReproducteurs," & System.Environment.NewLine &
          "                    @OvinsViandeReproducteurs," & System.Environment.NewLine &
          "                    @CaprinsLaitReproducteurs," & System.Environment.NewLine &
          "                    @CaprinsViandeReproducteurs," & System.Environment.NewLine &
          "                    @OvinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                    @CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                    @DtValeur," & System.Environment.NewLine &
          "                    @NumDetenteur," & System.Environment.NewLine &
          "                    @ModeNbBovins," & System.Environment.NewLine &
          "                    @AvecAboNotifElec," & System.Environment.NewLine &
          "                    @EstAboEstElevageBovin," & System.Environment.NewLine &
          "                    @EstAboEstElevageOvin," & System.Environment.NewLine &
          "                    @EstAboSiteNeutreBovin," & System.Environment.NewLine &
          "                    @EstAboSiteNeutreOvin," & System.Environment.NewLine &
          "                    @EstAboFTP," & System.Environment.NewLine &
          "                    @AvecAboCPB," & System.Environment.NewLine &
          "                    @AvecDocCircOC," & System.Environment.NewLine &
          "                    @NbDocCircOC," & System.Environment.NewLine &
          "                    @CdTransfertDetteAtm," & System.Environment.NewLine &
          "                    @AvecForfaitElevageBovin," & System.Environment.NewLine &
          "                    @AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
          "                    @AvecForfaitElevageVolaille," & System.Environment.NewLine &
          "                    @AvecCvoVolaille);" & System.Environment.NewLine &
          "            SET @IdComplCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
          "            END" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@MODE='U')" & System.Environment.NewLine &
          "            UPDATE dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
          "            SET CpTiers=@CpTiers," & System.Environment.NewLine &
          "                NumTiers=@NumTiers," & System.Environment.NewLine &
          "                TypeTiers=@TypeTiers," & System.Environment.NewLine &
          "                CdAnnee=@CdAnnee," & System.Environment.NewLine &
          "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
          "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
          "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
          "                Commentaire=@Commentaire," & System.Environment.NewLine &
          "                Categorie=@Categorie," & System.Environment.NewLine &
          "                AdhNotifElectronique=@AdhNotifElectronique," & System.Environment.NewLine &
          "                SectCL=@SectCL," & System.Environment.NewLine &
          "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
          "                NbBovins=@NbBovins," & System.Environment.NewLine &
          "                NbPagesLivreBovin=@NbPagesLivreBovin," & System.Environment.NewLine &
          "                NbMvtPapier=@NbMvtPapier," & System.Environment.NewLine &
          "                NbMvtElectronique=@NbMvtElectronique," & System.Environment.NewLine &
          "                NbMvtIgnore=@NbMvtIgnore," & System.Environment.NewLine &
          "                AvecRemise=@AvecRemise," & System.Environment.NewLine &
          "                QuantiteRemise=@QuantiteRemise," & System.Environment.NewLine &
          "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
          "                AvecPartASDA=@AvecPartASDA," & System.Environment.NewLine &
          "                AvecPartGDS=@AvecPartGDS," & System.Environment.NewLine &
          "                AvecPartFDSEA=@AvecPartFDSEA," & System.Environment.NewLine &
          "                AvecPartEDE=@AvecPartEDE," & System.Environment.NewLine &
          "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & System.Environment.NewLine &
          "                AvecRemboursementN98=@AvecRemboursementN98," & System.Environment.NewLine &
          "                NbTotalN98=@NbTotalN98," & System.Environment.NewLine &
          "                NbRemboursementN98=@NbRemboursementN98," & System.Environment.NewLine &
          "                AvecCvoBovins=@AvecCvoBovins," & System.Environment.NewLine &
          "                UbeVache=@UbeVache," & System.Environment.NewLine &
          "                UbeAutreBovins=@UbeAutreBovins," & System.Environment.NewLine &
          "                AvecForfaitBovins=@AvecForfaitBovins," & System.Environment.NewLine &
          "                AvecNbBovins=@AvecNbBovins," & System.Environment.NewLine &
          "                AvecForfaitOC=@AvecForfaitOC," & System.Environment.NewLine &
          "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & System.Environment.NewLine &
          "                AvecCvoOvins=@AvecCvoOvins," & System.Environment.NewLine &
          "                AvecCvoCaprins=@AvecCvoCaprins," & System.Environment.NewLine &
          "                AnneeRecensementOC=@AnneeRecensementOC," & System.Environment.NewLine &
          "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & System.Environment.NewLine &
          "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & System.Environment.NewLine &
          "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & System.Environment.NewLine &
          "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & System.Environment.NewLine &
          "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
          "                DtValeur=@DtValeur," & System.Environment.NewLine &
          "                NumDetenteur=@NumDetenteur," & System.Environment.NewLine &
          "                ModeNbBovins=@ModeNbBovins," & System.Environment.NewLine &
          "                AvecAboNotifElec=@AvecAboNotifElec," & System.Environment.NewLine &
          "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & System.Environment.NewLine &
          "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & System.Environment.NewLine &
          "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & System.Environment.NewLine &
          "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & System.Environment.NewLine &
          "                EstAboFTP=@EstAboFTP," & System.Environment.NewLine &
          "                AvecAboCPB=@AvecAboCPB," & System.Environment.NewLine &
          "                AvecDocCircOC=@AvecDocCircOC," & System.Environment.NewLine &
          "                NbDocCircOC=@NbDocCircOC," & System.Environment.NewLine &
          "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine &
          "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & System.Environment.NewLine &
          "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
          "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & System.Environment.NewLine &
          "                AvecCvoVolaille=@AvecCvoVolaille" & System.Environment.NewLine &
          "            WHERE IdComplCotisation=@IdComplCotisation;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@MODE='D')" & System.Environment.NewLine &
          "            DELETE FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
          "            WHERE IdComplCotisation = @IdComplCotisation;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "END")

      ' Recreates the view with one row per invoice: V_FAC_FACTURE joined to its
      ' FAC_COMPL_COTISATION row, so invoices whose CdComplCotisation matches nothing are dropped.
      ' It must follow the ALTER TABLE steps because it selects c.AvecCvoVolaille, and schema
      ' binding needs dbo.FAC_COMPL_COTISATION_VOLAILLES to exist. TauxNotifElectronique is
      ' electronic divided by paper plus electronic, with NULLs read as 0, and it is 0 when the
      ' sum is 0 so nothing divides by zero; 3 paper and 1 electronic give 0.25.
      ' NbElementsVolaille counts VOLAILLES rows in a pre-grouped subquery, so three rows give 3
      ' while the invoice stays one row, and none gives 0.
      EnqueueWithInfo(
          "CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
          "WITH SCHEMABINDING" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "  SELECT f.IdFacture," & System.Environment.NewLine &
          "         f.TypeTiers," & System.Environment.NewLine &
          "         f.CpTiers," & System.Environment.NewLine &
          "         f.NumTiers," & System.Environment.NewLine &
          "         f.NumDetenteur," & System.Environment.NewLine &
          "         f.TypeFacture," & System.Environment.NewLine &
          "         f.Annee," & System.Environment.NewLine &
          "         f.NumOrdre," & System.Environment.NewLine &
          "         f.Civilite," & System.Environment.NewLine &
          "         f.Nom," & System.Environment.NewLine &
          "         f.Adresse," & System.Environment.NewLine &
          "         f.Adresse2," & System.Environment.NewLine &
          "         f.CodePostal," & System.Environment.NewLine &
          "         f.Ville," & System.Environment.NewLine &
          "         f.CdOrganisme," & System.Environment.NewLine &
          "         f.DtCreation," & System.Environment.NewLine &
          "         f.UserCreation," & System.Environment.NewLine &
          "         f.OrigineCreation," & System.Environment.NewLine &
          "         f.DtMiseEnFact," & System.Environment.NewLine &
          "         f.CdDemandeFact," & System.Environment.NewLine &
          "         f.DtLimitePaiement," & System.Environment.NewLine &
          "         f.DtTitre," & System.Environment.NewLine &
          "         f.NumTitre," & System.Environment.NewLine &
          "         f.AnneeTitre," & System.Environment.NewLine &
          "         f.Annule," & System.Environment.NewLine &
          "         f.DtValeur," & System.Environment.NewLine &
          "         f.Statut," & System.Environment.NewLine &
          "         f.DtAnnulation," & System.Environment.NewLine &
          "         f.MotifAnnulation," & System.Environment.NewLine &
          "         f.UserAnnulation," & System.Environment.NewLine &
          "         f.Observations," & System.Environment.NewLine &
          "         f.SectCL," & System.Environment.NewLine &
          "         f.MoisCL," & System.Environment.NewLine &
          "         f.DtRealisationPrestation," & System.Environment.NewLine &
          "         f.CdCommande," & System.Environment.NewLine &
          "         f.CdComplCotisation," & System.Environment.NewLine &
          "         f.CdPrestation," & System.Environment.NewLine &
          "         f.CdLotPaiements," & System.Environment.NewLine &
          "         f.OrdreLotPaiements," & System.Environment.NewLine &
          "         f.CodePrestation," & System.Environment.NewLine &
          "         f.CategoriePrestation," & System.Environment.NewLine &
          "         f.LibPrestation," & System.Environment.NewLine &
          "         f.LibTypeFacture," & System.Environment.NewLine &
          "         f.LibOrigineCreation," & System.Environment.NewLine &
          "         f.LibStatutLong," & System.Environment.NewLine &
          "         f.LibStatutCourt," & System.Environment.NewLine &
          "         f.CodeComptabilite," & System.Environment.NewLine &
          "         f.LibOrganismeNomCourt," & System.Environment.NewLine &
          "         f.LibOrganismeNomLong," & System.Environment.NewLine &
          "         f.NbArticles," & System.Environment.NewLine &
          "         f.BrutHT," & System.Environment.NewLine &
          "         f.BrutTVA," & System.Environment.NewLine &
          "         f.BrutTTC," & System.Environment.NewLine &
          "         f.RemiseHT," & System.Environment.NewLine &
          "         f.RemiseTVA," & System.Environment.NewLine &
          "         f.RemiseTTC," & System.Environment.NewLine &
          "         f.NetHT," & System.Environment.NewLine &
          "         f.NetTVA," & System.Environment.NewLine &
          "         f.NetTTC," & System.Environment.NewLine &
          "         f.NbPaiements," & System.Environment.NewLine &
          "         f.DerniereDatePaiement," & System.Environment.NewLine &
          "         f.TotalPaye," & System.Environment.NewLine &
          "         f.ResteAPayer," & System.Environment.NewLine &
          "         f.DtRejetPrelevement," & System.Environment.NewLine &
          "         f.DtDerniereRelanceCompta," & System.Environment.NewLine &
          "         f.RangDerniereRelanceCompta," & System.Environment.NewLine &
          "         f.CdBordereauATM," & System.Environment.NewLine &
          "         c.CdTypeCotisation," & System.Environment.NewLine &
          "         c.Commentaire," & System.Environment.NewLine &
          "         c.Categorie," & System.Environment.NewLine &
          "         c.AdhNotifElectronique," & System.Environment.NewLine &
          "         c.DtEditLivreBovin," & System.Environment.NewLine &
          "         c.NbBovins," & System.Environment.NewLine &
          "         c.NbPagesLivreBovin," & System.Environment.NewLine &
          "         c.NbMvtPapier," & System.Environment.NewLine &
          "         c.NbMvtElectronique," & System.Environment.NewLine &
          "         c.NbMvtIgnore," & System.Environment.NewLine &
          "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & System.Environment.NewLine &
          "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & System.Environment.NewLine &
          "          WHEN 0" & System.Environment.NewLine &
          "          THEN 0" & System.Environment.NewLine &
          "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & System.Environment.NewLine &
          "          END) AS TauxNotifElectronique," & System.Environment.NewLine &
          "         c.AvecRemise," & System.Environment.NewLine &
          "         c.QuantiteRemise," & System.Environment.NewLine &
          "         c.AvecRemiseNotifElectronique," & System.Environment.NewLine &
          "         c.AvecPartASDA," & System.Environment.NewLine &
          "         c.AvecPartGDS," & System.Environment.NewLine &
          "         c.AvecPartFDSEA," & System.Environment.NewLine &
          "         c.AvecPartEDE," & System.Environment.NewLine &
          "         c.AvecPartCaisseSolidarite," & System.Environment.NewLine &
          "         c.AvecRemboursementN98," & System.Environment.NewLine &
          "         c.NbTotalN98," & System.Environment.NewLine &
          "         c.NbRemboursementN98," & System.Environment.NewLine &
          "         c.AvecCvoBovins," & System.Environment.NewLine &
          "         c.UbeVache," & System.Environment.NewLine &
          "         c.UbeAutreBovins," & System.Environment.NewLine &
          "         c.AvecForfaitBovins," & System.Environment.NewLine &
          "         c.AvecNbBovins," & System.Environment.NewLine &
          "         c.AvecForfaitOC," & System.Environment.NewLine &
          "         c.AvecForfaitCvoOC," & System.Environment.NewLine &
          "         c.AvecCvoOvins," & System.Environment.NewLine &
          "         c.AvecCvoCaprins," & System.Environment.NewLine &
          "         c.AnneeRecensementOC," & System.Environment.NewLine &
          "         c.OvinsLaitReproducteurs," & System.Environment.NewLine &
          "         c.OvinsViandeReproducteurs," & System.Environment.NewLine &
          "         c.CaprinsLaitReproducteurs," & System.Environment.NewLine &
          "         c.CaprinsViandeReproducteurs," & System.Environment.NewLine &
          "         c.OvinsEngraissesAnneePassee," & System.Environment.NewLine &
          "         c.CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
          "         c.ModeNbBovins," & System.Environment.NewLine &
          "         c.AvecAboNotifElec," & System.Environment.NewLine &
          "         c.EstAboEstElevageBovin," & System.Environment.NewLine &
          "         c.EstAboEstElevageOvin," & System.Environment.NewLine &
          "         c.EstAboSiteNeutreBovin," & System.Environment.NewLine &
          "         c.EstAboSiteNeutreOvin," & System.Environment.NewLine &
          "         c.EstAboFTP," & System.Environment.NewLine &
          "         c.AvecAboCPB," & System.Environment.NewLine &
          "         c.AvecDocCircOC," & System.Environment.NewLine &
          "         c.NbDocCircOC," & System.Environment.NewLine &
          "         c.CdTransfertDetteAtm," & System.Environment.NewLine &
          "         c.AvecForfaitElevageBovin," & System.Environment.NewLine &
          "         c.AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
          "         c.AvecForfaitElevageVolaille," & System.Environment.NewLine &
          "         c.AvecCvoVolaille," & System.Environment.NewLine &
          "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & System.Environment.NewLine &
          "  FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine &
          "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & System.Environment.NewLine &
          "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & System.Environment.NewLine &
          "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & System.Environment.NewLine &
          "             GROUP BY CdComplCotisation) vol" & System.Environment.NewLine &
          "  ON vol.CdComplCotisation = c.IdComplCotisation;")

      ' Creates the table of poultry quantities per flock, type and period. IdCvoListeVolaille is
      ' an IDENTITY key starting at 1; the overlap procedure below relies on that when it uses -1
      ' for a row not yet saved. Cheptel is char(8), so shorter values are padded with spaces. The
      ' procedures compare it with varchar(8) parameters, and SQL Server ignores trailing spaces
      ' in = comparisons. DtFin may be NULL, and every procedure below treats a NULL DtFin as a
      ' period with no end. Quantite holds whole numbers of up to ten digits.
      EnqueueWithInfo(
          "CREATE TABLE [dbo].[CVO_LISTE_VOLAILLE] (" & System.Environment.NewLine &
          "  [IdCvoListeVolaille] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
          "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
          "  [TypeVolaille] varchar(4) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
          "  [Quantite] decimal(10, 0) NOT NULL," & System.Environment.NewLine &
          "  [DtDebut] datetime NOT NULL," & System.Environment.NewLine &
          "  [DtFin] datetime NULL," & System.Environment.NewLine &
          "  CONSTRAINT [CVO_LISTE_VOLAILLE_pk] PRIMARY KEY CLUSTERED ([IdCvoListeVolaille])" & System.Environment.NewLine &
          ")" & System.Environment.NewLine &
          "ON [PRIMARY]")

      ' Allows at most one row per flock, type and start date. A second period for the same
      ' Cheptel and TypeVolaille with the same DtDebut makes an insert or update through
      ' Action_CVO_LISTE_VOLAILLE fail with a duplicate-key error. The index does not stop periods
      ' that overlap but start on different dates; those are found only with
      ' sp_getchevauchement_CVO_LISTE_VOLAILLE. Its column order is the same as the sort order of
      ' sp_getcol_CVO_LISTE_VOLAILLE_All.
      EnqueueCreateUniqueIndex("dbo.CVO_LISTE_VOLAILLE", "CVO_LISTE_VOLAILLE_uq", "Cheptel, TypeVolaille, DtDebut", "PRIMARY")

      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.Action_CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "       @MODE char(1)," & System.Environment.NewLine &
          "       @IdCvoListeVolaille int OUTPUT," & System.Environment.NewLine &
          "       @Cheptel char(8)," & System.Environment.NewLine &
          "       @TypeVolaille varchar(4)," & System.Environment.NewLine &
          "       @Quantite decimal(10, 0)," & System.Environment.NewLine &
          "       @DtDebut datetime," & System.Environment.NewLine &
          "       @DtFin datetime" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     IF (@MODE='I')" & System.Environment.NewLine &
          "            BEGIN" & System.Environment.NewLine &
          "            INSERT INTO dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "                   (Cheptel," & System.Environment.NewLine &
          "                    TypeVolaille," & System.Environment.NewLine &
          "                    Quantite," & System.Environment.NewLine &
          "                    DtDebut," & System.Environment.NewLine &
          "                    DtFin)" & System.Environment.NewLine &
          "            VALUES" & System.Environment.NewLine &
          "                   (@Cheptel," & System.Environment.NewLine &
          "                    @TypeVolaille," & System.Environment.NewLine &
          "                    @Quantite," & System.Environment.NewLine &
          "                    @DtDebut," & System.Environment.NewLine &
          "                    @DtFin);" & System.Environment.NewLine &
          "            SET @IdCvoListeVolaille = SCOPE_IDENTITY();" & System.Environment.NewLine &
          "            END" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@MODE='U')" & System.Environment.NewLine &
          "            UPDATE dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "            SET Cheptel=@Cheptel," & System.Environment.NewLine &
          "                TypeVolaille=@TypeVolaille," & System.Environment.NewLine &
          "                Quantite=@Quantite," & System.Environment.NewLine &
          "                DtDebut=@DtDebut," & System.Environment.NewLine &
          "                DtFin=@DtFin" & System.Environment.NewLine &
          "            WHERE IdCvoListeVolaille=@IdCvoListeVolaille;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@MODE='D')" & System.Environment.NewLine &
          "            DELETE FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "            WHERE IdCvoListeVolaille = @IdCvoListeVolaille;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "END")

      ' Returns the row with the given key, or no rows when the key is unknown or NULL. Because it
      ' uses SELECT *, any column later added to CVO_LISTE_VOLAILLE also appears in its result.
      ' Code that maps the result by column position must therefore follow the table's column
      ' order.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_get_CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "       @IdCvoListeVolaille int" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     SELECT *" & System.Environment.NewLine &
          "     FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "     WHERE IdCvoListeVolaille=@IdCvoListeVolaille" & System.Environment.NewLine &
          "END")

      ' Returns one unnamed count of rows with the same Cheptel and TypeVolaille whose period
      ' overlaps the given one, leaving out the row being edited; a count above 0 means a clash. A
      ' NULL @IdCvoListeVolaille becomes -1, which no IDENTITY(1,1) key equals, so a new row is
      ' compared with all rows. Bounds are inclusive: an existing period of days 10–20 clashes
      ' with new days 20–30 but not with 21–30. A row with no end counts when it starts on or
      ' before @DtFin. When @DtFin is NULL, a row counts if it has no end, starts on or after
      ' @DtDebut, or ends on or after @DtDebut.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_getchevauchement_CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "       @IdCvoListeVolaille int," & System.Environment.NewLine &
          "       @DtDebut datetime," & System.Environment.NewLine &
          "       @DtFin datetime," & System.Environment.NewLine &
          "       @TypeVolaille varchar(4)," & System.Environment.NewLine &
          "       @Cheptel varchar(8)" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@IdCvoListeVolaille Is Null) SET @IdCvoListeVolaille=-1;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     IF (@DtFin is Null)" & System.Environment.NewLine &
          "          BEGIN" & System.Environment.NewLine &
          "               SELECT count(*)" & System.Environment.NewLine &
          "               FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "               WHERE ((IdCvoListeVolaille<>@IdCvoListeVolaille) AND (TypeVolaille=@TypeVolaille) AND (Cheptel=@Cheptel) AND (DtDebut>=@DtDebut))" & System.Environment.NewLine &
          "                  OR ((IdCvoListeVolaille<>@IdCvoListeVolaille) AND (TypeVolaille=@TypeVolaille) AND (Cheptel=@Cheptel) AND (DtFin>=@DtDebut))" & System.Environment.NewLine &
          "                  OR ((IdCvoListeVolaille<>@IdCvoListeVolaille) AND (TypeVolaille=@TypeVolaille) AND (Cheptel=@Cheptel) AND (DtFin Is Null))" & System.Environment.NewLine &
          "          END" & System.Environment.NewLine &
          "     ELSE" & System.Environment.NewLine &
          "          BEGIN" & System.Environment.NewLine &
          "               SELECT count(*)" & System.Environment.NewLine &
          "               FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "               WHERE ((IdCvoListeVolaille<>@IdCvoListeVolaille) AND (TypeVolaille=@TypeVolaille) AND (Cheptel=@Cheptel) AND (DtDebut<=@DtFin) AND (DtFin>=@DtDebut))" & System.Environment.NewLine &
          "                  OR ((IdCvoListeVolaille<>@IdCvoListeVolaille) AND (TypeVolaille=@TypeVolaille) AND (Cheptel=@Cheptel) AND (DtDebut<=@DtFin) AND (DtFin Is Null))" & System.Environment.NewLine &
          "          END" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "END")

      ' Takes no parameters and returns every row, sorted by flock, then type, then start date, so
      ' the periods of one flock and type come out together in date order. There is no filter, so
      ' the result grows with the table, and its columns follow the table through SELECT *.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_getcol_CVO_LISTE_VOLAILLE_All" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     SELECT *" & System.Environment.NewLine &
          "     FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "     ORDER BY Cheptel ASC, TypeVolaille ASC, DtDebut ASC" & System.Environment.NewLine &
          "END")

      ' Returns the periods that meet the range @DtMin to @DtMax, bounds included, for types
      ' matching @TypeVolaille, earliest start first. A row qualifies when it starts on or before
      ' @DtMax and either has no end or ends on or after @DtMin. With days and a range of 10 to
      ' 20: a period from 5 with no end qualifies, 5 to 9 does not, and 20 to 25 does. The type
      ' match uses LIKE, so '%' returns all types. A NULL @TypeVolaille or @DtMax returns nothing,
      ' and a NULL @DtMin leaves only periods with no end.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_getcol_CVO_LISTE_VOLAILLE_PeriodeType" & System.Environment.NewLine &
          "       @DtMin datetime," & System.Environment.NewLine &
          "       @DtMax datetime," & System.Environment.NewLine &
          "       @TypeVolaille varchar(4)" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     SELECT *" & System.Environment.NewLine &
          "     FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "     WHERE ((TypeVolaille like @TypeVolaille) AND (DtDebut<=@DtMax) AND ((DtFin IS NULL) OR (DtFin>=@DtMin)))" & System.Environment.NewLine &
          "     ORDER BY DtDebut ASC" & System.Environment.NewLine &
          "END")

      ' Uses the same period test and ordering as sp_getcol_CVO_LISTE_VOLAILLE_PeriodeType but
      ' filters by flock instead of type. @Cheptel is a LIKE pattern, so a prefix followed by '%'
      ' selects a group of flocks, while a full eight-character value selects one. Rows of every
      ' type for the matching flocks come back together, ordered only by DtDebut, so periods of
      ' different types are mixed in date order.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_getcol_CVO_LISTE_VOLAILLE_PeriodeCheptel" & System.Environment.NewLine &
          "       @DtMin datetime," & System.Environment.NewLine &
          "       @DtMax datetime," & System.Environment.NewLine &
          "       @Cheptel varchar(8)" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "     SELECT *" & System.Environment.NewLine &
          "     FROM dbo.CVO_LISTE_VOLAILLE" & System.Environment.NewLine &
          "     WHERE ((Cheptel like @Cheptel) AND (DtDebut<=@DtMax) AND ((DtFin IS NULL) OR (DtFin>=@DtMin)))" & System.Environment.NewLine &
          "     ORDER BY DtDebut ASC" & System.Environment.NewLine &
          "END")

      ' Lists the flocks still to be billed for a contribution type. A flock qualifies when,
      ' between @DtMin and @DtMax, it has at least one row with a quantity above 0. It is left out
      ' when any FAC_COMPL_COTISATION row of that type already has its number as NumTiers. No year
      ' filter is applied, so this holds whatever the year. GROUP BY returns each flock once,
      ' however many types or periods it has. The CTE starts right after BEGIN, so no preceding
      ' statement needs a terminating semicolon. @Departement is matched with LIKE against the
      ' flock number, so callers pass a pattern. The final rows come from the view
      ' V_CheptelAsTiers_DernierDet in the belterex schema of database EDE. That database must be
      ' reachable from this server when the procedure runs. Flocks missing from that view are
      ' dropped by the INNER JOIN.
      EnqueueWithInfo(
          "CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_Volaille" & System.Environment.NewLine &
          "       @CdTypeCotisation int," & System.Environment.NewLine &
          "       @DtMin datetime," & System.Environment.NewLine &
          "       @DtMax datetime," & System.Environment.NewLine &
          "       @Departement varchar(3)" & System.Environment.NewLine &
          "AS" & System.Environment.NewLine &
          "BEGIN" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     WITH" & System.Environment.NewLine &
          "     tmp_ListeVolaille /* Recherche éléments Cvo Volailles */" & System.Environment.NewLine &
          "     AS (" & System.Environment.NewLine &
          "         SELECT v.Cheptel" & System.Environment.NewLine &
          "         FROM dbo.CVO_LISTE_VOLAILLE v" & System.Environment.NewLine &
          "         WHERE ((v.Quantite > 0)" & System.Environment.NewLine &
          "            And (v.DtDebut<=@DtMax) AND ((v.DtFin IS NULL) OR (v.DtFin>=@DtMin)))" & System.Environment.NewLine &
          "         GROUP BY v.Cheptel" & System.Environment.NewLine &
          "        )," & System.Environment.NewLine &
          "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & System.Environment.NewLine &
          "     AS (" & System.Environment.NewLine &
          "         SELECT *" & System.Environment.NewLine &
          "         FROM tmp_ListeVolaille v" & System.Environment.NewLine &
          "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & System.Environment.NewLine &
          "                    FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
          "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & System.Environment.NewLine &
          "         ON v.Cheptel=co.NumTiers" & System.Environment.NewLine &
          "         WHERE co.IdComplCotisation IS NULL" & System.Environment.NewLine &
          "        )" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & System.Environment.NewLine &
          "     SELECT c.*" & System.Environment.NewLine &
          "     FROM tmp_FiltreCotisation f" & System.Environment.NewLine &
          "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & System.Environment.NewLine &
          "     ON f.Cheptel=c.NumTiers" & System.Environment.NewLine &
          "     WHERE f.Cheptel LIKE @Departement" & System.Environment.NewLine &
          "     ORDER BY c.NumTiers;" & System.Environment.NewLine &
          "" & System.Environment.NewLine &
          "END")

      ' Seeds the reference list under CodeRef 'ECVOVO' with one row per code and its label. Each
      ' ValRef is four characters, the width of CVO_LISTE_VOLAILLE.TypeVolaille and of the
      ' @TypeVolaille parameters, so these values fit there as they are; a longer code would not
      ' fit. Each INSERT is a separate, unconditional statement with literal values, so running
      ' them on a database that already has these rows inserts them again or fails, depending on
      ' REF_DIVERS. To add a code, add another line of the same shape with a four-character
      ' ValRef.
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','POST','Poulet Standard');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','POEX','Poulet Export');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','PEXJ','Poulet Export JA');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','POCT','Poulet Certifié');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','POLA','Poulet Label');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','DICH','Dinde + Chapon');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','CARO','Canard à rôtir');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','PINT','Pintade');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','CODE','Coquelet / Démarré');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','CAIL','Caille');")
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ECVOVO','POPI','Poulet Certifié / Pintade');")
      ' Belongs to a separate CodeRef, 'DEPART', so lookups on 'ECVOVO' do not return it. It is
      ' the only value this update adds under that CodeRef. Its order after the poultry codes does
      ' not matter, because none of these inserts depends on another.
      Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('DEPART','TD','Tout département');")

    End Sub

#End Region

  End Class

End Namespace
