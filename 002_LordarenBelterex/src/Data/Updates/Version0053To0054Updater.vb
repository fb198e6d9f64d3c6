Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the database from version 53 to 54. It adds four milk-recording columns to
    ''' belterex.CL_REFLET and redefines the insert procedure so it fills them.
    ''' </summary>
    Friend NotInheritable Class Version0053To0054Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so callers create the updater with a plain New. Each construction
        ''' hands the base class a worker from BelterexDataWorker.NewInstance() and a newly created
        ''' BelterexDataChecker, along with the source and target version numbers.
        ''' </summary>
        Public Sub New()
            ' 53 and 54 repeat the version pair in the class name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 53, 54)
        End Sub

        ''' <summary>
        ''' The four columns are enqueued before the ALTER PROCEDURE because its INSERT names them.
        ''' SQL Server rejects a procedure that names a missing column of an existing table. Keep
        ''' this order if more steps are added.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The column is bit, but the procedure parameter feeding it is varchar(1). The
            ' procedure maps 'N', 'O' and NULL to '0' or '1' before the insert. A leading
            ' underscore is a valid T-SQL identifier start, so the name appears unquoted in the
            ' INSERT.
            EnqueueCreateColumn("belterex", "CL_REFLET", "_3Traites", "bit", True, False, "0")

            ' MonoTraite reaches the table exactly as the caller sends it. Unlike _3Traites, no
            ' mapping is applied to it.
            EnqueueCreateColumn("belterex", "CL_REFLET", "MonoTraite", "varchar(1)", True)

            ' decimal(4,2) holds at most 99.99. For example, 7.5 is stored as 7.50, and 100 fails
            ' with an arithmetic overflow instead of being clipped.
            EnqueueCreateColumn("belterex", "CL_REFLET", "NbHeurRobot", "decimal(4,2)", True)

            ' decimal(5,3) holds at most 99.999 with three decimals. For example, 12.3456 is
            ' rounded to 12.346, and 100 overflows.
            EnqueueCreateColumn("belterex", "CL_REFLET", "ECM", "decimal(5,3)", True)

            ' ALTER replaces the whole procedure, so every parameter is restated and none has a
            ' default; callers must now pass the four new ones or the call fails. The INSERT pairs
            ' columns with VALUES by position. Cheptel and Departement come from @UL, so
            ' '1234567890123' gives '12345678' and '12', and both Ecart columns get NULL. Style
            ' 102 reads the three date strings as yyyy.mm.dd, and a string that doesn't fit raises
            ' a conversion error. Any @_3Traites value other than N, O or NULL is inserted
            ' unchanged and left to conversion into bit.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(8, 3)," & Environment.NewLine &
                "       @PrixMoyConc decimal(8, 3)," & Environment.NewLine &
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
                "       @PrixLait decimal(8, 3)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(8, 2)," & Environment.NewLine &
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
                "       @EdiReflet int," & Environment.NewLine &
                "       @_3Traites varchar(1)," & Environment.NewLine &
                "       @MonoTraite varchar(1)," & Environment.NewLine &
                "       @NbHeurRobot decimal(4,2)," & Environment.NewLine &
                "       @ECM decimal(5,3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@Baisse IS NULL) SET @Baisse=0;" & Environment.NewLine &
                "     IF ((@_3Traites='N') OR (@_3Traites IS NULL)) SET @_3Traites='0';" & Environment.NewLine &
                "     IF (@_3Traites='O') SET @_3Traites='1';" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET" & Environment.NewLine &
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
                "            EdiReflet," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement," & Environment.NewLine &
                "            Ecart_PCon," & Environment.NewLine &
                "            Ecart_SigCon," & Environment.NewLine &
                "            _3Traites," & Environment.NewLine &
                "            MonoTraite," & Environment.NewLine &
                "            NbHeurRobot," & Environment.NewLine &
                "            ECM)" & Environment.NewLine &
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
                "            @EdiReflet," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            LEFT(@UL, 2)," & Environment.NewLine &
                "            NULL," & Environment.NewLine &
                "            NULL," & Environment.NewLine &
                "            @_3Traites," & Environment.NewLine &
                "            @MonoTraite," & Environment.NewLine &
                "            @NbHeurRobot," & Environment.NewLine &
                "            @ECM)" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub

    End Class
End Namespace
