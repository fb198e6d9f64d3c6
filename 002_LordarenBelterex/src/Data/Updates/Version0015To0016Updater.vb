Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' One schema step of the Belterex database, from version 15 to 16. This class only builds SQL
    ''' text and hands it to the base class's Enqueue methods. The queued statements depend on
    ''' earlier ones: procedures are dropped before their tables, tables exist before their indexes
    ''' and procedures, and the view comes after both tables it reads.
    ''' </summary>
    Friend NotInheritable Class Version0015To0016Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Builds no SQL itself. The base class receives the worker returned by
        ''' BelterexDataWorker.NewInstance, a new BelterexDataChecker and the version pair. The
        ''' statements come from FillSqlCommands below.
        ''' </summary>
        Public Sub New()
            ' 15 and 16 are the versions this step goes from and to. They must match the class
            ' name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 15, 16)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            '****************************************
            ' sp_SPTBCH_X_ULTYCO_67
            '****************************************
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_X_ULTYCO_67" & Environment.NewLine &
                   "       @COPAUL char(2)," & Environment.NewLine &
                   "       @NUMEUL char(13)," & Environment.NewLine &
                   "       @DACOCL datetime," & Environment.NewLine &
                   "       @NACOCL char(1)," & Environment.NewLine &
                   "       @REMESU char(1)," & Environment.NewLine &
                   "       @TROBCL char(1)," & Environment.NewLine &
                   "       @FRPACL char(2)," & Environment.NewLine &
                   "       @NUMOCL char(4)," & Environment.NewLine &
                   "       @DAFICL datetime," & Environment.NewLine &
                   "       @PRROTR char(1)," & Environment.NewLine &
                   "       @SECHCL varchar(3)," & Environment.NewLine &
                   "       @COSICO char(1)," & Environment.NewLine &
                   "       @DCRE datetime," & Environment.NewLine &
                   "       @DMAJ datetime," & Environment.NewLine &
                   "       @COOC char(4)," & Environment.NewLine &
                   "       @COSI char(1)," & Environment.NewLine &
                   "       @COSU char(1)" & Environment.NewLine &
                   "AS" & Environment.NewLine &
                   "BEGIN" & Environment.NewLine & Environment.NewLine &
                   "     INSERT INTO belterex.ULTYCO" & Environment.NewLine &
                   "           (COPAUL," & Environment.NewLine &
                   "            NUMEUL," & Environment.NewLine &
                   "            DACOCL," & Environment.NewLine &
                   "            NACOCL," & Environment.NewLine &
                   "            REMESU," & Environment.NewLine &
                   "            TROBCL," & Environment.NewLine &
                   "            FRPACL," & Environment.NewLine &
                   "            NUMOCL," & Environment.NewLine &
                   "            DAFICL," & Environment.NewLine &
                   "            PRROTR," & Environment.NewLine &
                   "            SECHCL," & Environment.NewLine &
                   "            COSICO," & Environment.NewLine &
                   "            DCRE," & Environment.NewLine &
                   "            DMAJ," & Environment.NewLine &
                   "            COOC," & Environment.NewLine &
                   "            COSI," & Environment.NewLine &
                   "            COSU," & Environment.NewLine &
                   "            Cheptel," & Environment.NewLine &
                   "            Departement)" & Environment.NewLine &
                   "     VALUES" & Environment.NewLine &
                   "           (@COPAUL," & Environment.NewLine &
                   "            @NUMEUL," & Environment.NewLine &
                   "            @DACOCL," & Environment.NewLine &
                   "            @NACOCL," & Environment.NewLine &
                   "            @REMESU," & Environment.NewLine &
                   "            @TROBCL," & Environment.NewLine &
                   "            @FRPACL," & Environment.NewLine &
                   "            @NUMOCL," & Environment.NewLine &
                   "            @DAFICL," & Environment.NewLine &
                   "            @PRROTR," & Environment.NewLine &
                   "            @SECHCL," & Environment.NewLine &
                   "            @COSICO," & Environment.NewLine &
                   "            @DCRE," & Environment.NewLine &
                   "            @DMAJ," & Environment.NewLine &
                   "            @COOC," & Environment.NewLine &
                   "            @COSI," & Environment.NewLine &
                   "            @COSU," & Environment.NewLine &
                   "            LEFT(@NUMEUL,8)," & Environment.NewLine &
                   "            LEFT(@NUMEUL,2));" & Environment.NewLine & Environment.NewLine &
                   "END")

            '***************************************
            ' sp_get_ULTYCO_CheptelDt
            '****************************************
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_ULTYCO_CheptelDt" & Environment.NewLine &
              "       @Cheptel char(8)," & Environment.NewLine &
              "       @DtRech datetime" & Environment.NewLine &
              "AS" & Environment.NewLine &
              "BEGIN" & Environment.NewLine &
              "  SELECT * FROM belterex.ULTYCO" & Environment.NewLine &
              "  WHERE ((Cheptel=@Cheptel) AND (COSU=0)" & Environment.NewLine &
              "     AND (((DACOCL<=@DtRech) AND (DAFICL IS NULL))" & Environment.NewLine &
              "       OR ((DACOCL<=@DtRech) AND (DAFICL>=@DtRech))))" & Environment.NewLine &
              "END")

            '******************************************
            ' sp_getcol_ULTYCO
            '****************************************
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_ULTYCO" & Environment.NewLine &
                  "       @Cheptel char(8)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "  SELECT * FROM belterex.ULTYCO" & Environment.NewLine &
                  "  WHERE (Cheptel=@Cheptel) AND (COSU=0)" & Environment.NewLine &
                  "  ORDER BY DACOCL ASC" & Environment.NewLine &
                  "END")

            ' Ajout d'un index sur COSU
            EnqueueCreateIndex("belterex.ULTYCO", "ULTYCO_idx4", "COSU", "INDEX")

            ' Maj_LACT creates and drops only lactation objects and none of the REFLET ones, so
            ' its place relative to the next four calls does not matter to the SQL. Those four
            ' must keep their order.
            Maj_LACT()
            ' Each call below only appends statements to the queue, so the order of the calls is
            ' the order of the statements. This one queues the two old insert procedures, then
            ' V_REFLETS, then REFLET and REFLETHIST.
            Drop_REFLETS()
            ' Creates CL_REFLET_D with its primary key on UL and DaCtle, two indexes and
            ' sp_SPTBCH_V_CL_REFLET_D. That procedure has no Cheptel parameter and stores
            ' LEFT(@UL, 8), so a caller cannot set Cheptel apart from UL.
            Maj_REFLET_D()
            ' sp_SPTBCH_V_CL_REFLET_H takes the same parameters in the same order as the
            ' CL_REFLET_D procedure, so the same argument list fills either table and only the
            ' procedure name decides which one.
            Maj_REFLET_H()
            ' Must stay last. The schema-bound view needs both CL_REFLET tables to exist with
            ' every column it lists, and its procedures select from the view.
            Create_V_REFLETS()
        End Sub

        Private Sub Maj_LACT()
            '****************************************
            ' Suppim des procedures
            '****************************************
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_LACT67", False)
            ' The old procedures go before the LACT table, because dropping a table leaves the
            ' procedures that use it in place. Their replacements are named after CL_LACT, so
            ' callers of sp_SPTBCH_V_LACT67, sp_get_LACT or sp_getcol_LACT fail once this step has
            ' run.
            EnqueueDropProcedure("belterex.sp_get_LACT", False)
            EnqueueDropProcedure("belterex.sp_getcol_LACT", False)

            '****************************************
            ' Suppim de la table BELTEREX.LACT
            '****************************************
            EnqueueDropTable("belterex.LACT", False)

            '****************************************
            ' Creation de la table belterex.CL_LACT
            '****************************************
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_LACT] (" & Environment.NewLine &
                 "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [CaNoQu] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [DaTaDe] datetime NULL," & Environment.NewLine &
                 "  [DaTariss1] datetime NOT NULL," & Environment.NewLine &
                 "  [DuLact] smallint NOT NULL," & Environment.NewLine &
                 "  [LA305L] int NOT NULL," & Environment.NewLine &
                 "  [LaToLa] int NOT NULL," & Environment.NewLine &
                 "  [MG305L] int NOT NULL," & Environment.NewLine &
                 "  [MGToLa] int NOT NULL," & Environment.NewLine &
                 "  [MP305L] int NOT NULL," & Environment.NewLine &
                 "  [MPToLa] int NOT NULL," & Environment.NewLine &
                 "  [MSU305] int NOT NULL," & Environment.NewLine &
                 "  [MSUToLa] int NOT NULL," & Environment.NewLine &
                 "  [NomBovi] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [NomPere] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [NuLact] smallint NOT NULL," & Environment.NewLine &
                 "  [Race] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [TB305L] smallint NOT NULL," & Environment.NewLine &
                 "  [TBTOLA] smallint NOT NULL," & Environment.NewLine &
                 "  [TP305L] smallint NOT NULL," & Environment.NewLine &
                 "  [TPToLa] smallint NOT NULL," & Environment.NewLine &
                 "  [TyQuLa] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [Velage] datetime NOT NULL," & Environment.NewLine &
                 "  [Cheptel] varchar(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                 ")" & Environment.NewLine &
                 "ON [BELTEREX]")

            '****************************************
            ' Création des index de cl_lact
            '****************************************
            EnqueueCreateIndex("[belterex].[CL_LACT]", "CL_LACT_idx", "Bovin", "INDEX")
            ' Each index covers a single column and none is unique, so they speed lookups but
            ' enforce no key. Both read procedures filter on Bovin, which CL_LACT_idx above
            ' covers. NuLact has no index, so the NuLact test in sp_get_CL_LACT and the NuLact
            ' ordering in sp_getcol_CL_LACT work on the rows found for that Bovin.
            EnqueueCreateIndex("[belterex].[CL_LACT]", "CL_LACT_idx2", "UL", "INDEX")
            ' Cheptel is never passed in, because the insert procedure stores LEFT(@UL, 8). A UL
            ' of 'ABCDEFGH12345' is indexed under 'ABCDEFGH', and a UL shorter than eight
            ' characters is stored whole.
            EnqueueCreateIndex("[belterex].[CL_LACT]", "CL_LACT_idx3", "Cheptel", "INDEX")
            ' Velage is NOT NULL and is converted from a date-only string, so each indexed value
            ' sits at midnight. A lookup by exact Velage must use a midnight datetime to match.
            EnqueueCreateIndex("[belterex].[CL_LACT]", "CL_LACT_idx4", "Velage", "INDEX")
            ' Departement comes straight from @Departement. In ULTYCO the altered insert derives
            ' it from LEFT(@NUMEUL, 2), but here it need not equal the first two characters of UL
            ' or Cheptel.
            EnqueueCreateIndex("[belterex].[CL_LACT]", "CL_LACT_idx5", "Departement", "INDEX")

            '****************************************
            ' Creation de la procedure sp_SPTBCH_V_CL_LACT
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_LACT" & Environment.NewLine &
                "       @Bovin varchar(12)," & Environment.NewLine &
                "       @CaNoQu varchar(1)," & Environment.NewLine &
                "       @DaTaDe varchar(10)," & Environment.NewLine &
                "       @DaTariss1 varchar(10)," & Environment.NewLine &
                "       @DuLact smallint," & Environment.NewLine &
                "       @LA305L int," & Environment.NewLine &
                "       @LaToLa int," & Environment.NewLine &
                "       @MG305L int," & Environment.NewLine &
                "       @MGToLa int," & Environment.NewLine &
                "       @MP305L int," & Environment.NewLine &
                "       @MPToLa int," & Environment.NewLine &
                "       @MSU305 int," & Environment.NewLine &
                "       @MSUToLa int," & Environment.NewLine &
                "       @NomBovi varchar(10)," & Environment.NewLine &
                "       @NomPere varchar(10)," & Environment.NewLine &
                "       @NuLact smallint," & Environment.NewLine &
                "       @Race varchar(2)," & Environment.NewLine &
                "       @TB305L smallint," & Environment.NewLine &
                "       @TBTOLA smallint," & Environment.NewLine &
                "       @TP305L smallint," & Environment.NewLine &
                "       @TPToLa smallint," & Environment.NewLine &
                "       @TyQuLa varchar(2)," & Environment.NewLine &
                "       @UL varchar(13)," & Environment.NewLine &
                "       @Velage varchar(10)," & Environment.NewLine &
                "       @Departement varchar(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_LACT" & Environment.NewLine &
                "           (Bovin," & Environment.NewLine &
                "            CaNoQu," & Environment.NewLine &
                "            DaTaDe," & Environment.NewLine &
                "            DaTariss1," & Environment.NewLine &
                "            DuLact," & Environment.NewLine &
                "            LA305L," & Environment.NewLine &
                "            LaToLa," & Environment.NewLine &
                "            MG305L," & Environment.NewLine &
                "            MGToLa," & Environment.NewLine &
                "            MP305L," & Environment.NewLine &
                "            MPToLa," & Environment.NewLine &
                "            MSU305," & Environment.NewLine &
                "            MSUToLa," & Environment.NewLine &
                "            NomBovi," & Environment.NewLine &
                "            NomPere," & Environment.NewLine &
                "            NuLact," & Environment.NewLine &
                "            Race," & Environment.NewLine &
                "            TB305L," & Environment.NewLine &
                "            TBTOLA," & Environment.NewLine &
                "            TP305L," & Environment.NewLine &
                "            TPToLa," & Environment.NewLine &
                "            TyQuLa," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            Velage," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Bovin," & Environment.NewLine &
                "            @CaNoQu," & Environment.NewLine &
                "            CONVERT(datetime, @DaTaDe, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaTariss1, 102)," & Environment.NewLine &
                "            @DuLact," & Environment.NewLine &
                "            @LA305L," & Environment.NewLine &
                "            @LaToLa," & Environment.NewLine &
                "            @MG305L," & Environment.NewLine &
                "            @MGToLa," & Environment.NewLine &
                "            @MP305L," & Environment.NewLine &
                "            @MPToLa," & Environment.NewLine &
                "            @MSU305," & Environment.NewLine &
                "            @MSUToLa," & Environment.NewLine &
                "            @NomBovi," & Environment.NewLine &
                "            @NomPere," & Environment.NewLine &
                "            @NuLact," & Environment.NewLine &
                "            @Race," & Environment.NewLine &
                "            @TB305L," & Environment.NewLine &
                "            @TBTOLA," & Environment.NewLine &
                "            @TP305L," & Environment.NewLine &
                "            @TPToLa," & Environment.NewLine &
                "            @TyQuLa," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            CONVERT(datetime, @Velage, 102)," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Departement);" & Environment.NewLine & Environment.NewLine &
                  "END")

            '****************************************
            ' Creation de la procedure sp_get_CL_LACT
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_LACT" & Environment.NewLine &
                "       @Bovin varchar(12)," & Environment.NewLine &
                "       @NuLact smallint" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM belterex.CL_LACT" & Environment.NewLine &
                "  WHERE ((Bovin=@Bovin) AND (NuLact=@NuLact))" & Environment.NewLine &
                   "END")

            '*****************************************
            ' Création de la procedure sp_getcol_CL_LACT
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_LACT" & Environment.NewLine &
                   "       @Bovin varchar(12)" & Environment.NewLine &
                   "AS" & Environment.NewLine &
                   "BEGIN" & Environment.NewLine &
                   "  SELECT *" & Environment.NewLine &
                   "  FROM belterex.CL_LACT" & Environment.NewLine &
                   "  WHERE Bovin=@Bovin ORDER BY NuLact ASC" & Environment.NewLine &
                   "END")
        End Sub

        ''' <summary>
        ''' Removes the old summary objects. The two insert procedures and the view are dropped
        ''' before the tables they use. Neither a procedure nor a view is removed along with its
        ''' table, and a view created WITH SCHEMABINDING would make DROP TABLE fail. Nothing here
        ''' copies rows out of REFLET or REFLETHIST, so their contents are gone after this step and
        ''' the new tables start empty. The replacements have different names, so callers still
        ''' using sp_SPTBCH_V_REFLET67, sp_SPTBCH_V_REFLETHIST67 or V_REFLETS get an
        ''' object-not-found error once this has run.
        ''' </summary>
        Private Sub Drop_REFLETS()
            '****************************************
            ' Suppim des procedures REFLET
            '****************************************
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_REFLET67", False)
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_REFLETHIST67", False)

            '****************************************
            ' Suppim de la view REFLETS
            '****************************************
            EnqueueDropView("belterex.V_REFLETS", True)

            '****************************************
            ' Suppim de la table BELTEREX.REFLET
            '****************************************
            EnqueueDropTable("[belterex].[REFLET]", False)

            '****************************************
            ' Suppim de la table BELTEREX.REFLETHIST
            '****************************************
            EnqueueDropTable("[belterex].[REFLETHIST]", False)

        End Sub
        Private Sub Maj_REFLET_D()
            '****************************************
            ' Creation de la table REFLET_D
            '****************************************
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_REFLET_D] (" & Environment.NewLine &
                "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [NivEtA] int NOT NULL," & Environment.NewLine &
                "  [Baisse] int NOT NULL," & Environment.NewLine &
                "  [MG12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                "  [MP12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                "  [CeKgLa] int NULL," & Environment.NewLine &
                "  [Cell12] int NULL," & Environment.NewLine &
                "  [Civili] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [CoutCompl] decimal(3, 2) NULL," & Environment.NewLine &
                "  [PrixMoyConc] decimal(3, 2) NULL," & Environment.NewLine &
                "  [CoefTraiteAT] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [TotCompl] int NULL," & Environment.NewLine &
                "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [CoProd] int NULL," & Environment.NewLine &
                "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [DaCtle] datetime NOT NULL," & Environment.NewLine &
                "  [EuroKgLa] int NULL," & Environment.NewLine &
                "  [GrouAli] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [GrouProd] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [LaitAuton] decimal(4, 1) NULL," & Environment.NewLine &
                "  [Lait12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                "  [LaitTot] decimal(5, 1) NOT NULL," & Environment.NewLine &
                "  [LPUFCO] decimal(5, 1) NULL," & Environment.NewLine &
                "  [LPUFFG] decimal(5, 1) NULL," & Environment.NewLine &
                "  [LaitVT] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [CellMoyMu] int NULL," & Environment.NewLine &
                "  [CellMoyPri] int NULL," & Environment.NewLine &
                "  [CellMoyT] int NOT NULL," & Environment.NewLine &
                "  [RgMoyLac] decimal(2, 1) NOT NULL," & Environment.NewLine &
                "  [MMC] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [MSU12] decimal(5, 1) NOT NULL," & Environment.NewLine &
                "  [NB300T] int NOT NULL," & Environment.NewLine &
                "  [NB800T] int NOT NULL," & Environment.NewLine &
                "  [NB300M] int NULL," & Environment.NewLine &
                "  [NB380M] int NULL," & Environment.NewLine &
                "  [NB800M] int NULL," & Environment.NewLine &
                "  [NB300P] int NULL," & Environment.NewLine &
                "  [NB380P] int NULL," & Environment.NewLine &
                "  [NB800P] int NULL," & Environment.NewLine &
                "  [NbL1C1Vel] int NOT NULL," & Environment.NewLine &
                "  [NbLXC1Vel] int NOT NULL," & Environment.NewLine &
                "  [NbC1Vel] int NULL," & Environment.NewLine &
                "  [NbVTMu] int NULL," & Environment.NewLine &
                "  [NbNC] int NULL," & Environment.NewLine &
                "  [NbTaries] int NULL," & Environment.NewLine &
                "  [NbVP] int NOT NULL," & Environment.NewLine &
                "  [NbVT] int NOT NULL," & Environment.NewLine &
                "  [NiVePri] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [NiVeMu] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [NomPre] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [PC300T] decimal(5, 2) NOT NULL," & Environment.NewLine &
                "  [PC800T] decimal(5, 2) NOT NULL," & Environment.NewLine &
                "  [PCLI80] decimal(5, 2) NULL," & Environment.NewLine &
                "  [PCL1] decimal(5, 2) NULL," & Environment.NewLine &
                "  [PrixLait] decimal(3, 2) NOT NULL," & Environment.NewLine &
                "  [ProdLaHCon] decimal(4, 1) NULL," & Environment.NewLine &
                "  [RaceDom] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [RappTrait] decimal(3, 2) NULL," & Environment.NewLine &
                "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [TotLaiPri] decimal(4, 1) NULL," & Environment.NewLine &
                "  [Uree] decimal(5, 2) NULL," & Environment.NewLine &
                "  [TB12] decimal(4, 2) NOT NULL," & Environment.NewLine &
                "  [TBmoy] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [TBmoyVelPri] decimal(4, 2) NULL," & Environment.NewLine &
                "  [CellPriVel] decimal(4, 2) NULL," & Environment.NewLine &
                "  [DaCes] datetime NULL," & Environment.NewLine &
                "  [DaCrea] datetime NOT NULL," & Environment.NewLine &
                "  [TotDurLact] int NULL," & Environment.NewLine &
                "  [TP12] decimal(4, 2) NOT NULL," & Environment.NewLine &
                "  [TPmoy] decimal(3, 1) NOT NULL," & Environment.NewLine &
                "  [TPmoyVelPri] decimal(4, 2) NULL," & Environment.NewLine &
                "  [PerTraite] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [ValEnergFour] decimal(5, 1) NULL," & Environment.NewLine &
                "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  [Departement] char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            '****************************************
            ' Creation de la cle primaire de la table CL_REFLET_D
            '****************************************
            EnqueueCreatePrimaryKey("[belterex].[CL_REFLET_D]", "CL_REFLET_D_pk", "UL, DaCtle", "BELTEREX")

            '****************************************
            ' Création des index de la table CL_REFLET_D
            '****************************************
            EnqueueCreateIndex("[belterex].[CL_REFLET_D]", "CL_REFLET_D_idx", "Cheptel", "INDEX")
            ' The view procedures filter both tables on Cheptel, which CL_REFLET_D_idx covers.
            ' Departement is stored as the caller passes it and not derived from UL, so this index
            ' holds whatever the callers sent.
            EnqueueCreateIndex("[belterex].[CL_REFLET_D]", "CL_REFLET_D_idx1", "Departement", "INDEX")

            '****************************************
            ' Creation de la procedure sp_SPTBCH_V_CL_REFLET_D
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_D" & Environment.NewLine &
               "       @Adresse varchar(30)," & Environment.NewLine &
               "       @Adresse2 varchar(30)," & Environment.NewLine &
               "       @NivEtA int," & Environment.NewLine &
               "       @Baisse int," & Environment.NewLine &
               "       @MG12 decimal(7, 1)," & Environment.NewLine &
               "       @MP12 decimal(7, 1)," & Environment.NewLine &
               "       @CeKgLa int," & Environment.NewLine &
               "       @Cell12 int," & Environment.NewLine &
               "       @Civili varchar(4)," & Environment.NewLine &
               "       @CoutCompl decimal(3, 2)," & Environment.NewLine &
               "       @PrixMoyConc decimal(3, 2)," & Environment.NewLine &
               "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
               "       @TotCompl int," & Environment.NewLine &
               "       @Commune varchar(30)," & Environment.NewLine &
               "       @CoProd int," & Environment.NewLine &
               "       @CPostal varchar(5)," & Environment.NewLine &
               "       @DaCtle varchar(10)," & Environment.NewLine &
               "       @EuroKgLa int," & Environment.NewLine &
               "       @GrouAli varchar(2)," & Environment.NewLine &
               "       @GrouProd varchar(2)," & Environment.NewLine &
               "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
               "       @Lait12 decimal(7, 1)," & Environment.NewLine &
               "       @LaitTot decimal(5, 1)," & Environment.NewLine &
               "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
               "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
               "       @LaitVT decimal(3, 1)," & Environment.NewLine &
               "       @CellMoyMu int," & Environment.NewLine &
               "       @CellMoyPri int," & Environment.NewLine &
               "       @CellMoyT int," & Environment.NewLine &
               "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
               "       @MMC decimal(3, 1)," & Environment.NewLine &
               "       @MSU12 decimal(5, 1)," & Environment.NewLine &
               "       @NB300T int," & Environment.NewLine &
               "       @NB800T int," & Environment.NewLine &
               "       @NB300M int," & Environment.NewLine &
               "       @NB380M int," & Environment.NewLine &
               "       @NB800M int," & Environment.NewLine &
               "       @NB300P int," & Environment.NewLine &
               "       @NB380P int," & Environment.NewLine &
               "       @NB800P int," & Environment.NewLine &
               "       @NbL1C1Vel int," & Environment.NewLine &
               "       @NbLXC1Vel int," & Environment.NewLine &
               "       @NbC1Vel int," & Environment.NewLine &
               "       @NbVTMu int," & Environment.NewLine &
               "       @NbNC int," & Environment.NewLine &
               "       @NbTaries int," & Environment.NewLine &
               "       @NbVP int," & Environment.NewLine &
               "       @NbVT int," & Environment.NewLine &
               "       @NiVePri decimal(3, 1)," & Environment.NewLine &
               "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
               "       @NomPre varchar(30)," & Environment.NewLine &
               "       @UL char(13)," & Environment.NewLine &
               "       @NumMicro varchar(3)," & Environment.NewLine &
               "       @Origine varchar(1)," & Environment.NewLine &
               "       @PC300T decimal(5, 2)," & Environment.NewLine &
               "       @PC800T decimal(5, 2)," & Environment.NewLine &
               "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
               "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(3, 2)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(4, 1)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @Departement char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_D" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
               "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Departement)" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

        ''' <summary>
        ''' Creates CL_REFLET_H with the same columns, key, indexes and insert procedure as
        ''' CL_REFLET_D, differing only in the table and object names. The view unions the two
        ''' tables column by column, so any change made here must also be made in Maj_REFLET_D and
        ''' in both branches of V_CL_REFLETS, in the same position. The decimal caps and NOT NULL
        ''' rules described for CL_REFLET_D apply unchanged. As in that table, the key on UL and
        ''' DaCtle allows one summary per UL per day, because DaCtle always comes from a date-only
        ''' string.
        ''' </summary>
        Private Sub Maj_REFLET_H()
            '****************************************
            ' Creation de la table REFLET_H
            '****************************************
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_REFLET_H] (" & Environment.NewLine &
                 "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [NivEtA] int NOT NULL," & Environment.NewLine &
                 "  [Baisse] int NOT NULL," & Environment.NewLine &
                 "  [MG12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                 "  [MP12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                 "  [CeKgLa] int NULL," & Environment.NewLine &
                 "  [Cell12] int NULL," & Environment.NewLine &
                 "  [Civili] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [CoutCompl] decimal(3, 2) NULL," & Environment.NewLine &
                 "  [PrixMoyConc] decimal(3, 2) NULL," & Environment.NewLine &
                 "  [CoefTraiteAT] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [TotCompl] int NULL," & Environment.NewLine &
                 "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [CoProd] int NULL," & Environment.NewLine &
                 "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [DaCtle] datetime NOT NULL," & Environment.NewLine &
                 "  [EuroKgLa] int NULL," & Environment.NewLine &
                 "  [GrouAli] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [GrouProd] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [LaitAuton] decimal(4, 1) NULL," & Environment.NewLine &
                 "  [Lait12] decimal(7, 1) NOT NULL," & Environment.NewLine &
                 "  [LaitTot] decimal(5, 1) NOT NULL," & Environment.NewLine &
                 "  [LPUFCO] decimal(5, 1) NULL," & Environment.NewLine &
                 "  [LPUFFG] decimal(5, 1) NULL," & Environment.NewLine &
                 "  [LaitVT] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [CellMoyMu] int NULL," & Environment.NewLine &
                 "  [CellMoyPri] int NULL," & Environment.NewLine &
                 "  [CellMoyT] int NOT NULL," & Environment.NewLine &
                 "  [RgMoyLac] decimal(2, 1) NOT NULL," & Environment.NewLine &
                 "  [MMC] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [MSU12] decimal(5, 1) NOT NULL," & Environment.NewLine &
                 "  [NB300T] int NOT NULL," & Environment.NewLine &
                 "  [NB800T] int NOT NULL," & Environment.NewLine &
                 "  [NB300M] int NULL," & Environment.NewLine &
                 "  [NB380M] int NULL," & Environment.NewLine &
                 "  [NB800M] int NULL," & Environment.NewLine &
                 "  [NB300P] int NULL," & Environment.NewLine &
                 "  [NB380P] int NULL," & Environment.NewLine &
                 "  [NB800P] int NULL," & Environment.NewLine &
                 "  [NbL1C1Vel] int NOT NULL," & Environment.NewLine &
                 "  [NbLXC1Vel] int NOT NULL," & Environment.NewLine &
                 "  [NbC1Vel] int NULL," & Environment.NewLine &
                 "  [NbVTMu] int NULL," & Environment.NewLine &
                 "  [NbNC] int NULL," & Environment.NewLine &
                 "  [NbTaries] int NULL," & Environment.NewLine &
                 "  [NbVP] int NOT NULL," & Environment.NewLine &
                 "  [NbVT] int NOT NULL," & Environment.NewLine &
                 "  [NiVePri] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [NiVeMu] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [NomPre] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [PC300T] decimal(5, 2) NOT NULL," & Environment.NewLine &
                 "  [PC800T] decimal(5, 2) NOT NULL," & Environment.NewLine &
                 "  [PCLI80] decimal(5, 2) NULL," & Environment.NewLine &
                 "  [PCL1] decimal(5, 2) NULL," & Environment.NewLine &
                 "  [PrixLait] decimal(3, 2) NOT NULL," & Environment.NewLine &
                 "  [ProdLaHCon] decimal(4, 1) NULL," & Environment.NewLine &
                 "  [RaceDom] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [RappTrait] decimal(3, 2) NULL," & Environment.NewLine &
                 "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [TotLaiPri] decimal(4, 1) NULL," & Environment.NewLine &
                 "  [Uree] decimal(5, 2) NULL," & Environment.NewLine &
                 "  [TB12] decimal(4, 2) NOT NULL," & Environment.NewLine &
                 "  [TBmoy] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [TBmoyVelPri] decimal(4, 2) NULL," & Environment.NewLine &
                 "  [CellPriVel] decimal(4, 2) NULL," & Environment.NewLine &
                 "  [DaCes] datetime NULL," & Environment.NewLine &
                 "  [DaCrea] datetime NOT NULL," & Environment.NewLine &
                 "  [TotDurLact] int NULL," & Environment.NewLine &
                 "  [TP12] decimal(4, 2) NOT NULL," & Environment.NewLine &
                 "  [TPmoy] decimal(3, 1) NOT NULL," & Environment.NewLine &
                 "  [TPmoyVelPri] decimal(4, 2) NULL," & Environment.NewLine &
                 "  [PerTraite] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [ValEnergFour] decimal(5, 1) NULL," & Environment.NewLine &
                 "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                 "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                 "  [Departement] char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                 ")" & Environment.NewLine &
                 "ON [PRIMARY]")

            '****************************************
            ' Creation de la cle primaire de la table CL_REFLET_H
            '****************************************
            EnqueueCreatePrimaryKey("[belterex].[CL_REFLET_H]", "CL_REFLET_H_pk", "UL, DaCtle", "BELTEREX")

            '****************************************
            ' Création des index de la table CL_REFLET_H
            '****************************************
            EnqueueCreateIndex("[belterex].[CL_REFLET_H]", "CL_REFLET_H_idx", "Cheptel", "INDEX")
            ' Keeps the same indexes as CL_REFLET_D. The view procedures filter both UNION
            ' branches on Cheptel, so dropping the Cheptel index from either table slows every
            ' query on V_CL_REFLETS.
            EnqueueCreateIndex("[belterex].[CL_REFLET_H]", "CL_REFLET_H_idx1", "Departement", "INDEX")

            '****************************************
            ' Creation de la procedure sp_SPTBCH_V_CL_REFLET_H
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_H" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(3, 2)," & Environment.NewLine &
                "       @PrixMoyConc decimal(3, 2)," & Environment.NewLine &
                "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
                "       @TotCompl int," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoProd int," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @DaCtle varchar(10)," & Environment.NewLine &
                "       @EuroKgLa int," & Environment.NewLine &
                "       @GrouAli varchar(2)," & Environment.NewLine &
                "       @GrouProd varchar(2)," & Environment.NewLine &
                "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
                "       @Lait12 decimal(7, 1)," & Environment.NewLine &
                "       @LaitTot decimal(5, 1)," & Environment.NewLine &
                "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
                "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
                "       @LaitVT decimal(3, 1)," & Environment.NewLine &
                "       @CellMoyMu int," & Environment.NewLine &
                "       @CellMoyPri int," & Environment.NewLine &
                "       @CellMoyT int," & Environment.NewLine &
                "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
                "       @MMC decimal(3, 1)," & Environment.NewLine &
                "       @MSU12 decimal(5, 1)," & Environment.NewLine &
                "       @NB300T int," & Environment.NewLine &
                "       @NB800T int," & Environment.NewLine &
                "       @NB300M int," & Environment.NewLine &
                "       @NB380M int," & Environment.NewLine &
                "       @NB800M int," & Environment.NewLine &
                "       @NB300P int," & Environment.NewLine &
                "       @NB380P int," & Environment.NewLine &
                "       @NB800P int," & Environment.NewLine &
                "       @NbL1C1Vel int," & Environment.NewLine &
                "       @NbLXC1Vel int," & Environment.NewLine &
                "       @NbC1Vel int," & Environment.NewLine &
                "       @NbVTMu int," & Environment.NewLine &
                "       @NbNC int," & Environment.NewLine &
                "       @NbTaries int," & Environment.NewLine &
                "       @NbVP int," & Environment.NewLine &
                "       @NbVT int," & Environment.NewLine &
                "       @NiVePri decimal(3, 1)," & Environment.NewLine &
                "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @NumMicro varchar(3)," & Environment.NewLine &
                "       @Origine varchar(1)," & Environment.NewLine &
                "       @PC300T decimal(5, 2)," & Environment.NewLine &
                "       @PC800T decimal(5, 2)," & Environment.NewLine &
                "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
                "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(3, 2)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(4, 1)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @Departement char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_H" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
               "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Departement)" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

        Private Sub Create_V_REFLETS()
            '****************************************
            ' Création de la view des REFLETS
            '****************************************
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_REFLETS" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "  SELECT Adresse," & Environment.NewLine &
                "         Adresse2," & Environment.NewLine &
                "         NivEtA," & Environment.NewLine &
                "         Baisse," & Environment.NewLine &
                "         MG12," & Environment.NewLine &
                "         MP12," & Environment.NewLine &
                "         CeKgLa," & Environment.NewLine &
                "         Cell12," & Environment.NewLine &
                "         Civili," & Environment.NewLine &
                "         CoutCompl," & Environment.NewLine &
                "         PrixMoyConc," & Environment.NewLine &
                "         CoefTraiteAT," & Environment.NewLine &
                "         TotCompl," & Environment.NewLine &
                "         Commune," & Environment.NewLine &
                "         CoProd," & Environment.NewLine &
                "         CPostal," & Environment.NewLine &
                "         DaCtle," & Environment.NewLine &
                "         EuroKgLa," & Environment.NewLine &
                "         GrouAli," & Environment.NewLine &
                "         GrouProd," & Environment.NewLine &
                "         LaitAuton," & Environment.NewLine &
                "         Lait12," & Environment.NewLine &
                "         LaitTot," & Environment.NewLine &
                "         LPUFCO," & Environment.NewLine &
                "         LPUFFG," & Environment.NewLine &
                "         LaitVT," & Environment.NewLine &
                "         CellMoyMu," & Environment.NewLine &
                "         CellMoyPri," & Environment.NewLine &
                "         CellMoyT," & Environment.NewLine &
                "         RgMoyLac," & Environment.NewLine &
                "         MMC," & Environment.NewLine &
                "         MSU12," & Environment.NewLine &
                "         NB300T," & Environment.NewLine &
                "         NB800T," & Environment.NewLine &
                "         NB300M," & Environment.NewLine &
                "         NB380M," & Environment.NewLine &
                "         NB800M," & Environment.NewLine &
                "         NB300P," & Environment.NewLine &
                "         NB380P," & Environment.NewLine &
                "         NB800P," & Environment.NewLine &
                "         NbL1C1Vel," & Environment.NewLine &
                "         NbLXC1Vel," & Environment.NewLine &
                "         NbC1Vel," & Environment.NewLine &
                "         NbVTMu," & Environment.NewLine &
                "         NbNC," & Environment.NewLine &
                "         NbTaries," & Environment.NewLine &
                "         NbVP," & Environment.NewLine &
                "         NbVT," & Environment.NewLine &
                "         NiVePri," & Environment.NewLine &
                "         NiVeMu," & Environment.NewLine &
                "         NomPre," & Environment.NewLine &
                "         UL," & Environment.NewLine &
                "         NumMicro," & Environment.NewLine &
                "         Origine," & Environment.NewLine &
                "         PC300T," & Environment.NewLine &
                "         PC800T," & Environment.NewLine &
                "         PCLI80," & Environment.NewLine &
                "         PCL1," & Environment.NewLine &
                "         PrixLait," & Environment.NewLine &
                "         ProdLaHCon," & Environment.NewLine &
                "         RaceDom," & Environment.NewLine &
                "         RappTrait," & Environment.NewLine &
                "         SectCL," & Environment.NewLine &
                "         TotLaiPri," & Environment.NewLine &
                "         Uree," & Environment.NewLine &
                "         TB12," & Environment.NewLine &
                "         TBmoy," & Environment.NewLine &
                "         TBmoyVelPri," & Environment.NewLine &
                "         CellPriVel," & Environment.NewLine &
                "         DaCes," & Environment.NewLine &
                "         DaCrea," & Environment.NewLine &
                "         TotDurLact," & Environment.NewLine &
                "         TP12," & Environment.NewLine &
                "         TPmoy," & Environment.NewLine &
                "         TPmoyVelPri," & Environment.NewLine &
                "         PerTraite," & Environment.NewLine &
                "         ValEnergFour," & Environment.NewLine &
                "         ZoneCL," & Environment.NewLine &
                "         Cheptel," & Environment.NewLine &
                "         Departement" & Environment.NewLine &
                "  FROM belterex.CL_REFLET_D" & Environment.NewLine &
                "  UNION" & Environment.NewLine &
                "  SELECT Adresse," & Environment.NewLine &
                "         Adresse2," & Environment.NewLine &
                "         NivEtA," & Environment.NewLine &
                "         Baisse," & Environment.NewLine &
                "         MG12," & Environment.NewLine &
                "         MP12," & Environment.NewLine &
                "         CeKgLa," & Environment.NewLine &
                "         Cell12," & Environment.NewLine &
                "         Civili," & Environment.NewLine &
                "         CoutCompl," & Environment.NewLine &
                "         PrixMoyConc," & Environment.NewLine &
                "         CoefTraiteAT," & Environment.NewLine &
                "         TotCompl," & Environment.NewLine &
                "         Commune," & Environment.NewLine &
                "         CoProd," & Environment.NewLine &
                "         CPostal," & Environment.NewLine &
                "         DaCtle," & Environment.NewLine &
                "         EuroKgLa," & Environment.NewLine &
                "         GrouAli," & Environment.NewLine &
                "         GrouProd," & Environment.NewLine &
                "         LaitAuton," & Environment.NewLine &
                "         Lait12," & Environment.NewLine &
                "         LaitTot," & Environment.NewLine &
                "         LPUFCO," & Environment.NewLine &
                "         LPUFFG," & Environment.NewLine &
                "         LaitVT," & Environment.NewLine &
                "         CellMoyMu," & Environment.NewLine &
                "         CellMoyPri," & Environment.NewLine &
                "         CellMoyT," & Environment.NewLine &
                "         RgMoyLac," & Environment.NewLine &
                "         MMC," & Environment.NewLine &
                "         MSU12," & Environment.NewLine &
                "         NB300T," & Environment.NewLine &
                "         NB800T," & Environment.NewLine &
                "         NB300M," & Environment.NewLine &
                "         NB380M," & Environment.NewLine &
                "         NB800M," & Environment.NewLine &
                "         NB300P," & Environment.NewLine &
                "         NB380P," & Environment.NewLine &
                "         NB800P," & Environment.NewLine &
                "         NbL1C1Vel," & Environment.NewLine &
                "         NbLXC1Vel," & Environment.NewLine &
                "         NbC1Vel," & Environment.NewLine &
                "         NbVTMu," & Environment.NewLine &
                "         NbNC," & Environment.NewLine &
                "         NbTaries," & Environment.NewLine &
                "         NbVP," & Environment.NewLine &
                "         NbVT," & Environment.NewLine &
                "         NiVePri," & Environment.NewLine &
                "         NiVeMu," & Environment.NewLine &
                "         NomPre," & Environment.NewLine &
                "         UL," & Environment.NewLine &
                "         NumMicro," & Environment.NewLine &
                "         Origine," & Environment.NewLine &
                "         PC300T," & Environment.NewLine &
                "         PC800T," & Environment.NewLine &
                "         PCLI80," & Environment.NewLine &
                "         PCL1," & Environment.NewLine &
                "         PrixLait," & Environment.NewLine &
                "         ProdLaHCon," & Environment.NewLine &
                "         RaceDom," & Environment.NewLine &
                "         RappTrait," & Environment.NewLine &
                "         SectCL," & Environment.NewLine &
                "         TotLaiPri," & Environment.NewLine &
                "         Uree," & Environment.NewLine &
                "         TB12," & Environment.NewLine &
                "         TBmoy," & Environment.NewLine &
                "         TBmoyVelPri," & Environment.NewLine &
                "         CellPriVel," & Environment.NewLine &
                "         DaCes," & Environment.NewLine &
                "         DaCrea," & Environment.NewLine &
                "         TotDurLact," & Environment.NewLine &
                "         TP12," & Environment.NewLine &
                "         TPmoy," & Environment.NewLine &
                "         TPmoyVelPri," & Environment.NewLine &
                "         PerTraite," & Environment.NewLine &
                "         ValEnergFour," & Environment.NewLine &
                "         ZoneCL," & Environment.NewLine &
                "         Cheptel," & Environment.NewLine &
                "         Departement" & Environment.NewLine &
                "  FROM belterex.CL_REFLET_H")

            '****************************************
            ' Creation de la procedure sp_get_V_CL_REFLETS
            '****************************************
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_CL_REFLETS" & Environment.NewLine &
            "       @Cheptel char(8)," & Environment.NewLine &
            "       @DaCtle datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine & Environment.NewLine &
            "     SELECT * FROM belterex.V_CL_REFLETS" & Environment.NewLine &
            "     WHERE (Cheptel=@Cheptel) AND (DaCtle=@DaCtle);" & Environment.NewLine & Environment.NewLine &
            "END")

            ' Returns every summary of one herd from both tables, newest control first. Cheptel is
            ' the first eight characters of UL, so this returns every UL starting with those
            ' characters. A UL and DaCtle pair present in both tables with differing columns comes
            ' back twice.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_CL_REFLETS_Cheptel" & Environment.NewLine &
            "       @Cheptel char(8)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine & Environment.NewLine &
            "     SELECT * FROM belterex.V_CL_REFLETS" & Environment.NewLine &
            "     WHERE (Cheptel=@Cheptel)" & Environment.NewLine &
            "     ORDER BY DaCtle DESC;" & Environment.NewLine & Environment.NewLine &
            "END")

            ' BETWEEN includes both ends. Stored DaCtle values sit at midnight, so a @DtFin at
            ' midnight of the last wanted day still includes that day's control. A @DtDeb later
            ' than @DtFin returns no rows. Rows come newest first, and a summary equal in every
            ' column in both tables appears once.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_CL_REFLETS_CheptelIntervalle" & Environment.NewLine &
            "       @Cheptel char(8)," & Environment.NewLine &
            "       @DtDeb datetime," & Environment.NewLine &
            "       @DtFin datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine & Environment.NewLine &
            "     SELECT * FROM belterex.V_CL_REFLETS" & Environment.NewLine &
            "     WHERE (Cheptel=@Cheptel) AND (DaCtle BETWEEN @DtDeb AND @DtFin)" & Environment.NewLine &
            "     ORDER BY DaCtle DESC;" & Environment.NewLine & Environment.NewLine &
            "END")
        End Sub
    End Class
End Namespace
