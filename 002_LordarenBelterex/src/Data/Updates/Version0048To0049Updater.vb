Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Upgrade step from schema 48 to 49. Each method only builds SQL text and passes it to the base
  ''' class Enqueue helpers; no statement is sent from this class directly.
  ''' </summary>
  Friend NotInheritable Class Version0048To0049Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so the updater can be built with no setup from the caller. Each instance
    ''' hands its base a worker from BelterexDataWorker.NewInstance() and its own new
    ''' BelterexDataChecker. Nothing is queued here. The statements are only built when the base
    ''' calls FillSqlCommands.
    ''' </summary>
    Public Sub New()
      ' The last two arguments are the schema version this step starts from and the one it
      ' produces.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 48, 49)
    End Sub

    ''' <summary>
    ''' Statements are queued in call order, and later steps depend on objects created by earlier
    ''' ones. Reordering these calls can put a view or procedure ahead of the table it refers to.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Queued first because it is the only step that changes objects from schema 48. It alters
      ' V_CL_REFLETS, which therefore must already exist, and drops the old _D and _H procedures
      ' and tables. Its CREATE TABLE and CREATE PROCEDURE have no matching drop. If CL_REFLET or
      ' sp_SPTBCH_V_CL_REFLET already exist, those statements fail, so this step expects a schema
      ' 48 database that has neither.
      Me.Maj_CL_REFLETS()
      ' Everything this step creates uses only CL_CPTE_RENDU_TYPE. Nothing in it refers to
      ' CL_REFLET or CL_ECHANGE_HISTO, so the steps around it do not fix its position. It only has
      ' to be queued before Create_Proc_Stats. Like the other steps, it uses plain CREATE
      ' statements. Queuing it twice, or running it against a database that already has the table
      ' or procedure, fails on the second CREATE.
      Me.Maj_CL_CPTE_RENDU_TYPE()
      ' This table supplies the control date and Date_Trait_SIG that sp_SPGLAF_CL_Ecarts reads.
      ' Example: a history row has control date 2013.03.15 and Date_Trait_SIG 2013.03.18, and the
      ' first 'C' advice row on or after the control date is 2013.03.20. That gives Ecart_PCon = 5
      ' and Ecart_SigCon = 2. If the advice date were 2013.04.20, Ecart_PCon would be 36 and,
      ' being over 28, set to NULL, while Ecart_SigCon would still be 33. With no 'C' row, both
      ' stay NULL. A Date_Trait_SIG later than the advice date gives a negative Ecart_SigCon.
      Me.Maj_CL_ECHANGE_HISTO()
      ' Queued after the three table steps because the procedure it creates reads CL_REFLET,
      ' CL_ECHANGE_HISTO and CL_CPTE_RENDU_TYPE together. The view step inside Maj_CL_REFLETS
      ' needs its table queued first for the same reason.
      Me.Create_Proc_Stats()
    End Sub

    ''' <summary>
    ''' Creates CL_REFLET, its two indexes, the bound view and the insert procedure. It then drops
    ''' the older _D and _H procedures and tables.
    ''' </summary>
    Private Sub Maj_CL_REFLETS()
      ' The ALTER VIEW further down uses WITH SCHEMABINDING, so this table must exist before the
      ' view is altered. Once bound, the columns the view lists cannot be dropped or changed until
      ' the view is altered or dropped first. The view must also keep two-part names and an
      ' explicit column list.
      Me.EnqueueWithInfo(
        "CREATE TABLE [belterex].[CL_REFLET] (" & System.Environment.NewLine &
        "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [NivEtA] int NOT NULL," & System.Environment.NewLine &
        "  [Baisse] int NOT NULL," & System.Environment.NewLine &
        "  [MG12] decimal(7, 1) NOT NULL," & System.Environment.NewLine &
        "  [MP12] decimal(7, 1) NOT NULL," & System.Environment.NewLine &
        "  [CeKgLa] int NULL," & System.Environment.NewLine &
        "  [Cell12] int NULL," & System.Environment.NewLine &
        "  [Civili] varchar(4) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [CoutCompl] decimal(8, 3) NULL," & System.Environment.NewLine &
        "  [PrixMoyConc] decimal(8, 3) NULL," & System.Environment.NewLine &
        "  [CoefTraiteAT] varchar(255) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [TotCompl] int NULL," & System.Environment.NewLine &
        "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [CoProd] int NULL," & System.Environment.NewLine &
        "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [DaCtle] datetime NOT NULL," & System.Environment.NewLine &
        "  [EuroKgLa] int NULL," & System.Environment.NewLine &
        "  [GrouAli] varchar(2) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [GrouProd] varchar(2) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [LaitAuton] decimal(4, 1) NULL," & System.Environment.NewLine &
        "  [Lait12] decimal(7, 1) NOT NULL," & System.Environment.NewLine &
        "  [LaitTot] decimal(5, 1) NOT NULL," & System.Environment.NewLine &
        "  [LPUFCO] decimal(5, 1) NULL," & System.Environment.NewLine &
        "  [LPUFFG] decimal(5, 1) NULL," & System.Environment.NewLine &
        "  [LaitVT] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [CellMoyMu] int NULL," & System.Environment.NewLine &
        "  [CellMoyPri] int NULL," & System.Environment.NewLine &
        "  [CellMoyT] int NOT NULL," & System.Environment.NewLine &
        "  [RgMoyLac] decimal(2, 1) NOT NULL," & System.Environment.NewLine &
        "  [MMC] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [MSU12] decimal(5, 1) NOT NULL," & System.Environment.NewLine &
        "  [NB300T] int NOT NULL," & System.Environment.NewLine &
        "  [NB800T] int NOT NULL," & System.Environment.NewLine &
        "  [NB300M] int NULL," & System.Environment.NewLine &
        "  [NB380M] int NULL," & System.Environment.NewLine &
        "  [NB800M] int NULL," & System.Environment.NewLine &
        "  [NB300P] int NULL," & System.Environment.NewLine &
        "  [NB380P] int NULL," & System.Environment.NewLine &
        "  [NB800P] int NULL," & System.Environment.NewLine &
        "  [NbL1C1Vel] int NOT NULL," & System.Environment.NewLine &
        "  [NbLXC1Vel] int NOT NULL," & System.Environment.NewLine &
        "  [NbC1Vel] int NULL," & System.Environment.NewLine &
        "  [NbVTMu] int NULL," & System.Environment.NewLine &
        "  [NbNC] int NULL," & System.Environment.NewLine &
        "  [NbTaries] int NULL," & System.Environment.NewLine &
        "  [NbVP] int NOT NULL," & System.Environment.NewLine &
        "  [NbVT] int NOT NULL," & System.Environment.NewLine &
        "  [NiVePri] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [NiVeMu] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [NomPre] varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [PC300T] decimal(5, 2) NOT NULL," & System.Environment.NewLine &
        "  [PC800T] decimal(5, 2) NOT NULL," & System.Environment.NewLine &
        "  [PCLI80] decimal(5, 2) NULL," & System.Environment.NewLine &
        "  [PCL1] decimal(5, 2) NULL," & System.Environment.NewLine &
        "  [PrixLait] decimal(8, 3) NOT NULL," & System.Environment.NewLine &
        "  [ProdLaHCon] decimal(4, 1) NULL," & System.Environment.NewLine &
        "  [RaceDom] varchar(2) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [RappTrait] decimal(3, 2) NULL," & System.Environment.NewLine &
        "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [TotLaiPri] decimal(8, 2) NULL," & System.Environment.NewLine &
        "  [Uree] decimal(5, 2) NULL," & System.Environment.NewLine &
        "  [TB12] decimal(4, 2) NOT NULL," & System.Environment.NewLine &
        "  [TBmoy] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [TBmoyVelPri] decimal(4, 2) NULL," & System.Environment.NewLine &
        "  [CellPriVel] decimal(4, 2) NULL," & System.Environment.NewLine &
        "  [DaCes] datetime NULL," & System.Environment.NewLine &
        "  [DaCrea] datetime NOT NULL," & System.Environment.NewLine &
        "  [TotDurLact] int NULL," & System.Environment.NewLine &
        "  [TP12] decimal(4, 2) NOT NULL," & System.Environment.NewLine &
        "  [TPmoy] decimal(3, 1) NOT NULL," & System.Environment.NewLine &
        "  [TPmoyVelPri] decimal(4, 2) NULL," & System.Environment.NewLine &
        "  [PerTraite] varchar(255) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [ValEnergFour] decimal(5, 1) NULL," & System.Environment.NewLine &
        "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [EdiReflet] int NULL," & System.Environment.NewLine &
        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [Ecart_PCon] int NULL," & System.Environment.NewLine &
        "  [Ecart_SigCon] int NULL," & System.Environment.NewLine &
        "  CONSTRAINT [CL_REFLETS_pk] PRIMARY KEY CLUSTERED ([UL], [DaCtle])" & System.Environment.NewLine &
        ")" & System.Environment.NewLine &
        "ON [BELTEREX]")

      ' Index

      Me.EnqueueCreateIndex("belterex.CL_REFLET", "CL_REFLET_idx", "[Cheptel]", "INDEX")
      ' Both indexed columns are derived from UL prefixes by the insert procedure, not supplied by
      ' callers. If rows are written some other way, Cheptel and Departement must still match
      ' LEFT(UL, 8) and LEFT(UL, 2).
      Me.EnqueueCreateIndex("belterex.CL_REFLET", "CL_REFLET_idx2", "[Departement]", "INDEX")

      ' Vue

      Me.EnqueueWithInfo(
        "ALTER VIEW belterex.V_CL_REFLETS" & System.Environment.NewLine &
        "WITH SCHEMABINDING" & System.Environment.NewLine &
        "AS" & System.Environment.NewLine &
        "  SELECT Adresse," & System.Environment.NewLine &
        "         Adresse2," & System.Environment.NewLine &
        "         NivEtA," & System.Environment.NewLine &
        "         Baisse," & System.Environment.NewLine &
        "         MG12," & System.Environment.NewLine &
        "         MP12," & System.Environment.NewLine &
        "         CeKgLa," & System.Environment.NewLine &
        "         Cell12," & System.Environment.NewLine &
        "         Civili," & System.Environment.NewLine &
        "         CoutCompl," & System.Environment.NewLine &
        "         PrixMoyConc," & System.Environment.NewLine &
        "         CoefTraiteAT," & System.Environment.NewLine &
        "         TotCompl," & System.Environment.NewLine &
        "         Commune," & System.Environment.NewLine &
        "         CoProd," & System.Environment.NewLine &
        "         CPostal," & System.Environment.NewLine &
        "         DaCtle," & System.Environment.NewLine &
        "         EuroKgLa," & System.Environment.NewLine &
        "         GrouAli," & System.Environment.NewLine &
        "         GrouProd," & System.Environment.NewLine &
        "         LaitAuton," & System.Environment.NewLine &
        "         Lait12," & System.Environment.NewLine &
        "         LaitTot," & System.Environment.NewLine &
        "         LPUFCO," & System.Environment.NewLine &
        "         LPUFFG," & System.Environment.NewLine &
        "         LaitVT," & System.Environment.NewLine &
        "         CellMoyMu," & System.Environment.NewLine &
        "         CellMoyPri," & System.Environment.NewLine &
        "         CellMoyT," & System.Environment.NewLine &
        "         RgMoyLac," & System.Environment.NewLine &
        "         MMC," & System.Environment.NewLine &
        "         MSU12," & System.Environment.NewLine &
        "         NB300T," & System.Environment.NewLine &
        "         NB800T," & System.Environment.NewLine &
        "         NB300M," & System.Environment.NewLine &
        "         NB380M," & System.Environment.NewLine &
        "         NB800M," & System.Environment.NewLine &
        "         NB300P," & System.Environment.NewLine &
        "         NB380P," & System.Environment.NewLine &
        "         NB800P," & System.Environment.NewLine &
        "         NbL1C1Vel," & System.Environment.NewLine &
        "         NbLXC1Vel," & System.Environment.NewLine &
        "         NbC1Vel," & System.Environment.NewLine &
        "         NbVTMu," & System.Environment.NewLine &
        "         NbNC," & System.Environment.NewLine &
        "         NbTaries," & System.Environment.NewLine &
        "         NbVP," & System.Environment.NewLine &
        "         NbVT," & System.Environment.NewLine &
        "         NiVePri," & System.Environment.NewLine &
        "         NiVeMu," & System.Environment.NewLine &
        "         NomPre," & System.Environment.NewLine &
        "         UL," & System.Environment.NewLine &
        "         NumMicro," & System.Environment.NewLine &
        "         Origine," & System.Environment.NewLine &
        "         PC300T," & System.Environment.NewLine &
        "         PC800T," & System.Environment.NewLine &
        "         PCLI80," & System.Environment.NewLine &
        "         PCL1," & System.Environment.NewLine &
        "         PrixLait," & System.Environment.NewLine &
        "         ProdLaHCon," & System.Environment.NewLine &
        "         RaceDom," & System.Environment.NewLine &
        "         RappTrait," & System.Environment.NewLine &
        "         SectCL," & System.Environment.NewLine &
        "         TotLaiPri," & System.Environment.NewLine &
        "         Uree," & System.Environment.NewLine &
        "         TB12," & System.Environment.NewLine &
        "         TBmoy," & System.Environment.NewLine &
        "         TBmoyVelPri," & System.Environment.NewLine &
        "         CellPriVel," & System.Environment.NewLine &
        "         DaCes," & System.Environment.NewLine &
        "         DaCrea," & System.Environment.NewLine &
        "         TotDurLact," & System.Environment.NewLine &
        "         TP12," & System.Environment.NewLine &
        "         TPmoy," & System.Environment.NewLine &
        "         TPmoyVelPri," & System.Environment.NewLine &
        "         PerTraite," & System.Environment.NewLine &
        "         ValEnergFour," & System.Environment.NewLine &
        "         ZoneCL," & System.Environment.NewLine &
        "         EdiReflet," & System.Environment.NewLine &
        "         Cheptel," & System.Environment.NewLine &
        "         Departement," & System.Environment.NewLine &
        "         Ecart_PCon," & System.Environment.NewLine &
        "         Ecart_SigCon" & System.Environment.NewLine &
        "  FROM belterex.CL_REFLET")

      ' Procédure

      Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_REFLET_D", False) ' On ne plante pas si procédure inexistante
      ' The old _D and _H procedures are removed before the new single procedure is created. The
      ' _D and _H tables are only dropped at the end of this method.
      Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_REFLET_H", False) ' On ne plante pas si procédure inexistante
      ' Recreates the single insert procedure for CL_REFLET. The three date parameters arrive as
      ' varchar(10) and are converted with style 102, the ANSI yyyy.mm.dd form, for example
      ' '2013.03.15'. A string not in a form CONVERT accepts makes the insert fail. A NULL @DaCes
      ' gives a NULL DaCes, but NULL @DaCtle or @DaCrea is rejected because those columns are NOT
      ' NULL.
      Me.EnqueueWithInfo(
        "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET" & System.Environment.NewLine &
        "       @Adresse varchar(30)," & System.Environment.NewLine &
        "       @Adresse2 varchar(30)," & System.Environment.NewLine &
        "       @NivEtA int," & System.Environment.NewLine &
        "       @Baisse int," & System.Environment.NewLine &
        "       @MG12 decimal(7, 1)," & System.Environment.NewLine &
        "       @MP12 decimal(7, 1)," & System.Environment.NewLine &
        "       @CeKgLa int," & System.Environment.NewLine &
        "       @Cell12 int," & System.Environment.NewLine &
        "       @Civili varchar(4)," & System.Environment.NewLine &
        "       @CoutCompl decimal(8, 3)," & System.Environment.NewLine &
        "       @PrixMoyConc decimal(8, 3)," & System.Environment.NewLine &
        "       @CoefTraiteAT varchar(255)," & System.Environment.NewLine &
        "       @TotCompl int," & System.Environment.NewLine &
        "       @Commune varchar(30)," & System.Environment.NewLine &
        "       @CoProd int," & System.Environment.NewLine &
        "       @CPostal varchar(5)," & System.Environment.NewLine &
        "       @DaCtle varchar(10)," & System.Environment.NewLine &
        "       @EuroKgLa int," & System.Environment.NewLine &
        "       @GrouAli varchar(2)," & System.Environment.NewLine &
        "       @GrouProd varchar(2)," & System.Environment.NewLine &
        "       @LaitAuton decimal(4, 1)," & System.Environment.NewLine &
        "       @Lait12 decimal(7, 1)," & System.Environment.NewLine &
        "       @LaitTot decimal(5, 1)," & System.Environment.NewLine &
        "       @LPUFCO decimal(5, 1)," & System.Environment.NewLine &
        "       @LPUFFG decimal(5, 1)," & System.Environment.NewLine &
        "       @LaitVT decimal(3, 1)," & System.Environment.NewLine &
        "       @CellMoyMu int," & System.Environment.NewLine &
        "       @CellMoyPri int," & System.Environment.NewLine &
        "       @CellMoyT int," & System.Environment.NewLine &
        "       @RgMoyLac decimal(2, 1)," & System.Environment.NewLine &
        "       @MMC decimal(3, 1)," & System.Environment.NewLine &
        "       @MSU12 decimal(5, 1)," & System.Environment.NewLine &
        "       @NB300T int," & System.Environment.NewLine &
        "       @NB800T int," & System.Environment.NewLine &
        "       @NB300M int," & System.Environment.NewLine &
        "       @NB380M int," & System.Environment.NewLine &
        "       @NB800M int," & System.Environment.NewLine &
        "       @NB300P int," & System.Environment.NewLine &
        "       @NB380P int," & System.Environment.NewLine &
        "       @NB800P int," & System.Environment.NewLine &
        "       @NbL1C1Vel int," & System.Environment.NewLine &
        "       @NbLXC1Vel int," & System.Environment.NewLine &
        "       @NbC1Vel int," & System.Environment.NewLine &
        "       @NbVTMu int," & System.Environment.NewLine &
        "       @NbNC int," & System.Environment.NewLine &
        "       @NbTaries int," & System.Environment.NewLine &
        "       @NbVP int," & System.Environment.NewLine &
        "       @NbVT int," & System.Environment.NewLine &
        "       @NiVePri decimal(3, 1)," & System.Environment.NewLine &
        "       @NiVeMu decimal(3, 1)," & System.Environment.NewLine &
        "       @NomPre varchar(30)," & System.Environment.NewLine &
        "       @UL char(13)," & System.Environment.NewLine &
        "       @NumMicro varchar(3)," & System.Environment.NewLine &
        "       @Origine varchar(1)," & System.Environment.NewLine &
        "       @PC300T decimal(5, 2)," & System.Environment.NewLine &
        "       @PC800T decimal(5, 2)," & System.Environment.NewLine &
        "       @PCLI80 decimal(5, 2)," & System.Environment.NewLine &
        "       @PCL1 decimal(5, 2)," & System.Environment.NewLine &
        "       @PrixLait decimal(8, 3)," & System.Environment.NewLine &
        "       @ProdLaHCon decimal(4, 1)," & System.Environment.NewLine &
        "       @RaceDom varchar(2)," & System.Environment.NewLine &
        "       @RappTrait decimal(3, 2)," & System.Environment.NewLine &
        "       @SectCL varchar(3)," & System.Environment.NewLine &
        "       @TotLaiPri decimal(8, 2)," & System.Environment.NewLine &
        "       @Uree decimal(5, 2)," & System.Environment.NewLine &
        "       @TB12 decimal(4, 2)," & System.Environment.NewLine &
        "       @TBmoy decimal(3, 1)," & System.Environment.NewLine &
        "       @TBmoyVelPri decimal(4, 2)," & System.Environment.NewLine &
        "       @CellPriVel decimal(4, 2)," & System.Environment.NewLine &
        "       @DaCes varchar(10)," & System.Environment.NewLine &
        "       @DaCrea varchar(10)," & System.Environment.NewLine &
        "       @TotDurLact int," & System.Environment.NewLine &
        "       @TP12 decimal(4, 2)," & System.Environment.NewLine &
        "       @TPmoy decimal(3, 1)," & System.Environment.NewLine &
        "       @TPmoyVelPri decimal(4, 2)," & System.Environment.NewLine &
        "       @PerTraite varchar(255)," & System.Environment.NewLine &
        "       @ValEnergFour decimal(5, 1)," & System.Environment.NewLine &
        "       @ZoneCL varchar(2)," & System.Environment.NewLine &
        "       @EdiReflet int" & System.Environment.NewLine &
        "AS" & System.Environment.NewLine &
        "BEGIN" & System.Environment.NewLine &
        System.Environment.NewLine &
        "     IF (@Baisse IS NULL) SET @Baisse=0;" & System.Environment.NewLine &
        System.Environment.NewLine &
        "     INSERT INTO belterex.CL_REFLET" & System.Environment.NewLine &
        "           (Adresse," & System.Environment.NewLine &
        "            Adresse2," & System.Environment.NewLine &
        "            NivEtA," & System.Environment.NewLine &
        "            Baisse," & System.Environment.NewLine &
        "            MG12," & System.Environment.NewLine &
        "            MP12," & System.Environment.NewLine &
        "            CeKgLa," & System.Environment.NewLine &
        "            Cell12," & System.Environment.NewLine &
        "            Civili," & System.Environment.NewLine &
        "            CoutCompl," & System.Environment.NewLine &
        "            PrixMoyConc," & System.Environment.NewLine &
        "            CoefTraiteAT," & System.Environment.NewLine &
        "            TotCompl," & System.Environment.NewLine &
        "            Commune," & System.Environment.NewLine &
        "            CoProd," & System.Environment.NewLine &
        "            CPostal," & System.Environment.NewLine &
        "            DaCtle," & System.Environment.NewLine &
        "            EuroKgLa," & System.Environment.NewLine &
        "            GrouAli," & System.Environment.NewLine &
        "            GrouProd," & System.Environment.NewLine &
        "            LaitAuton," & System.Environment.NewLine &
        "            Lait12," & System.Environment.NewLine &
        "            LaitTot," & System.Environment.NewLine &
        "            LPUFCO," & System.Environment.NewLine &
        "            LPUFFG," & System.Environment.NewLine &
        "            LaitVT," & System.Environment.NewLine &
        "            CellMoyMu," & System.Environment.NewLine &
        "            CellMoyPri," & System.Environment.NewLine &
        "            CellMoyT," & System.Environment.NewLine &
        "            RgMoyLac," & System.Environment.NewLine &
        "            MMC," & System.Environment.NewLine &
        "            MSU12," & System.Environment.NewLine &
        "            NB300T," & System.Environment.NewLine &
        "            NB800T," & System.Environment.NewLine &
        "            NB300M," & System.Environment.NewLine &
        "            NB380M," & System.Environment.NewLine &
        "            NB800M," & System.Environment.NewLine &
        "            NB300P," & System.Environment.NewLine &
        "            NB380P," & System.Environment.NewLine &
        "            NB800P," & System.Environment.NewLine &
        "            NbL1C1Vel," & System.Environment.NewLine &
        "            NbLXC1Vel," & System.Environment.NewLine &
        "            NbC1Vel," & System.Environment.NewLine &
        "            NbVTMu," & System.Environment.NewLine &
        "            NbNC," & System.Environment.NewLine &
        "            NbTaries," & System.Environment.NewLine &
        "            NbVP," & System.Environment.NewLine &
        "            NbVT," & System.Environment.NewLine &
        "            NiVePri," & System.Environment.NewLine &
        "            NiVeMu," & System.Environment.NewLine &
        "            NomPre," & System.Environment.NewLine &
        "            UL," & System.Environment.NewLine &
        "            NumMicro," & System.Environment.NewLine &
        "            Origine," & System.Environment.NewLine &
        "            PC300T," & System.Environment.NewLine &
        "            PC800T," & System.Environment.NewLine &
        "            PCLI80," & System.Environment.NewLine &
        "            PCL1," & System.Environment.NewLine &
        "            PrixLait," & System.Environment.NewLine &
        "            ProdLaHCon," & System.Environment.NewLine &
        "            RaceDom," & System.Environment.NewLine &
        "            RappTrait," & System.Environment.NewLine &
        "            SectCL," & System.Environment.NewLine &
        "            TotLaiPri," & System.Environment.NewLine &
        "            Uree," & System.Environment.NewLine &
        "            TB12," & System.Environment.NewLine &
        "            TBmoy," & System.Environment.NewLine &
        "            TBmoyVelPri," & System.Environment.NewLine &
        "            CellPriVel," & System.Environment.NewLine &
        "            DaCes," & System.Environment.NewLine &
        "            DaCrea," & System.Environment.NewLine &
        "            TotDurLact," & System.Environment.NewLine &
        "            TP12," & System.Environment.NewLine &
        "            TPmoy," & System.Environment.NewLine &
        "            TPmoyVelPri," & System.Environment.NewLine &
        "            PerTraite," & System.Environment.NewLine &
        "            ValEnergFour," & System.Environment.NewLine &
        "            ZoneCL," & System.Environment.NewLine &
        "            EdiReflet," & System.Environment.NewLine &
        "            Cheptel," & System.Environment.NewLine &
        "            Departement," & System.Environment.NewLine &
        "            Ecart_PCon," & System.Environment.NewLine &
        "            Ecart_SigCon)" & System.Environment.NewLine &
        "     VALUES" & System.Environment.NewLine &
        "           (@Adresse," & System.Environment.NewLine &
        "            @Adresse2," & System.Environment.NewLine &
        "            @NivEtA," & System.Environment.NewLine &
        "            @Baisse," & System.Environment.NewLine &
        "            @MG12," & System.Environment.NewLine &
        "            @MP12," & System.Environment.NewLine &
        "            @CeKgLa," & System.Environment.NewLine &
        "            @Cell12," & System.Environment.NewLine &
        "            @Civili," & System.Environment.NewLine &
        "            @CoutCompl," & System.Environment.NewLine &
        "            @PrixMoyConc," & System.Environment.NewLine &
        "            @CoefTraiteAT," & System.Environment.NewLine &
        "            @TotCompl," & System.Environment.NewLine &
        "            @Commune," & System.Environment.NewLine &
        "            @CoProd," & System.Environment.NewLine &
        "            @CPostal," & System.Environment.NewLine &
        "            CONVERT(datetime, @DaCtle, 102)," & System.Environment.NewLine &
        "            @EuroKgLa," & System.Environment.NewLine &
        "            @GrouAli," & System.Environment.NewLine &
        "            @GrouProd," & System.Environment.NewLine &
        "            @LaitAuton," & System.Environment.NewLine &
        "            @Lait12," & System.Environment.NewLine &
        "            @LaitTot," & System.Environment.NewLine &
        "            @LPUFCO," & System.Environment.NewLine &
        "            @LPUFFG," & System.Environment.NewLine &
        "            @LaitVT," & System.Environment.NewLine &
        "            @CellMoyMu," & System.Environment.NewLine &
        "            @CellMoyPri," & System.Environment.NewLine &
        "            @CellMoyT," & System.Environment.NewLine &
        "            @RgMoyLac," & System.Environment.NewLine &
        "            @MMC," & System.Environment.NewLine &
        "            @MSU12," & System.Environment.NewLine &
        "            @NB300T," & System.Environment.NewLine &
        "            @NB800T," & System.Environment.NewLine &
        "            @NB300M," & System.Environment.NewLine &
        "            @NB380M," & System.Environment.NewLine &
        "            @NB800M," & System.Environment.NewLine &
        "            @NB300P," & System.Environment.NewLine &
        "            @NB380P," & System.Environment.NewLine &
        "            @NB800P," & System.Environment.NewLine &
        "            @NbL1C1Vel," & System.Environment.NewLine &
        "            @NbLXC1Vel," & System.Environment.NewLine &
        "            @NbC1Vel," & System.Environment.NewLine &
        "            @NbVTMu," & System.Environment.NewLine &
        "            @NbNC," & System.Environment.NewLine &
        "            @NbTaries," & System.Environment.NewLine &
        "            @NbVP," & System.Environment.NewLine &
        "            @NbVT," & System.Environment.NewLine &
        "            @NiVePri," & System.Environment.NewLine &
        "            @NiVeMu," & System.Environment.NewLine &
        "            @NomPre," & System.Environment.NewLine &
        "            @UL," & System.Environment.NewLine &
        "            @NumMicro," & System.Environment.NewLine &
        "            @Origine," & System.Environment.NewLine &
        "            @PC300T," & System.Environment.NewLine &
        "            @PC800T," & System.Environment.NewLine &
        "            @PCLI80," & System.Environment.NewLine &
        "            @PCL1," & System.Environment.NewLine &
        "            @PrixLait," & System.Environment.NewLine &
        "            @ProdLaHCon," & System.Environment.NewLine &
        "            @RaceDom," & System.Environment.NewLine &
        "            @RappTrait," & System.Environment.NewLine &
        "            @SectCL," & System.Environment.NewLine &
        "            @TotLaiPri," & System.Environment.NewLine &
        "            @Uree," & System.Environment.NewLine &
        "            @TB12," & System.Environment.NewLine &
        "            @TBmoy," & System.Environment.NewLine &
        "            @TBmoyVelPri," & System.Environment.NewLine &
        "            @CellPriVel," & System.Environment.NewLine &
        "            CONVERT(datetime, @DaCes, 102)," & System.Environment.NewLine &
        "            CONVERT(datetime, @DaCrea, 102)," & System.Environment.NewLine &
        "            @TotDurLact," & System.Environment.NewLine &
        "            @TP12," & System.Environment.NewLine &
        "            @TPmoy," & System.Environment.NewLine &
        "            @TPmoyVelPri," & System.Environment.NewLine &
        "            @PerTraite," & System.Environment.NewLine &
        "            @ValEnergFour," & System.Environment.NewLine &
        "            @ZoneCL," & System.Environment.NewLine &
        "            @EdiReflet," & System.Environment.NewLine &
        "            LEFT(@UL, 8)," & System.Environment.NewLine &
        "            LEFT(@UL, 2)," & System.Environment.NewLine &
        "            NULL," & System.Environment.NewLine &
        "            NULL)" & System.Environment.NewLine &
        System.Environment.NewLine &
        "END")

      ' Suppression des tables de mise à jour

      Me.EnqueueDropTable("belterex.CL_REFLET_D", False) ' On ne plante pas si table inexistante
      ' These drops run after CL_REFLET, its view and its insert procedure have all been queued.
      ' Nothing in this class reads the _D or _H tables.
      Me.EnqueueDropTable("belterex.CL_REFLET_H", False) ' On ne plante pas si table inexistante
    End Sub

    ''' <summary>
    ''' Creates the advice report table and its insert procedure. Only rows with CodeOption 'C' are
    ''' used by sp_SPGLAF_CL_Ecarts as the advice date.
    ''' </summary>
    Private Sub Maj_CL_CPTE_RENDU_TYPE()
      ' One row per UL, control date and option code. The primary key stops the same CodeOption
      ' from being recorded twice for one UL and date, while different codes for that pair are
      ' allowed. Cheptel follows the same LEFT(UL, 8) rule as CL_REFLET.
      Me.EnqueueWithInfo(
        "CREATE TABLE [belterex].[CL_CPTE_RENDU_TYPE] (" & System.Environment.NewLine &
        "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [DaCtleUL] datetime NOT NULL," & System.Environment.NewLine &
        "  [CodeOption] char(1) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [LibelOption] varchar(50) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  CONSTRAINT [CL_CPTE_RENDU_TYPE_pk] PRIMARY KEY CLUSTERED ([UL], [DaCtleUL], [CodeOption])" & System.Environment.NewLine &
        ")" & System.Environment.NewLine &
        "ON [BELTEREX]")

      ' @DaCtleUL must be a style 102 date string, for example '2013.03.15'. A NULL fails the
      ' insert because DaCtleUL is NOT NULL and part of the key. A repeated UL, date and code
      ' fails on the primary key.
      Me.EnqueueWithInfo(
        "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_CPTE_RENDU_TYPE" & System.Environment.NewLine &
        "       @UL char(13)," & System.Environment.NewLine &
        "       @DaCtleUL varchar(10)," & System.Environment.NewLine &
        "       @CodeOption char(1)," & System.Environment.NewLine &
        "       @LibelOption varchar(50)" & System.Environment.NewLine &
        "AS" & System.Environment.NewLine &
        "BEGIN" & System.Environment.NewLine &
        System.Environment.NewLine &
        "     INSERT INTO belterex.CL_CPTE_RENDU_TYPE" & System.Environment.NewLine &
        "         (UL," & System.Environment.NewLine &
        "          DaCtleUL," & System.Environment.NewLine &
        "          CodeOption," & System.Environment.NewLine &
        "          LibelOption," & System.Environment.NewLine &
        "          Cheptel)" & System.Environment.NewLine &
        "     VALUES" & System.Environment.NewLine &
        "         (@UL," & System.Environment.NewLine &
        "          CONVERT(datetime, @DaCtleUL, 102)," & System.Environment.NewLine &
        "          @CodeOption," & System.Environment.NewLine &
        "          @LibelOption," & System.Environment.NewLine &
        "          LEFT(@UL, 8));" & System.Environment.NewLine &
        System.Environment.NewLine &
        "END")
    End Sub

    ''' <summary>
    ''' Creates the exchange history table, its indexes and its insert procedure. Date_Trait_SIG
    ''' from this table feeds the Ecart_SigCon calculation.
    ''' </summary>
    Private Sub Maj_CL_ECHANGE_HISTO()
      ' One row per UL and control date, with the same key shape as CL_REFLET. This lets
      ' sp_SPGLAF_CL_Ecarts join the two tables on UL and Date_Controle = DaCtle. Only
      ' Date_Controle is required; the other four dates may be NULL.
      Me.EnqueueWithInfo(
        "CREATE TABLE [belterex].[CL_ECHANGE_HISTO] (" & System.Environment.NewLine &
        "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [Date_Controle] datetime NOT NULL," & System.Environment.NewLine &
        "  [Date_Trait_SIG] datetime NULL," & System.Environment.NewLine &
        "  [Date_Chgt_List_Pesee] datetime NULL," & System.Environment.NewLine &
        "  [Date_Chgt_Labo] datetime NULL," & System.Environment.NewLine &
        "  [Date_Analyse_Labo] datetime NULL," & System.Environment.NewLine &
        "  [SectCL] char(3) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
        "  CONSTRAINT [CL_ECHANGE_HISTO_pk] PRIMARY KEY CLUSTERED ([UL], [Date_Controle])" & System.Environment.NewLine &
        ")" & System.Environment.NewLine &
        "ON [BELTEREX]")

      ' Index

      Me.EnqueueCreateIndex("belterex.CL_ECHANGE_HISTO", "CL_ECHANGE_HISTO_idx", "[SectCL]", "INDEX")
      ' Cheptel is filled from LEFT(UL, 8) by the insert procedure below, like the other tables in
      ' this upgrade.
      Me.EnqueueCreateIndex("belterex.CL_ECHANGE_HISTO", "CL_ECHANGE_HISTO_idx2", "[Cheptel]", "INDEX")
      ' NumMicro and Origine are nullable, so rows with NULL in either are still indexed.
      Me.EnqueueCreateIndex("belterex.CL_ECHANGE_HISTO", "CL_ECHANGE_HISTO_idx3", "[NumMicro]", "INDEX")
      ' This is the last index on this table. The insert procedure that follows keeps the same
      ' column order as the table.
      Me.EnqueueCreateIndex("belterex.CL_ECHANGE_HISTO", "CL_ECHANGE_HISTO_idx4", "[Origine]", "INDEX")

      ' Procédure

      Me.EnqueueWithInfo(
        "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_ECHANGE_HISTO" & System.Environment.NewLine &
        "       @UL char(13)," & System.Environment.NewLine &
        "       @Date_Controle varchar(10)," & System.Environment.NewLine &
        "       @Date_Trait_SIG varchar(10)," & System.Environment.NewLine &
        "       @Date_Chgt_List_Pesee varchar(10)," & System.Environment.NewLine &
        "       @Date_Chgt_Labo varchar(10)," & System.Environment.NewLine &
        "       @Date_Analyse_Labo varchar(10)," & System.Environment.NewLine &
        "       @SectCL char(3)," & System.Environment.NewLine &
        "       @NumMicro varchar(3)," & System.Environment.NewLine &
        "       @Origine varchar(1)" & System.Environment.NewLine &
        "AS" & System.Environment.NewLine &
        "BEGIN" & System.Environment.NewLine &
        System.Environment.NewLine &
        "     INSERT INTO belterex.CL_ECHANGE_HISTO" & System.Environment.NewLine &
        "         (UL," & System.Environment.NewLine &
        "          Date_Controle," & System.Environment.NewLine &
        "          Date_Trait_SIG," & System.Environment.NewLine &
        "          Date_Chgt_List_Pesee," & System.Environment.NewLine &
        "          Date_Chgt_Labo," & System.Environment.NewLine &
        "          Date_Analyse_Labo," & System.Environment.NewLine &
        "          SectCL," & System.Environment.NewLine &
        "          NumMicro," & System.Environment.NewLine &
        "          Origine," & System.Environment.NewLine &
        "          Cheptel)" & System.Environment.NewLine &
        "     VALUES" & System.Environment.NewLine &
        "         (@UL," & System.Environment.NewLine &
        "          CONVERT(datetime, @Date_Controle, 102)," & System.Environment.NewLine &
        "          CONVERT(datetime, @Date_Trait_SIG, 102)," & System.Environment.NewLine &
        "          CONVERT(datetime, @Date_Chgt_List_Pesee, 102)," & System.Environment.NewLine &
        "          CONVERT(datetime, @Date_Chgt_Labo, 102)," & System.Environment.NewLine &
        "          CONVERT(datetime, @Date_Analyse_Labo, 102)," & System.Environment.NewLine &
        "          @SectCL," & System.Environment.NewLine &
        "          @NumMicro," & System.Environment.NewLine &
        "          @Origine," & System.Environment.NewLine &
        "          LEFT(@UL, 8));" & System.Environment.NewLine &
        System.Environment.NewLine &
        "END")
    End Sub

    ''' <summary>
    ''' Only creates the procedure; nothing is calculated during the upgrade. The gap columns stay
    ''' NULL until sp_SPGLAF_CL_Ecarts is executed.
    ''' </summary>
    Private Sub Create_Proc_Stats()
      ' Rebuilds Ecart_PCon and Ecart_SigCon for every CL_REFLET row on each run. It first clears
      ' both columns, so rows with no matching history, or with a control date before the cutoff
      ' in the cursor, end up NULL rather than keeping old values. Only history rows joined to a
      ' CL_REFLET row on the same UL and DaCtle = Date_Controle are visited. Both primary keys are
      ' on those columns, so each reflet row is updated at most once.
      Me.EnqueueWithInfo(
        "CREATE PROCEDURE belterex.sp_SPGLAF_CL_Ecarts" & System.Environment.NewLine &
        "AS" & System.Environment.NewLine &
        "BEGIN" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  -- Effacement des valeurs calculées" & System.Environment.NewLine &
        "  UPDATE belterex.CL_REFLET" & System.Environment.NewLine &
        "  SET Ecart_PCon=NULL, Ecart_SigCon=NULL;" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  -- Definition de la table de travail qui sera parcourue" & System.Environment.NewLine &
        "  DECLARE Curseur CURSOR FOR" & System.Environment.NewLine &
        "   SELECT e.UL, e.Date_Controle, e.Date_Trait_SIG" & System.Environment.NewLine &
        "   FROM belterex.CL_ECHANGE_HISTO e INNER JOIN belterex.CL_REFLET rf" & System.Environment.NewLine &
        "   ON (e.UL = rf.UL) AND (e.Date_Controle = rf.DaCtle)" & System.Environment.NewLine &
        "   WHERE e.Date_Controle>='01/09/2012';" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  -- DEBUT TRAITEMENT ----------------------" & System.Environment.NewLine &
        "  OPEN Curseur;" & System.Environment.NewLine &
        "  DECLARE @DtConseil datetime;" & System.Environment.NewLine &
        "  DECLARE @Ecart_PCon int;" & System.Environment.NewLine &
        "  DECLARE @Ecart_SigCon int;" & System.Environment.NewLine &
        "  DECLARE @UL char(13);" & System.Environment.NewLine &
        "  DECLARE @DtControle datetime;" & System.Environment.NewLine &
        "  DECLARE @DtTraitSig datetime;" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  FETCH NEXT FROM Curseur INTO @UL, @DtControle, @DtTraitSig" & System.Environment.NewLine &
        "  WHILE @@FETCH_STATUS = 0" & System.Environment.NewLine &
        "  BEGIN" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    /* Extraction de la date de conseil suivant le passage */" & System.Environment.NewLine &
        "    SET @DtConseil = (SELECT TOP(1) cr.DaCtleUL FROM belterex.CL_CPTE_RENDU_TYPE cr" & System.Environment.NewLine &
        "                      WHERE ((cr.DaCtleUL>=@DtControle) AND (cr.UL=@UL) AND (cr.CodeOption='C'))" & System.Environment.NewLine &
        "                      ORDER BY cr.DaCtleUL ASC);" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    /* Calcul des écarts */" & System.Environment.NewLine &
        "    SET @Ecart_PCon=NULL;" & System.Environment.NewLine &
        "    SET @Ecart_SigCon=NULL;" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    SET @Ecart_PCon = DATEDIFF(day, @DtControle, @DtConseil);" & System.Environment.NewLine &
        "    IF (@Ecart_PCon>28) SET @Ecart_PCon=NULL; /* Si plus de 28 jours, ce n'est pas significatif */" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    IF (@DtTraitSig IS NOT NULL) SET @Ecart_SigCon = DATEDIFF(day, @DtTraitSig, @DtConseil);" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    /* Mise à jour de CL_REFLETS */" & System.Environment.NewLine &
        "    UPDATE belterex.CL_REFLET" & System.Environment.NewLine &
        "    SET Ecart_PCon=@Ecart_PCon, Ecart_SigCon=@Ecart_SigCon" & System.Environment.NewLine &
        "    WHERE ((UL=@UL) AND (DaCtle=@DtControle));" & System.Environment.NewLine &
        System.Environment.NewLine &
        "    FETCH NEXT FROM Curseur INTO @UL, @DtControle, @DtTraitSig" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  END" & System.Environment.NewLine &
        System.Environment.NewLine &
        "  CLOSE Curseur;" & System.Environment.NewLine &
        "  DEALLOCATE Curseur;" & System.Environment.NewLine &
        "  -- FIN TRAITEMENT --------------------------" & System.Environment.NewLine &
        System.Environment.NewLine &
        "END")
    End Sub

  End Class
End Namespace
