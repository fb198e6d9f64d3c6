Namespace Lordaren.Elevage.Data.Updates

    '''<summary>
    '''Updates the database schema from version 52 to version 53
    '''</summary>
    Friend NotInheritable Class Version0052To0053Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor only forwards its four arguments to the base updater and queues no SQL
        ''' itself. Every statement for this step is added later by FillSqlCommands, so building an
        ''' instance has no effect on the database. A new worker from EdeDataWorker.NewInstance()
        ''' and a new EdeDataChecker are created for each updater instance rather than shared
        ''' through a field of this class.
        ''' </summary>
        Public Sub New()

            ' 52 and 53 are the schema versions this step moves between. They must agree with the
            ' class name and its summary.
            MyBase.New(EdeDataWorker.NewInstance(),
                       New EdeDataChecker(),
                       52,
                       53)

        End Sub

#Region "SQL Commands"

        ''' <summary>
        ''' The cattle table changes are enqueued before the alert table is created. The foreign key
        ''' added later points at MANELV_BOVINS.IdBovin.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Inside this call the column additions are queued ahead of the ALTER PROCEDURE and
            ' ALTER VIEW statements that name those columns, so the whole method has to stay in
            ' one block. Moving the procedure or view statements ahead of the column additions
            ' would make them fail on unknown column names.
            Maj_MANELV_BOVINS()

            ' Everything queued by this call refers to MANELV_BOVINS only through IdBovin, in the
            ' foreign key. None of it reads the four audit columns just added to that table. The
            ' alert table does carry its own DCRE, UCRE, DMAJ and UMAJ columns, typed to match
            ' those on MANELV_BOVINS.
            Create_MANELV_ALERTES()

        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Brings MANELV_BOVINS, its write procedure and its view up to the same column set in
        ''' three steps. First, four audit columns are added to the table with defaults that fill
        ''' existing rows. Next, the single insert, update and delete procedure is redefined to read
        ''' and write them. Last, the bound view is redefined to expose them. Each later statement
        ''' names the new columns, so the four column additions must run first.
        ''' </summary>
        Private Sub Maj_MANELV_BOVINS()

            ' Ajout des colonnes DCRE,UCRE,DMAJ,UMAJ sur la table MANELV_BOVINS
            EnqueueCreateColumn("ede", "MANELV_BOVINS", "DCRE", "datetime", True, False, "'01/01/2016'")
            ' The last argument is written as a SQL literal, so a text default keeps its single
            ' quotes. Existing rows take these defaults, so a 'SYSTEM' creator means the row
            ' existed before this step.
            EnqueueCreateColumn("ede", "MANELV_BOVINS", "UCRE", "varchar(10)", True, False, "'SYSTEM'")
            ' DMAJ and UMAJ start equal to DCRE and UCRE on existing rows, so an existing row
            ' reads as never updated.
            EnqueueCreateColumn("ede", "MANELV_BOVINS", "DMAJ", "datetime", True, False, "'01/01/2016'")
            ' UMAJ uses varchar(10), like UCRE here, the @UCRE and @UMAJ procedure parameters and
            ' the user columns of MANELV_ALERTES. SQL Server silently cuts a longer string passed
            ' to a varchar(10) procedure parameter, so a user name over ten characters is stored
            ' shortened rather than rejected. Widening these columns means changing the parameter
            ' declarations too. This is the last of the four column additions, so every audit
            ' column exists before the procedure and view statements queued after it.
            EnqueueCreateColumn("ede", "MANELV_BOVINS", "UMAJ", "varchar(10)", True, False, "'SYSTEM'")

            ' ALTER PROCEDURE replaces the whole parameter list, and the four new audit parameters
            ' have no defaults. Every caller must now pass @DCRE, @UCRE, @DMAJ and @UMAJ, or the
            ' call fails. The procedure must already exist in the database, because ALTER does not
            ' create it. The column additions above are enqueued first because SQL Server checks
            ' the columns of an existing table when the procedure is compiled.
            EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_BOVINS" & Environment.NewLine &
                            "      @MODE char(1)," & Environment.NewLine &
                            "      @IdBovin int OUTPUT," & Environment.NewLine &
                            "      @CdEvenement int," & Environment.NewLine &
                            "      @CdSection int," & Environment.NewLine &
                            "      @NumOrdre varchar(4)," & Environment.NewLine &
                            "      @CpBovin char(2)," & Environment.NewLine &
                            "      @Bovin varchar(12)," & Environment.NewLine &
                            "      @AgeMois int," & Environment.NewLine &
                            "      @Categorie char(2)," & Environment.NewLine &
                            "      @NumLactEnCours smallint," & Environment.NewLine &
                            "      @Sexe char(1)," & Environment.NewLine &
                            "      @NumTravail varchar(4)," & Environment.NewLine &
                            "      @DtNaiss datetime," & Environment.NewLine &
                            "      @Nom varchar(50)," & Environment.NewLine &
                            "      @RaceSujet char(2)," & Environment.NewLine &
                            "      @CpMere char(2)," & Environment.NewLine &
                            "      @NumMere varchar(12)," & Environment.NewLine &
                            "      @NomMere varchar(50)," & Environment.NewLine &
                            "      @RaceMere char(2)," & Environment.NewLine &
                            "      @CpPere char(2)," & Environment.NewLine &
                            "      @NumPere varchar(12)," & Environment.NewLine &
                            "      @NomPere varchar(50)," & Environment.NewLine &
                            "      @RacePere char(2)," & Environment.NewLine &
                            "      @NomGrandPereMaternel varchar(50)," & Environment.NewLine &
                            "      @DtDerniereIA datetime," & Environment.NewLine &
                            "      @DtDernierVelage datetime," & Environment.NewLine &
                            "      @DtPremierVelage datetime," & Environment.NewLine &
                            "      @CpChepDet char(2)," & Environment.NewLine &
                            "      @NumChepDet char(8)," & Environment.NewLine &
                            "      @NomChepDet varchar(60)," & Environment.NewLine &
                            "      @Adr1ChepDet varchar(60)," & Environment.NewLine &
                            "      @Adr2ChepDet varchar(60)," & Environment.NewLine &
                            "      @CPostChepDet char(5)," & Environment.NewLine &
                            "      @VilleChepDet varchar(60)," & Environment.NewLine &
                            "      @TypePerfLait varchar(4)," & Environment.NewLine &
                            "      @PerfLaitNumLact smallint," & Environment.NewLine &
                            "      @PerfLaitDureeLact smallint," & Environment.NewLine &
                            "      @PerfLaitProd305j int," & Environment.NewLine &
                            "      @PerfLaitTB305j smallint," & Environment.NewLine &
                            "      @PerfLaitTA305j smallint," & Environment.NewLine &
                            "      @PerfLaitDtControle datetime," & Environment.NewLine &
                            "      @DCRE datetime," & Environment.NewLine &
                            "      @UCRE varchar(10)," & Environment.NewLine &
                            "      @DMAJ datetime," & Environment.NewLine &
                            "      @UMAJ varchar(10)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "    IF (@MODE='I')" & Environment.NewLine &
                            "    BEGIN" & Environment.NewLine &
                            "           INSERT INTO ede.MANELV_BOVINS" & Environment.NewLine &
                            "                  (CdEvenement," & Environment.NewLine &
                            "                   CdSection," & Environment.NewLine &
                            "                   NumOrdre," & Environment.NewLine &
                            "                   CpBovin," & Environment.NewLine &
                            "                   Bovin," & Environment.NewLine &
                            "                   AgeMois," & Environment.NewLine &
                            "                   Categorie," & Environment.NewLine &
                            "                   NumLactEnCours," & Environment.NewLine &
                            "                   Sexe," & Environment.NewLine &
                            "                   NumTravail," & Environment.NewLine &
                            "                   DtNaiss," & Environment.NewLine &
                            "                   Nom," & Environment.NewLine &
                            "                   RaceSujet," & Environment.NewLine &
                            "                   CpMere," & Environment.NewLine &
                            "                   NumMere," & Environment.NewLine &
                            "                   NomMere," & Environment.NewLine &
                            "                   RaceMere," & Environment.NewLine &
                            "                   CpPere," & Environment.NewLine &
                            "                   NumPere," & Environment.NewLine &
                            "                   NomPere," & Environment.NewLine &
                            "                   RacePere," & Environment.NewLine &
                            "                   NomGrandPereMaternel," & Environment.NewLine &
                            "                   DtDerniereIA," & Environment.NewLine &
                            "                   DtDernierVelage," & Environment.NewLine &
                            "                   DtPremierVelage," & Environment.NewLine &
                            "                   CpChepDet," & Environment.NewLine &
                            "                   NumChepDet," & Environment.NewLine &
                            "                   NomChepDet," & Environment.NewLine &
                            "                   Adr1ChepDet," & Environment.NewLine &
                            "                   Adr2ChepDet," & Environment.NewLine &
                            "                   CPostChepDet," & Environment.NewLine &
                            "                   VilleChepDet," & Environment.NewLine &
                            "                   TypePerfLait," & Environment.NewLine &
                            "                   PerfLaitNumLact," & Environment.NewLine &
                            "                   PerfLaitDureeLact," & Environment.NewLine &
                            "                   PerfLaitProd305j," & Environment.NewLine &
                            "                   PerfLaitTB305j," & Environment.NewLine &
                            "                   PerfLaitTA305j," & Environment.NewLine &
                            "                   PerfLaitDtControle," & Environment.NewLine &
                            "                   DCRE," & Environment.NewLine &
                            "                   UCRE," & Environment.NewLine &
                            "                   DMAJ," & Environment.NewLine &
                            "                   UMAJ)" & Environment.NewLine &
                            "           VALUES" & Environment.NewLine &
                            "                  (@CdEvenement," & Environment.NewLine &
                            "                   @CdSection," & Environment.NewLine &
                            "                   @NumOrdre," & Environment.NewLine &
                            "                   @CpBovin," & Environment.NewLine &
                            "                   @Bovin," & Environment.NewLine &
                            "                   @AgeMois," & Environment.NewLine &
                            "                   @Categorie," & Environment.NewLine &
                            "                   @NumLactEnCours," & Environment.NewLine &
                            "                   @Sexe," & Environment.NewLine &
                            "                   @NumTravail," & Environment.NewLine &
                            "                   @DtNaiss," & Environment.NewLine &
                            "                   @Nom," & Environment.NewLine &
                            "                   @RaceSujet," & Environment.NewLine &
                            "                   @CpMere," & Environment.NewLine &
                            "                   @NumMere," & Environment.NewLine &
                            "                   @NomMere," & Environment.NewLine &
                            "                   @RaceMere," & Environment.NewLine &
                            "                   @CpPere," & Environment.NewLine &
                            "                   @NumPere," & Environment.NewLine &
                            "                   @NomPere," & Environment.NewLine &
                            "                   @RacePere," & Environment.NewLine &
                            "                   @NomGrandPereMaternel," & Environment.NewLine &
                            "                   @DtDerniereIA," & Environment.NewLine &
                            "                   @DtDernierVelage," & Environment.NewLine &
                            "                   @DtPremierVelage," & Environment.NewLine &
                            "                   @CpChepDet," & Environment.NewLine &
                            "                   @NumChepDet," & Environment.NewLine &
                            "                   @NomChepDet," & Environment.NewLine &
                            "                   @Adr1ChepDet," & Environment.NewLine &
                            "                   @Adr2ChepDet," & Environment.NewLine &
                            "                   @CPostChepDet," & Environment.NewLine &
                            "                   @VilleChepDet," & Environment.NewLine &
                            "                   @TypePerfLait," & Environment.NewLine &
                            "                   @PerfLaitNumLact," & Environment.NewLine &
                            "                   @PerfLaitDureeLact," & Environment.NewLine &
                            "                   @PerfLaitProd305j," & Environment.NewLine &
                            "                   @PerfLaitTB305j," & Environment.NewLine &
                            "                   @PerfLaitTA305j," & Environment.NewLine &
                            "                   @PerfLaitDtControle," & Environment.NewLine &
                            "                   @DCRE," & Environment.NewLine &
                            "                   @UCRE," & Environment.NewLine &
                            "                   @DMAJ," & Environment.NewLine &
                            "                   @UMAJ)" & Environment.NewLine &
                            "           SET @IdBovin = SCOPE_IDENTITY();" & Environment.NewLine &
                            "    END" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "    IF (@MODE='U')" & Environment.NewLine &
                            "           UPDATE ede.MANELV_BOVINS" & Environment.NewLine &
                            "           SET CdEvenement=@CdEvenement," & Environment.NewLine &
                            "               CdSection=@CdSection," & Environment.NewLine &
                            "               NumOrdre=@NumOrdre," & Environment.NewLine &
                            "               CpBovin=@CpBovin," & Environment.NewLine &
                            "               Bovin=@Bovin," & Environment.NewLine &
                            "               AgeMois=@AgeMois," & Environment.NewLine &
                            "               Categorie=@Categorie," & Environment.NewLine &
                            "               NumLactEnCours=@NumLactEnCours," & Environment.NewLine &
                            "               Sexe=@Sexe," & Environment.NewLine &
                            "               NumTravail=@NumTravail," & Environment.NewLine &
                            "               DtNaiss=@DtNaiss," & Environment.NewLine &
                            "               Nom=@Nom," & Environment.NewLine &
                            "               RaceSujet=@RaceSujet," & Environment.NewLine &
                            "               CpMere=@CpMere," & Environment.NewLine &
                            "               NumMere=@NumMere," & Environment.NewLine &
                            "               NomMere=@NomMere," & Environment.NewLine &
                            "               RaceMere=@RaceMere," & Environment.NewLine &
                            "               CpPere=@CpPere," & Environment.NewLine &
                            "               NumPere=@NumPere," & Environment.NewLine &
                            "               NomPere=@NomPere," & Environment.NewLine &
                            "               RacePere=@RacePere," & Environment.NewLine &
                            "               NomGrandPereMaternel=@NomGrandPereMaternel," & Environment.NewLine &
                            "               DtDerniereIA=@DtDerniereIA," & Environment.NewLine &
                            "               DtDernierVelage=@DtDernierVelage," & Environment.NewLine &
                            "               DtPremierVelage=@DtPremierVelage," & Environment.NewLine &
                            "               CpChepDet=@CpChepDet," & Environment.NewLine &
                            "               NumChepDet=@NumChepDet," & Environment.NewLine &
                            "               NomChepDet=@NomChepDet," & Environment.NewLine &
                            "               Adr1ChepDet=@Adr1ChepDet," & Environment.NewLine &
                            "               Adr2ChepDet=@Adr2ChepDet," & Environment.NewLine &
                            "               CPostChepDet=@CPostChepDet," & Environment.NewLine &
                            "               VilleChepDet=@VilleChepDet," & Environment.NewLine &
                            "               TypePerfLait=@TypePerfLait," & Environment.NewLine &
                            "               PerfLaitNumLact=@PerfLaitNumLact," & Environment.NewLine &
                            "               PerfLaitDureeLact=@PerfLaitDureeLact," & Environment.NewLine &
                            "               PerfLaitProd305j=@PerfLaitProd305j," & Environment.NewLine &
                            "               PerfLaitTB305j=@PerfLaitTB305j," & Environment.NewLine &
                            "               PerfLaitTA305j=@PerfLaitTA305j," & Environment.NewLine &
                            "               PerfLaitDtControle=@PerfLaitDtControle," & Environment.NewLine &
                            "               DCRE=@DCRE," & Environment.NewLine &
                            "               UCRE=@UCRE," & Environment.NewLine &
                            "               DMAJ=@DMAJ," & Environment.NewLine &
                            "               UMAJ=@UMAJ" & Environment.NewLine &
                            "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "    IF (@MODE='D')" & Environment.NewLine &
                            "           DELETE FROM ede.MANELV_BOVINS" & Environment.NewLine &
                            "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "END")

            ' Because of SCHEMABINDING, columns must be listed explicitly rather than with SELECT
            ' *, and tables need two-part names. While the view is bound, the referenced columns
            ' of MANELV_BOVINS, MANELV_SECTION and REF_DIVERS cannot be dropped or altered until
            ' this view is altered or dropped. The new audit columns must exist before this
            ' statement runs.
            EnqueueWithInfo("ALTER VIEW ede.V_MANELEV_BOVIN_DONNEES" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "SELECT bo.IDBovin," & Environment.NewLine &
                            "    bo.CdEvenement," & Environment.NewLine &
                            "    bo.CdSection," & Environment.NewLine &
                            "    bo.NumOrdre," & Environment.NewLine &
                            "    bo.CpBovin," & Environment.NewLine &
                            "    bo.Bovin," & Environment.NewLine &
                            "    bo.Categorie," & Environment.NewLine &
                            "    bo.Sexe," & Environment.NewLine &
                            "    bo.DtNaiss," & Environment.NewLine &
                            "    bo.Nom," & Environment.NewLine &
                            "    bo.RaceSujet," & Environment.NewLine &
                            "    bo.CpMere," & Environment.NewLine &
                            "    bo.NumMere," & Environment.NewLine &
                            "    bo.NomMere," & Environment.NewLine &
                            "    bo.RaceMere," & Environment.NewLine &
                            "    bo.CpPere," & Environment.NewLine &
                            "    bo.NumPere," & Environment.NewLine &
                            "    bo.NomPere," & Environment.NewLine &
                            "    bo.RacePere," & Environment.NewLine &
                            "    bo.NomGrandPereMaternel," & Environment.NewLine &
                            "    bo.AgeMois," & Environment.NewLine &
                            "    bo.CpChepDet," & Environment.NewLine &
                            "    bo.NumChepDet," & Environment.NewLine &
                            "    bo.NomChepDet," & Environment.NewLine &
                            "    bo.Adr1ChepDet," & Environment.NewLine &
                            "    bo.Adr2ChepDet," & Environment.NewLine &
                            "    bo.CPostChepDet," & Environment.NewLine &
                            "    bo.VilleChepDet," & Environment.NewLine &
                            "    bo.DtDerniereIA," & Environment.NewLine &
                            "    bo.DtDernierVelage," & Environment.NewLine &
                            "    bo.NumLactEnCours," & Environment.NewLine &
                            "    bo.TypePerfLait," & Environment.NewLine &
                            "    bo.PerfLaitNumLact," & Environment.NewLine &
                            "    bo.PerfLaitDureeLact," & Environment.NewLine &
                            "    bo.PerfLaitProd305j," & Environment.NewLine &
                            "    bo.PerfLaitTB305j," & Environment.NewLine &
                            "    bo.PerfLaitTA305j," & Environment.NewLine &
                            "    bo.PerfLaitDtControle," & Environment.NewLine &
                            "    bo.DCRE," & Environment.NewLine &
                            "    bo.UCRE," & Environment.NewLine &
                            "    bo.DMAJ," & Environment.NewLine &
                            "    bo.UMAJ," & Environment.NewLine &
                            "    sct.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                            "    sct.Description AS SectionDescription," & Environment.NewLine &
                            "    RefCategorie.LibRef AS LibCategorie" & Environment.NewLine &
                            "FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                            "    LEFT OUTER JOIN ede.MANELV_SECTION sct" & Environment.NewLine &
                            "    ON bo.CdSection = sct.IDSection" & Environment.NewLine &
                            "    LEFT OUTER JOIN (SELECT ValRef, LibRef" & Environment.NewLine &
                            "                     FROM ref.REF_DIVERS" & Environment.NewLine &
                            "                     WHERE (CodeRef = 'MAELCA')) AS RefCategorie" & Environment.NewLine &
                            "    ON bo.Categorie = RefCategorie.ValRef;")

        End Sub

        ''' <summary>
        ''' Dropping and recreating means each run of this step starts from an empty MANELV_ALERTES.
        ''' Any rows already in that table are lost.
        ''' </summary>
        Private Sub Create_MANELV_ALERTES()

            ' The procedures for MANELV_ALERTES are created further down with CREATE PROCEDURE,
            ' not ALTER. CREATE fails when a procedure of that name already exists, so these drops
            ' are what let the step run again on a database that already has them. They are queued
            ' before the table drop so nothing refers to the table when it goes.
            EnqueueDropProcedure("ede.Action_MANELV_ALERTES", True)
            ' The three procedures are dropped one by one, because dropping the table does not
            ' remove procedures that use it.
            EnqueueDropProcedure("ede.sp_get_MANELV_ALERTES_Id", True)
            ' The names dropped here must match those created at the end of this method character
            ' for character. If a procedure is renamed in only one place, the old one remains in
            ' the database, still pointing at the recreated table, while the new one is created
            ' beside it.
            EnqueueDropProcedure("ede.sp_getcol_MANELV_ALERTES_Bovin", True)
            ' The table is dropped after its procedures, and its index and foreign key are dropped
            ' along with it. The recreation below therefore always starts from nothing.
            EnqueueDropTable("ede.MANELV_ALERTES", True)

            ' A NULL DtLevee marks an alert as still active, which is the rule the listing
            ' procedure filters on. Code is a tinyint, limited to 0 to 255. Text columns set
            ' French_CI_AS explicitly, so comparisons are case-insensitive and accent-sensitive
            ' whatever the database default is. The table is placed on the EDE filegroup, which
            ' must already exist.
            EnqueueWithInfo("CREATE TABLE ede.MANELV_ALERTES (" & Environment.NewLine &
                            "  IdAlerte int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                            "  CdBovin int NOT NULL," & Environment.NewLine &
                            "  Code tinyint NOT NULL," & Environment.NewLine &
                            "  Libelle varchar(255) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Commentaire varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  DtLevee datetime NULL," & Environment.NewLine &
                            "  UserLevee varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  DCRE datetime NOT NULL," & Environment.NewLine &
                            "  UCRE varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  DMAJ datetime NOT NULL," & Environment.NewLine &
                            "  UMAJ varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT MANELV_ALERTES_pk PRIMARY KEY CLUSTERED (IdAlerte)" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON EDE")

            ' This index on CdBovin serves the per-animal listing procedure and the foreign key
            ' check made when an animal row is deleted.
            EnqueueCreateIndex("ede.MANELV_ALERTES", "MANELV_ALERTES_idx", "CdBovin", "EDE")
            ' With NO ACTION on delete, a MODE 'D' call to Action_MANELV_BOVINS fails for any
            ' animal that still has alerts. Its alerts have to be deleted first. Every inserted or
            ' updated CdBovin must also match an existing IdBovin.
            EnqueueCreateForeignKey("ede.MANELV_ALERTES", "MANELV_ALERTES_fk", "CdBovin", "ede.MANELV_BOVINS", "IdBovin", "NO ACTION", "NO ACTION")

            ' MODE follows the same convention as Action_MANELV_BOVINS. 'I' inserts and returns
            ' the new key through @IdAlerte. 'U' rewrites every column of the row matching
            ' @IdAlerte. 'D' deletes that row. Any other MODE value changes nothing and raises no
            ' error. Lifting an alert is an update that sets DtLevee and UserLevee.
            EnqueueWithInfo("CREATE PROCEDURE ede.Action_MANELV_ALERTES" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdAlerte int OUTPUT," & Environment.NewLine &
                            "       @CdBovin int," & Environment.NewLine &
                            "       @Code tinyint," & Environment.NewLine &
                            "       @Libelle varchar(255)," & Environment.NewLine &
                            "       @Commentaire varchar(250)," & Environment.NewLine &
                            "       @DtLevee datetime," & Environment.NewLine &
                            "       @UserLevee varchar(10)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @UCRE varchar(10)," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @UMAJ varchar(10)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "     BEGIN" & Environment.NewLine &
                            "       INSERT INTO ede.MANELV_ALERTES" & Environment.NewLine &
                            "       " & vbTab & " (CdBovin," & Environment.NewLine &
                            "          Code," & Environment.NewLine &
                            "          Libelle," & Environment.NewLine &
                            "          Commentaire," & Environment.NewLine &
                            "          DtLevee," & Environment.NewLine &
                            "          UserLevee," & Environment.NewLine &
                            "          DCRE," & Environment.NewLine &
                            "          UCRE," & Environment.NewLine &
                            "          DMAJ," & Environment.NewLine &
                            "          UMAJ)" & Environment.NewLine &
                            "       VALUES" & Environment.NewLine &
                            "       " & vbTab & " (@CdBovin," & Environment.NewLine &
                            "          @Code," & Environment.NewLine &
                            "          @Libelle," & Environment.NewLine &
                            "          @Commentaire," & Environment.NewLine &
                            "          @DtLevee," & Environment.NewLine &
                            "          @UserLevee," & Environment.NewLine &
                            "          @DCRE," & Environment.NewLine &
                            "          @UCRE," & Environment.NewLine &
                            "          @DMAJ," & Environment.NewLine &
                            "          @UMAJ);" & Environment.NewLine &
                            "       SET @IdAlerte = SCOPE_IDENTITY();" & Environment.NewLine &
                            "     END" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "       UPDATE ede.MANELV_ALERTES" & Environment.NewLine &
                            "       SET CdBovin=@CdBovin," & Environment.NewLine &
                            "           Code=@Code," & Environment.NewLine &
                            "           Libelle=@Libelle," & Environment.NewLine &
                            "           Commentaire=@Commentaire," & Environment.NewLine &
                            "           DtLevee=@DtLevee," & Environment.NewLine &
                            "           UserLevee=@UserLevee," & Environment.NewLine &
                            "           DCRE=@DCRE," & Environment.NewLine &
                            "           UCRE=@UCRE," & Environment.NewLine &
                            "           DMAJ=@DMAJ," & Environment.NewLine &
                            "           UMAJ=@UMAJ" & Environment.NewLine &
                            "       WHERE IdAlerte=@IdAlerte;" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "       DELETE FROM ede.MANELV_ALERTES" & Environment.NewLine &
                            "       WHERE IdAlerte=@IdAlerte;" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "END")

            ' IdAlerte is the primary key, so this returns at most one row, and no row for an
            ' unknown id. SELECT * follows the table's column order, so adding a column changes
            ' the shape of the result.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_MANELV_ALERTES_Id" & Environment.NewLine &
                            "       @IdAlerte int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM ede.MANELV_ALERTES" & Environment.NewLine &
                            "  WHERE IdAlerte=@IdAlerte" & Environment.NewLine &
                            "END")

            ' @bActifs selects open alerts, where DtLevee is NULL, and @bLevees selects lifted
            ' ones. For example, with 1 and 0 only open alerts come back, with 1 and 1 all of
            ' them, and with 0 and 0 none. A NULL flag acts like 0, because NULL=1 is never true.
            ' Rows are ordered by Code only, so alerts sharing a Code come back in no set order.
            ' An unknown @Cdbovin gives an empty result.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_ALERTES_Bovin" & Environment.NewLine &
                            "       @Cdbovin int," & Environment.NewLine &
                            "       @bActifs bit," & Environment.NewLine &
                            "       @bLevees bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "" & Environment.NewLine &
                            vbTab & "SELECT *" & Environment.NewLine &
                            vbTab & "FROM ede.MANELV_ALERTES" & Environment.NewLine &
                            "    WHERE ((CdBovin=@Cdbovin)" & Environment.NewLine &
                            "       AND (((DtLevee IS NULL) AND (@bActifs=1))" & Environment.NewLine &
                            "         OR ((DtLevee IS NOT NULL) AND (@bLevees=1))" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "          )" & Environment.NewLine &
                            "    ORDER BY Code ASC;" & Environment.NewLine &
                            "" & Environment.NewLine &
                            "END")

        End Sub

#End Region

    End Class

End Namespace
