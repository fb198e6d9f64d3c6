Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Upgrade step from schema version 56 to 57. All its work is the list of SQL commands queued in
  ''' FillSqlCommands; it holds no state of its own.
  ''' </summary>
  Friend NotInheritable Class Version0056To0057Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Public sub"
    ''' <summary>
    ''' The constructor body only forwards to the base updater: it passes the value of
    ''' BelterexDataWorker.NewInstance and a newly created BelterexDataChecker along with the two
    ''' version numbers. It sets no fields of its own and enqueues no SQL itself, so every command
    ''' this step contributes comes from FillSqlCommands. A later step can follow the same pattern,
    ''' changing only the version pair and the queued commands.
    ''' </summary>
    Public Sub New()
      ' The last two arguments are the schema versions this step moves from and to, and must agree
      ' with the class name.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 56, 57)
    End Sub
#End Region ' Public sub

#Region "Overrides methods"
    ''' <summary>
    ''' Commands are queued in the order written. The CauSort column must be created before
    ''' sp_SPTBCH_V_CL_MOUV is altered, because SQL Server rejects a procedure whose INSERT names a
    ''' column its existing target table does not have. The view and the CL_REFLET procedure do not
    ''' depend on the CL_MOUV steps.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' ALTER VIEW replaces the whole definition, so this list is the complete set of columns the
      ' view exposes; a column left out here disappears from the view. WITH SCHEMABINDING requires
      ' the two-part name belterex.CL_REFLET and an explicit column list, with no SELECT *. While
      ' the view is bound, none of these CL_REFLET columns can be dropped or have its type changed
      ' until the view is altered or dropped first. If the view carries an index, ALTER VIEW drops
      ' it.
      Me.EnqueueWithInfo("ALTER VIEW belterex.V_CL_REFLETS" & System.Environment.NewLine &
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
                      "         Ecart_SigCon," & System.Environment.NewLine &
                      "         _3Traites," & System.Environment.NewLine &
                      "         MonoTraite," & System.Environment.NewLine &
                      "         NbHeurRobot," & System.Environment.NewLine &
                      "         ECM" & System.Environment.NewLine &
                      "  FROM belterex.CL_REFLET")

      ' Redefines the insert-or-update procedure for CL_REFLET. ALTER replaces the whole parameter
      ' list, and no parameter has a default, so every caller must pass all of them; a call that
      ' omits one fails with a missing-parameter error and does not store NULL.
      Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET" & System.Environment.NewLine &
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
                      "       @EdiReflet int," & System.Environment.NewLine &
                      "       @_3Traites varchar(1)," & System.Environment.NewLine &
                      "       @MonoTraite varchar(1)," & System.Environment.NewLine &
                      "       @NbHeurRobot decimal(4,2)," & System.Environment.NewLine &
                      "       @ECM decimal(5,3)" & System.Environment.NewLine &
                      "AS" & System.Environment.NewLine &
                      "BEGIN" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "     IF (@Baisse IS NULL) SET @Baisse=0;" & System.Environment.NewLine &
                      "     IF ((@_3Traites='N') OR (@_3Traites IS NULL)) SET @_3Traites='0';" & System.Environment.NewLine &
                      "     IF (@_3Traites='O') SET @_3Traites='1';" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "     -- Recheche si la clé primaire (UL + DaCtle) existe" & System.Environment.NewLine &
                      "     DECLARE @NbLigne int;" & System.Environment.NewLine &
                      "     SET @NbLigne = (SELECT Count(*)" & System.Environment.NewLine &
                      "                    FROM belterex.CL_REFLET" & System.Environment.NewLine &
                      "                    WHERE ((UL=@UL) AND (DaCtle=CONVERT(datetime, @DaCtle, 102))));" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "     -- INSERT ou UPDATE en fonction de @NbLigne" & System.Environment.NewLine &
                      "     IF (@NbLigne=0)" & System.Environment.NewLine &
                      "       BEGIN" & System.Environment.NewLine &
                      "         INSERT INTO belterex.CL_REFLET" & System.Environment.NewLine &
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
                      "            Ecart_SigCon," & System.Environment.NewLine &
                      "            _3Traites," & System.Environment.NewLine &
                      "            MonoTraite," & System.Environment.NewLine &
                      "            NbHeurRobot," & System.Environment.NewLine &
                      "            ECM)" & System.Environment.NewLine &
                      "         VALUES" & System.Environment.NewLine &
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
                      "            NULL," & System.Environment.NewLine &
                      "            @_3Traites," & System.Environment.NewLine &
                      "            @MonoTraite," & System.Environment.NewLine &
                      "            @NbHeurRobot," & System.Environment.NewLine &
                      "            @ECM)" & System.Environment.NewLine &
                      "       END" & System.Environment.NewLine &
                      "     ELSE" & System.Environment.NewLine &
                      "       BEGIN" & System.Environment.NewLine &
                      "         UPDATE belterex.CL_REFLET" & System.Environment.NewLine &
                      "         SET    Adresse=@Adresse," & System.Environment.NewLine &
                      "                Adresse2=@Adresse2," & System.Environment.NewLine &
                      "                NivEtA=@NivEtA," & System.Environment.NewLine &
                      "                Baisse=@Baisse," & System.Environment.NewLine &
                      "                MG12=@MG12," & System.Environment.NewLine &
                      "                MP12=@MP12," & System.Environment.NewLine &
                      "                CeKgLa=@CeKgLa," & System.Environment.NewLine &
                      "                Cell12=@Cell12," & System.Environment.NewLine &
                      "                Civili=@Civili," & System.Environment.NewLine &
                      "                CoutCompl=@CoutCompl," & System.Environment.NewLine &
                      "                PrixMoyConc=@PrixMoyConc," & System.Environment.NewLine &
                      "                CoefTraiteAT=@CoefTraiteAT," & System.Environment.NewLine &
                      "                TotCompl=@TotCompl," & System.Environment.NewLine &
                      "                Commune=@Commune," & System.Environment.NewLine &
                      "                CoProd=@CoProd," & System.Environment.NewLine &
                      "                CPostal=@CPostal," & System.Environment.NewLine &
                      "                DaCtle=CONVERT(datetime, @DaCtle, 102)," & System.Environment.NewLine &
                      "                EuroKgLa=@EuroKgLa," & System.Environment.NewLine &
                      "                GrouAli=@GrouAli," & System.Environment.NewLine &
                      "                GrouProd=@GrouProd," & System.Environment.NewLine &
                      "                LaitAuton=@LaitAuton," & System.Environment.NewLine &
                      "                Lait12=@Lait12," & System.Environment.NewLine &
                      "                LaitTot=@LaitTot," & System.Environment.NewLine &
                      "                LPUFCO=@LPUFCO," & System.Environment.NewLine &
                      "                LPUFFG=@LPUFFG," & System.Environment.NewLine &
                      "                LaitVT=@LaitVT," & System.Environment.NewLine &
                      "                CellMoyMu=@CellMoyMu," & System.Environment.NewLine &
                      "                CellMoyPri=@CellMoyPri," & System.Environment.NewLine &
                      "                CellMoyT=@CellMoyT," & System.Environment.NewLine &
                      "                RgMoyLac=@RgMoyLac," & System.Environment.NewLine &
                      "                MMC=@MMC," & System.Environment.NewLine &
                      "                MSU12=@MSU12," & System.Environment.NewLine &
                      "                NB300T=@NB300T," & System.Environment.NewLine &
                      "                NB800T=@NB800T," & System.Environment.NewLine &
                      "                NB300M=@NB300M," & System.Environment.NewLine &
                      "                NB380M=@NB380M," & System.Environment.NewLine &
                      "                NB800M=@NB800M," & System.Environment.NewLine &
                      "                NB300P=@NB300P," & System.Environment.NewLine &
                      "                NB380P=@NB380P," & System.Environment.NewLine &
                      "                NB800P=@NB800P," & System.Environment.NewLine &
                      "                NbL1C1Vel=@NbL1C1Vel," & System.Environment.NewLine &
                      "                NbLXC1Vel=@NbLXC1Vel," & System.Environment.NewLine &
                      "                NbC1Vel=@NbC1Vel," & System.Environment.NewLine &
                      "                NbVTMu=@NbVTMu," & System.Environment.NewLine &
                      "                NbNC=@NbNC," & System.Environment.NewLine &
                      "                NbTaries=@NbTaries," & System.Environment.NewLine &
                      "                NbVP=@NbVP," & System.Environment.NewLine &
                      "                NbVT=@NbVT," & System.Environment.NewLine &
                      "                NiVePri=@NiVePri," & System.Environment.NewLine &
                      "                NiVeMu=@NiVeMu," & System.Environment.NewLine &
                      "                NomPre=@NomPre," & System.Environment.NewLine &
                      "                UL=@UL," & System.Environment.NewLine &
                      "                NumMicro=@NumMicro," & System.Environment.NewLine &
                      "                Origine=@Origine," & System.Environment.NewLine &
                      "                PC300T=@PC300T," & System.Environment.NewLine &
                      "                PC800T=@PC800T," & System.Environment.NewLine &
                      "                PCLI80=@PCLI80," & System.Environment.NewLine &
                      "                PCL1=@PCL1," & System.Environment.NewLine &
                      "                PrixLait=@PrixLait," & System.Environment.NewLine &
                      "                ProdLaHCon=@ProdLaHCon," & System.Environment.NewLine &
                      "                RaceDom=@RaceDom," & System.Environment.NewLine &
                      "                RappTrait=@RappTrait," & System.Environment.NewLine &
                      "                SectCL=@SectCL," & System.Environment.NewLine &
                      "                TotLaiPri=@TotLaiPri," & System.Environment.NewLine &
                      "                Uree=@Uree," & System.Environment.NewLine &
                      "                TB12=@TB12," & System.Environment.NewLine &
                      "                TBmoy=@TBmoy," & System.Environment.NewLine &
                      "                TBmoyVelPri=@TBmoyVelPri," & System.Environment.NewLine &
                      "                CellPriVel=@CellPriVel," & System.Environment.NewLine &
                      "                DaCes=CONVERT(datetime, @DaCes, 102)," & System.Environment.NewLine &
                      "                DaCrea=CONVERT(datetime, @DaCrea,102)," & System.Environment.NewLine &
                      "                TotDurLact=@TotDurLact," & System.Environment.NewLine &
                      "                TP12=@TP12," & System.Environment.NewLine &
                      "                TPmoy=@TPmoy," & System.Environment.NewLine &
                      "                TPmoyVelPri=@TPmoyVelPri," & System.Environment.NewLine &
                      "                PerTraite=@PerTraite," & System.Environment.NewLine &
                      "                ValEnergFour=@ValEnergFour," & System.Environment.NewLine &
                      "                ZoneCL=@ZoneCL," & System.Environment.NewLine &
                      "                EdiReflet=@EdiReflet," & System.Environment.NewLine &
                      "                Cheptel=LEFT(@UL, 8)," & System.Environment.NewLine &
                      "                Departement=LEFT(@UL, 2)," & System.Environment.NewLine &
                      "                Ecart_PCon=NULL," & System.Environment.NewLine &
                      "                Ecart_SigCon=NULL," & System.Environment.NewLine &
                      "                _3Traites=@_3Traites," & System.Environment.NewLine &
                      "                MonoTraite=@MonoTraite," & System.Environment.NewLine &
                      "                NbHeurRobot=@NbHeurRobot," & System.Environment.NewLine &
                      "                ECM=@ECM" & System.Environment.NewLine &
                      "            WHERE ((UL=@UL) AND (DaCtle=CONVERT(datetime, @DaCtle, 102)))" & System.Environment.NewLine &
                      "       END;" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "END")

      ' Adds CauSort to CL_MOUV as varchar(1). Its size matches the @CauSort parameter of the
      ' procedure altered next, so a longer value is cut to one character when that parameter is
      ' bound, before it reaches the column.
      Me.EnqueueCreateColumn("belterex",
                             "CL_MOUV",
                             "CauSort",
                             "varchar(1)",
                             False)

      ' Redefines the CL_MOUV insert procedure with @CauSort appended as the last parameter. It
      ' has no default, so every caller must now supply it, either after @UL by position or by
      ' name, or the call fails.
      Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_MOUV" & System.Environment.NewLine &
                      "       @Bovin varchar(12)," & System.Environment.NewLine &
                      "       @Cosu char(1)," & System.Environment.NewLine &
                      "       @DaEntr varchar(10)," & System.Environment.NewLine &
                      "       @DaSort varchar(10)," & System.Environment.NewLine &
                      "       @Mouvement char(1)," & System.Environment.NewLine &
                      "       @UL varchar(13)," & System.Environment.NewLine &
                      "       @CauSort varchar(1)" & System.Environment.NewLine &
                      "AS" & System.Environment.NewLine &
                      "BEGIN" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "       INSERT INTO belterex.CL_MOUV" & System.Environment.NewLine &
                      "              (Bovin," & System.Environment.NewLine &
                      "               DaEntr," & System.Environment.NewLine &
                      "               DaSort," & System.Environment.NewLine &
                      "               Mouvement," & System.Environment.NewLine &
                      "               UL," & System.Environment.NewLine &
                      "               Cheptel," & System.Environment.NewLine &
                      "               Departement," & System.Environment.NewLine &
                      "               CauSort)" & System.Environment.NewLine &
                      "            VALUES" & System.Environment.NewLine &
                      "              (@Bovin," & System.Environment.NewLine &
                      "               CONVERT(datetime, @DaEntr, 102)," & System.Environment.NewLine &
                      "               CONVERT(datetime, @DaSort, 102)," & System.Environment.NewLine &
                      "               @Mouvement," & System.Environment.NewLine &
                      "               @UL," & System.Environment.NewLine &
                      "               LEFT(@UL, 8)," & System.Environment.NewLine &
                      "               LEFT(@UL, 2)," & System.Environment.NewLine &
                      "               @CauSort);" & System.Environment.NewLine &
                      "" & System.Environment.NewLine &
                      "END")

    End Sub
#End Region ' Overrides methods

  End Class
End Namespace
