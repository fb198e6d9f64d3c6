Option Explicit On
Imports GallaTor.Data.SqlServer


Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Version0094To0095Updater updates tables from schema version 94 to 95
    ''' </summary>
    Friend NotInheritable Class Version0094To0095Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 94 and 95 are the source and target schema versions passed to the base updater, with the
        ''' worker and a new BelterexDataChecker. Keep them in step with the class name and with the
        ''' statements queued in FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' Moves the belterex schema on SQL Server from version 94 to 95 by changing
            ' CL_REFLET.LaitAuton to decimal(5, 1) and rebuilding the objects that use that
            ' column. FillSqlCommands executes nothing itself; it only fills a queue of statements
            ' through EnqueueDropView, Enqueue and EnqueueWithInfo. The queue drops four
            ' schema-bound views, alters the column, recreates the same four views, and then
            ' redefines sp_SPTBCH_V_CL_REFLET so that its @LaitAuton parameter is also decimal(5,
            ' 1). That procedure inserts or updates one CL_REFLET row keyed on UL and DaCtle,
            ' which it converts with style 102. It sets Cheptel to LEFT(@UL, 8) and Departement to
            ' LEFT(@UL, 2).
            MyBase.New(BelterexDataWorker.NewInstance(), _
                       New BelterexDataChecker(), 94, 95)
        End Sub

        ''' <summary>
        ''' The dependency rules here hold only if the queued statements run in queue order: the
        ''' drops, then the column change, then the views, then the procedure. Creation is the
        ''' reverse of dropping. V_CL_DERNIER_REFLET comes before V_ELEVEURS_CL_ACTIFS, and
        ''' V_CL_REFLETS comes before V_CL_CPTE_RENDU, because a schema-bound view can only name
        ''' objects that already exist. Swapping either pair makes the CREATE fail.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

#Region "Vues"

            ' Supprime les vues
            EnqueueDropView("belterex.V_CL_CPTE_RENDU", True)
            ' V_CL_CPTE_RENDU, dropped just above, selects from V_CL_REFLETS. SQL Server refuses
            ' to drop a view that a schema-bound view still references, so V_CL_REFLETS has to be
            ' dropped after V_CL_CPTE_RENDU, not before.
            EnqueueDropView("belterex.V_CL_REFLETS", True)
            ' V_ELEVEURS_CL_ACTIFS joins V_CL_DERNIER_REFLET and is schema-bound, so for the same
            ' reason it must be dropped before V_CL_DERNIER_REFLET.
            EnqueueDropView("belterex.V_ELEVEURS_CL_ACTIFS", True)
            ' V_CL_DERNIER_REFLET and V_CL_REFLETS both select CL_REFLET.LaitAuton and are created
            ' WITH SCHEMABINDING. SQL Server rejects ALTER COLUMN on a column that a schema-bound
            ' view references, so all four drops must be queued before the column change below.
            EnqueueDropView("belterex.V_CL_DERNIER_REFLET", True)

#End Region

#Region "Modifications de table"

            ' Modification de la colonne LaitAuton de la table CL_REFLET
            Enqueue("ALTER TABLE belterex.CL_REFLET ALTER COLUMN LaitAuton decimal(5, 1)")

#End Region

#Region "Création des vues"

            ' Création de V_CL_DERNIER_REFLET
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_DERNIER_REFLET" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT rfl.UL," & Environment.NewLine &
                            "         rfl.Civili," & Environment.NewLine &
                            "         rfl.NomPre," & Environment.NewLine &
                            "         rfl.Adresse," & Environment.NewLine &
                            "         rfl.Adresse2," & Environment.NewLine &
                            "         rfl.CPostal," & Environment.NewLine &
                            "         rfl.Commune," & Environment.NewLine &
                            "         rfl.DaCtle," & Environment.NewLine &
                            "         rfl.NivEtA," & Environment.NewLine &
                            "         rfl.Baisse," & Environment.NewLine &
                            "         rfl.MG12," & Environment.NewLine &
                            "         rfl.MP12," & Environment.NewLine &
                            "         rfl.CeKgLa," & Environment.NewLine &
                            "         rfl.Cell12," & Environment.NewLine &
                            "         rfl.CoutCompl," & Environment.NewLine &
                            "         rfl.PrixMoyConc," & Environment.NewLine &
                            "         rfl.CoefTraiteAT," & Environment.NewLine &
                            "         rfl.TotCompl," & Environment.NewLine &
                            "         rfl.CoProd," & Environment.NewLine &
                            "         rfl.EuroKgLa," & Environment.NewLine &
                            "         rfl.GrouAli," & Environment.NewLine &
                            "         rfl.GrouProd," & Environment.NewLine &
                            "         rfl.LaitAuton," & Environment.NewLine &
                            "         rfl.Lait12," & Environment.NewLine &
                            "         rfl.LaitTot," & Environment.NewLine &
                            "         rfl.LPUFCO," & Environment.NewLine &
                            "         rfl.LPUFFG," & Environment.NewLine &
                            "         rfl.LaitVT," & Environment.NewLine &
                            "         rfl.CellMoyMu," & Environment.NewLine &
                            "         rfl.CellMoyPri," & Environment.NewLine &
                            "         rfl.CellMoyT," & Environment.NewLine &
                            "         rfl.RgMoyLac," & Environment.NewLine &
                            "         rfl.MMC," & Environment.NewLine &
                            "         rfl.MSU12," & Environment.NewLine &
                            "         rfl.NB300T," & Environment.NewLine &
                            "         rfl.NB800T," & Environment.NewLine &
                            "         rfl.NB300M," & Environment.NewLine &
                            "         rfl.NB380M," & Environment.NewLine &
                            "         rfl.NB800M," & Environment.NewLine &
                            "         rfl.NB300P," & Environment.NewLine &
                            "         rfl.NB380P," & Environment.NewLine &
                            "         rfl.NB800P," & Environment.NewLine &
                            "         rfl.NbL1C1Vel," & Environment.NewLine &
                            "         rfl.NbLXC1Vel," & Environment.NewLine &
                            "         rfl.NbC1Vel," & Environment.NewLine &
                            "         rfl.NbVTMu," & Environment.NewLine &
                            "         rfl.NbNC," & Environment.NewLine &
                            "         rfl.NbTaries," & Environment.NewLine &
                            "         rfl.NbVP," & Environment.NewLine &
                            "         rfl.NbVT," & Environment.NewLine &
                            "         rfl.NiVePri," & Environment.NewLine &
                            "         rfl.NiVeMu," & Environment.NewLine &
                            "         rfl.NumMicro," & Environment.NewLine &
                            "         rfl.Origine," & Environment.NewLine &
                            "         rfl.PC300T," & Environment.NewLine &
                            "         rfl.PC800T," & Environment.NewLine &
                            "         rfl.PCLI80," & Environment.NewLine &
                            "         rfl.PCL1," & Environment.NewLine &
                            "         rfl.PrixLait," & Environment.NewLine &
                            "         rfl.ProdLaHCon," & Environment.NewLine &
                            "         rfl.RaceDom," & Environment.NewLine &
                            "         rfl.RappTrait," & Environment.NewLine &
                            "         rfl.SectCL," & Environment.NewLine &
                            "         rfl.TotLaiPri," & Environment.NewLine &
                            "         rfl.Uree," & Environment.NewLine &
                            "         rfl.TB12," & Environment.NewLine &
                            "         rfl.TBmoy," & Environment.NewLine &
                            "         rfl.TBmoyVelPri," & Environment.NewLine &
                            "         rfl.CellPriVel," & Environment.NewLine &
                            "         rfl.DaCes," & Environment.NewLine &
                            "         rfl.DaCrea," & Environment.NewLine &
                            "         rfl.TotDurLact," & Environment.NewLine &
                            "         rfl.TP12," & Environment.NewLine &
                            "         rfl.TPmoy," & Environment.NewLine &
                            "         rfl.TPmoyVelPri," & Environment.NewLine &
                            "         rfl.PerTraite," & Environment.NewLine &
                            "         rfl.ValEnergFour," & Environment.NewLine &
                            "         rfl.ZoneCL," & Environment.NewLine &
                            "         rfl.EdiReflet," & Environment.NewLine &
                            "         rfl.Cheptel," & Environment.NewLine &
                            "         rfl.Departement," & Environment.NewLine &
                            "         rfl.Ecart_PCon," & Environment.NewLine &
                            "         rfl.Ecart_SigCon," & Environment.NewLine &
                            "         rfl._3Traites," & Environment.NewLine &
                            "         rfl.MonoTraite," & Environment.NewLine &
                            "         rfl.NbHeurRobot," & Environment.NewLine &
                            "         rfl.ECM" & Environment.NewLine &
                            "  FROM (SELECT UL," & Environment.NewLine &
                            "               MAX(Srq1.DaCtle) AS MaxDaCtle" & Environment.NewLine &
                            "        FROM (SELECT UL, DaCtle" & Environment.NewLine &
                            "              FROM belterex.CL_REFLET" & Environment.NewLine &
                            "              WHERE NbVP<>0) AS Srq1" & Environment.NewLine &
                            "        GROUP BY UL) AS Srq2" & Environment.NewLine &
                            "  INNER JOIN belterex.CL_REFLET rfl" & Environment.NewLine &
                            "  ON ((rfl.UL=Srq2.UL) AND (rfl.DaCtle=Srq2.MaxDaCtle));")

            ' Création de V_ELEVEURS_CL_ACTIFS
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_CL_ACTIFS" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT ad.Departement," & Environment.NewLine &
                            "  		 CASE WHEN (co.POLE IS NULL) then" & Environment.NewLine &
                            "              co.CodeInsee" & Environment.NewLine &
                            "         ELSE" & Environment.NewLine &
                            "              co.POLE" & Environment.NewLine &
                            "         END  AS CodeInseeReel," & Environment.NewLine &
                            "  	     ad.CpCheptel," & Environment.NewLine &
                            "         ad.Cheptel," & Environment.NewLine &
                            "         ad.Civil," & Environment.NewLine &
                            "         ad.Nom," & Environment.NewLine &
                            "         ad.Adresse," & Environment.NewLine &
                            "         ad.Adresse2," & Environment.NewLine &
                            "         ad.CPostal," & Environment.NewLine &
                            "         ad.Commune," & Environment.NewLine &
                            "         ad.Tel1," & Environment.NewLine &
                            "         ad.Tel2," & Environment.NewLine &
                            "         d.Courriel," & Environment.NewLine &
                            "         u.UL," & Environment.NewLine &
                            "         u.TDaCrea," & Environment.NewLine &
                            "         u.NatureContrat," & Environment.NewLine &
                            "         u.CodRespMesur," & Environment.NewLine &
                            "         u.CodNbTraiObSer," & Environment.NewLine &
                            "         u.NbPass," & Environment.NewLine &
                            "         u.CodPreRobTrai," & Environment.NewLine &
                            "         u.TDaValRobot," & Environment.NewLine &
                            "         u.CodCLEF," & Environment.NewLine &
                            "         u.TDaValCLEF," & Environment.NewLine &
                            "         u.CodTypAdh," & Environment.NewLine &
                            "         u.LibTypAdh," & Environment.NewLine &
                            "         u.BorInf," & Environment.NewLine &
                            "         u.BorSup," & Environment.NewLine &
                            "         u.TypInstal," & Environment.NewLine &
                            "         u.LibTypInstal," & Environment.NewLine &
                            "         u.NbPostTrai," & Environment.NewLine &
                            "         u.HeuTraiMat," & Environment.NewLine &
                            "         u.HeuTraiSoi," & Environment.NewLine &
                            "         u.CodLaiterie," & Environment.NewLine &
                            "         u.LibLaite," & Environment.NewLine &
                            "         u.GrouAli," & Environment.NewLine &
                            "         u.LibGrou," & Environment.NewLine &
                            "         u.GrouPro," & Environment.NewLine &
                            "         u.ZoneCL," & Environment.NewLine &
                            "         u.LibZone," & Environment.NewLine &
                            "         u.Region," & Environment.NewLine &
                            "         u.LibRegion," & Environment.NewLine &
                            "         u.LeucoFax1," & Environment.NewLine &
                            "         u.LeucoFax2," & Environment.NewLine &
                            "         u.LeucoMail1," & Environment.NewLine &
                            "         u.LeucoMail2," & Environment.NewLine &
                            "         u.LeucoSMS1," & Environment.NewLine &
                            "         u.LeucoSMS2," & Environment.NewLine &
                            "         u.Balman," & Environment.NewLine &
                            "         u.Dagents," & Environment.NewLine &
                            "         u.DoubleEch," & Environment.NewLine &
                            "         u.EditionFIVL," & Environment.NewLine &
                            "         ag.SectCL," & Environment.NewLine &
                            "         LTRIM(ag.Civ + ' ' + ag.Nom) AS NomControleur," & Environment.NewLine &
                            "         drfl.DaCtle," & Environment.NewLine &
                            "         drfl.NbVp" & Environment.NewLine &
                            "  FROM belterex.CL_UL u" & Environment.NewLine &
                            "  INNER JOIN belterex.ADR ad ON u.Cheptel = ad.Cheptel" & Environment.NewLine &
                            "  INNER JOIN belterex.DET d ON u.Cheptel = d.Cheptel" & Environment.NewLine &
                            "  INNER JOIN belterex.CHS ch ON u.Cheptel = ch.Cheptel" & Environment.NewLine &
                            "  INNER JOIN ref.INSEE_COMMUNE co ON ch.CodeINSEE = co.CodeInsee" & Environment.NewLine &
                            "  LEFT JOIN belterex.CL_AGTS ag ON u.SectCL = ag.SectCL" & Environment.NewLine &
                            "  LEFT JOIN belterex.V_CL_DERNIER_REFLET drfl ON u.UL = drfl.UL" & Environment.NewLine &
                            "  WHERE u.TDaCes IS NULL;")

            ' Création de V_CL_REFLETS
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_REFLETS" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT r.UL," & Environment.NewLine &
                            "         r.Civili," & Environment.NewLine &
                            "  		 r.NomPre," & Environment.NewLine &
                            "         r.Adresse," & Environment.NewLine &
                            "         r.Adresse2," & Environment.NewLine &
                            "         r.CPostal," & Environment.NewLine &
                            "         r.Commune," & Environment.NewLine &
                            "         r.DaCtle," & Environment.NewLine &
                            "         r.NivEtA," & Environment.NewLine &
                            "         r.Baisse," & Environment.NewLine &
                            "         r.MG12," & Environment.NewLine &
                            "         r.MP12," & Environment.NewLine &
                            "         r.CeKgLa," & Environment.NewLine &
                            "         r.Cell12," & Environment.NewLine &
                            "         r.CoutCompl," & Environment.NewLine &
                            "         r.PrixMoyConc," & Environment.NewLine &
                            "         r.CoefTraiteAT," & Environment.NewLine &
                            "         r.TotCompl," & Environment.NewLine &
                            "         r.CoProd," & Environment.NewLine &
                            "         r.EuroKgLa," & Environment.NewLine &
                            "         r.GrouAli," & Environment.NewLine &
                            "         r.GrouProd," & Environment.NewLine &
                            "         r.LaitAuton," & Environment.NewLine &
                            "         r.Lait12," & Environment.NewLine &
                            "         r.LaitTot," & Environment.NewLine &
                            "         r.LPUFCO," & Environment.NewLine &
                            "         r.LPUFFG," & Environment.NewLine &
                            "         r.LaitVT," & Environment.NewLine &
                            "         r.CellMoyMu," & Environment.NewLine &
                            "         r.CellMoyPri," & Environment.NewLine &
                            "         r.CellMoyT," & Environment.NewLine &
                            "         r.RgMoyLac," & Environment.NewLine &
                            "         r.MMC," & Environment.NewLine &
                            "         r.MSU12," & Environment.NewLine &
                            "         r.NB300T," & Environment.NewLine &
                            "         r.NB800T," & Environment.NewLine &
                            "         r.NB300M," & Environment.NewLine &
                            "         r.NB380M," & Environment.NewLine &
                            "         r.NB800M," & Environment.NewLine &
                            "         r.NB300P," & Environment.NewLine &
                            "         r.NB380P," & Environment.NewLine &
                            "         r.NB800P," & Environment.NewLine &
                            "         r.NbL1C1Vel," & Environment.NewLine &
                            "         r.NbLXC1Vel," & Environment.NewLine &
                            "         r.NbC1Vel," & Environment.NewLine &
                            "         r.NbVTMu," & Environment.NewLine &
                            "         r.NbNC," & Environment.NewLine &
                            "         r.NbTaries," & Environment.NewLine &
                            "         r.NbVP," & Environment.NewLine &
                            "         r.NbVT," & Environment.NewLine &
                            "         r.NiVePri," & Environment.NewLine &
                            "         r.NiVeMu," & Environment.NewLine &
                            "         r.NumMicro," & Environment.NewLine &
                            "         r.Origine," & Environment.NewLine &
                            "         r.PC300T," & Environment.NewLine &
                            "         r.PC800T," & Environment.NewLine &
                            "         r.PCLI80," & Environment.NewLine &
                            "         r.PCL1," & Environment.NewLine &
                            "         r.PrixLait," & Environment.NewLine &
                            "         r.ProdLaHCon," & Environment.NewLine &
                            "         r.RaceDom," & Environment.NewLine &
                            "         r.RappTrait," & Environment.NewLine &
                            "         r.SectCL," & Environment.NewLine &
                            "         r.TotLaiPri," & Environment.NewLine &
                            "         r.Uree," & Environment.NewLine &
                            "         r.TB12," & Environment.NewLine &
                            "         r.TBmoy," & Environment.NewLine &
                            "         r.TBmoyVelPri," & Environment.NewLine &
                            "         r.CellPriVel," & Environment.NewLine &
                            "         r.DaCes," & Environment.NewLine &
                            "         r.DaCrea," & Environment.NewLine &
                            "         r.TotDurLact," & Environment.NewLine &
                            "         r.TP12," & Environment.NewLine &
                            "         r.TPmoy," & Environment.NewLine &
                            "         r.TPmoyVelPri," & Environment.NewLine &
                            "         r.PerTraite," & Environment.NewLine &
                            "         r.ValEnergFour," & Environment.NewLine &
                            "         r.ZoneCL," & Environment.NewLine &
                            "         r.EdiReflet," & Environment.NewLine &
                            "         r.Cheptel," & Environment.NewLine &
                            "         r.Departement," & Environment.NewLine &
                            "         r.Ecart_PCon," & Environment.NewLine &
                            "         r.Ecart_SigCon," & Environment.NewLine &
                            "         r._3Traites," & Environment.NewLine &
                            "         r.MonoTraite," & Environment.NewLine &
                            "         r.NbHeurRobot," & Environment.NewLine &
                            "         r.ECM," & Environment.NewLine &
                            "         ec.Date_Trait_SIG," & Environment.NewLine &
                            "         ec.Date_Chgt_List_Pesee," & Environment.NewLine &
                            "         ec.Date_Chgt_Labo," & Environment.NewLine &
                            "         ec.Date_Analyse_Labo" & Environment.NewLine &
                            "  FROM belterex.CL_REFLET r" & Environment.NewLine &
                            "  LEFT JOIN belterex.V_CL_ECHANGE ec" & Environment.NewLine &
                            "  ON ((r.UL=ec.UL) AND (r.DaCtle=ec.Date_Controle));")

            ' Création de V_CL_CPTE_RENDU
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_CPTE_RENDU" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT u.UL," & Environment.NewLine &
                            "  	     ad.Civil," & Environment.NewLine &
                            "         ad.Nom," & Environment.NewLine &
                            "         ad.Adresse," & Environment.NewLine &
                            "         ad.Adresse2," & Environment.NewLine &
                            "         ad.CPostal," & Environment.NewLine &
                            "         ad.Commune," & Environment.NewLine &
                            "         u.LibTypAdh AS LibTypAdhActuel," & Environment.NewLine &
                            "         cr.DaCtleUL AS DaCpteRendu," & Environment.NewLine &
                            "         derRf.DaCtle," & Environment.NewLine &
                            "         derRf.DernTraitSig," & Environment.NewLine &
                            "         /*CASE WHEN DATEDIFF(day,rf.Date_Trait_SIG,cr.DaCtleUL)<1 THEN CONVERT(bit,1) ELSE CONVERT(bit,0)" & Environment.NewLine &
                            "         END AS Decale,*/" & Environment.NewLine &
                            "         DATEDIFF(day,derRf.DernTraitSig,cr.DaCtleUL) AS Decale," & Environment.NewLine &
                            "         cr.SectCL AS Conseiller," & Environment.NewLine &
                            "         ag.Nom AS NomConseiller," & Environment.NewLine &
                            "         cr.NbLignes," & Environment.NewLine &
                            "         crt.CodeOption," & Environment.NewLine &
                            "         crt.LibelOption," & Environment.NewLine &
                            "         u.Cheptel," & Environment.NewLine &
                            "         u.Departement" & Environment.NewLine &
                            "  FROM belterex.CL_UL u" & Environment.NewLine &
                            "  INNER JOIN belterex.ADR ad ON (ad.Cheptel=u.Cheptel)" & Environment.NewLine &
                            "  INNER JOIN belterex.CL_CPTE_RENDU cr ON (u.UL=cr.UL)" & Environment.NewLine &
                            "  INNER JOIN belterex.CL_AGTS ag ON (ag.SectCL=RIGHT(cr.SectCL,3))" & Environment.NewLine &
                            "  INNER JOIN belterex.CL_CPTE_RENDU_TYPE crt ON ((cr.UL=crt.UL) AND (cr.DaCtleUL=crt.DaCtleUL))" & Environment.NewLine &
                            "  INNER JOIN (SELECT r.UL, r.DaCtle, MAX(r.Date_Trait_SIG) AS DernTraitSig" & Environment.NewLine &
                            "              FROM belterex.V_CL_REFLETS r" & Environment.NewLine &
                            "              INNER JOIN belterex.CL_CPTE_RENDU c" & Environment.NewLine &
                            "              ON ((r.UL=c.UL) AND (r.DaCtle<=c.DaCtleUL))" & Environment.NewLine &
                            "              GROUP BY r.UL, r.DaCtle" & Environment.NewLine &
                            "             ) AS derRf" & Environment.NewLine &
                            "  ON ((derRf.UL=cr.UL) AND (derRf.DaCtle=cr.DaCtleUL));")
#End Region

            ' Modification de la procédure stockée sp_SPTBCH_V_CL_REFLET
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
                            "       @LaitAuton decimal(5, 1)," & Environment.NewLine &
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
                            "     -- Recheche si la clé primaire (UL + DaCtle) existe" & Environment.NewLine &
                            "     DECLARE @NbLigne int;" & Environment.NewLine &
                            "     SET @NbLigne = (SELECT Count(*)" & Environment.NewLine &
                            "                    FROM belterex.CL_REFLET" & Environment.NewLine &
                            "                    WHERE ((UL=@UL) AND (DaCtle=CONVERT(datetime, @DaCtle, 102))));" & Environment.NewLine &
                            Environment.NewLine &
                            "     -- INSERT ou UPDATE en fonction de @NbLigne" & Environment.NewLine &
                            "     IF (@NbLigne=0)" & Environment.NewLine &
                            "       BEGIN" & Environment.NewLine &
                            "         INSERT INTO belterex.CL_REFLET" & Environment.NewLine &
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
                            "         VALUES" & Environment.NewLine &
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
                            "       END" & Environment.NewLine &
                            "     ELSE" & Environment.NewLine &
                            "       BEGIN" & Environment.NewLine &
                            "         UPDATE belterex.CL_REFLET" & Environment.NewLine &
                            "         SET    Adresse=@Adresse," & Environment.NewLine &
                            "                Adresse2=@Adresse2," & Environment.NewLine &
                            "                NivEtA=@NivEtA," & Environment.NewLine &
                            "                Baisse=@Baisse," & Environment.NewLine &
                            "                MG12=@MG12," & Environment.NewLine &
                            "                MP12=@MP12," & Environment.NewLine &
                            "                CeKgLa=@CeKgLa," & Environment.NewLine &
                            "                Cell12=@Cell12," & Environment.NewLine &
                            "                Civili=@Civili," & Environment.NewLine &
                            "                CoutCompl=@CoutCompl," & Environment.NewLine &
                            "                PrixMoyConc=@PrixMoyConc," & Environment.NewLine &
                            "                CoefTraiteAT=@CoefTraiteAT," & Environment.NewLine &
                            "                TotCompl=@TotCompl," & Environment.NewLine &
                            "                Commune=@Commune," & Environment.NewLine &
                            "                CoProd=@CoProd," & Environment.NewLine &
                            "                CPostal=@CPostal," & Environment.NewLine &
                            "                DaCtle=CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                            "                EuroKgLa=@EuroKgLa," & Environment.NewLine &
                            "                GrouAli=@GrouAli," & Environment.NewLine &
                            "                GrouProd=@GrouProd," & Environment.NewLine &
                            "                LaitAuton=@LaitAuton," & Environment.NewLine &
                            "                Lait12=@Lait12," & Environment.NewLine &
                            "                LaitTot=@LaitTot," & Environment.NewLine &
                            "                LPUFCO=@LPUFCO," & Environment.NewLine &
                            "                LPUFFG=@LPUFFG," & Environment.NewLine &
                            "                LaitVT=@LaitVT," & Environment.NewLine &
                            "                CellMoyMu=@CellMoyMu," & Environment.NewLine &
                            "                CellMoyPri=@CellMoyPri," & Environment.NewLine &
                            "                CellMoyT=@CellMoyT," & Environment.NewLine &
                            "                RgMoyLac=@RgMoyLac," & Environment.NewLine &
                            "                MMC=@MMC," & Environment.NewLine &
                            "                MSU12=@MSU12," & Environment.NewLine &
                            "                NB300T=@NB300T," & Environment.NewLine &
                            "                NB800T=@NB800T," & Environment.NewLine &
                            "                NB300M=@NB300M," & Environment.NewLine &
                            "                NB380M=@NB380M," & Environment.NewLine &
                            "                NB800M=@NB800M," & Environment.NewLine &
                            "                NB300P=@NB300P," & Environment.NewLine &
                            "                NB380P=@NB380P," & Environment.NewLine &
                            "                NB800P=@NB800P," & Environment.NewLine &
                            "                NbL1C1Vel=@NbL1C1Vel," & Environment.NewLine &
                            "                NbLXC1Vel=@NbLXC1Vel," & Environment.NewLine &
                            "                NbC1Vel=@NbC1Vel," & Environment.NewLine &
                            "                NbVTMu=@NbVTMu," & Environment.NewLine &
                            "                NbNC=@NbNC," & Environment.NewLine &
                            "                NbTaries=@NbTaries," & Environment.NewLine &
                            "                NbVP=@NbVP," & Environment.NewLine &
                            "                NbVT=@NbVT," & Environment.NewLine &
                            "                NiVePri=@NiVePri," & Environment.NewLine &
                            "                NiVeMu=@NiVeMu," & Environment.NewLine &
                            "                NomPre=@NomPre," & Environment.NewLine &
                            "                UL=@UL," & Environment.NewLine &
                            "                NumMicro=@NumMicro," & Environment.NewLine &
                            "                Origine=@Origine," & Environment.NewLine &
                            "                PC300T=@PC300T," & Environment.NewLine &
                            "                PC800T=@PC800T," & Environment.NewLine &
                            "                PCLI80=@PCLI80," & Environment.NewLine &
                            "                PCL1=@PCL1," & Environment.NewLine &
                            "                PrixLait=@PrixLait," & Environment.NewLine &
                            "                ProdLaHCon=@ProdLaHCon," & Environment.NewLine &
                            "                RaceDom=@RaceDom," & Environment.NewLine &
                            "                RappTrait=@RappTrait," & Environment.NewLine &
                            "                SectCL=@SectCL," & Environment.NewLine &
                            "                TotLaiPri=@TotLaiPri," & Environment.NewLine &
                            "                Uree=@Uree," & Environment.NewLine &
                            "                TB12=@TB12," & Environment.NewLine &
                            "                TBmoy=@TBmoy," & Environment.NewLine &
                            "                TBmoyVelPri=@TBmoyVelPri," & Environment.NewLine &
                            "                CellPriVel=@CellPriVel," & Environment.NewLine &
                            "                DaCes=CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                            "                DaCrea=CONVERT(datetime, @DaCrea,102)," & Environment.NewLine &
                            "                TotDurLact=@TotDurLact," & Environment.NewLine &
                            "                TP12=@TP12," & Environment.NewLine &
                            "                TPmoy=@TPmoy," & Environment.NewLine &
                            "                TPmoyVelPri=@TPmoyVelPri," & Environment.NewLine &
                            "                PerTraite=@PerTraite," & Environment.NewLine &
                            "                ValEnergFour=@ValEnergFour," & Environment.NewLine &
                            "                ZoneCL=@ZoneCL," & Environment.NewLine &
                            "                EdiReflet=@EdiReflet," & Environment.NewLine &
                            "                Cheptel=LEFT(@UL, 8)," & Environment.NewLine &
                            "                Departement=LEFT(@UL, 2)," & Environment.NewLine &
                            "                Ecart_PCon=NULL," & Environment.NewLine &
                            "                Ecart_SigCon=NULL," & Environment.NewLine &
                            "                _3Traites=@_3Traites," & Environment.NewLine &
                            "                MonoTraite=@MonoTraite," & Environment.NewLine &
                            "                NbHeurRobot=@NbHeurRobot," & Environment.NewLine &
                            "                ECM=@ECM" & Environment.NewLine &
                            "            WHERE ((UL=@UL) AND (DaCtle=CONVERT(datetime, @DaCtle, 102)))" & Environment.NewLine &
                            "       END;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
