' Upgrades a SQL Server database from schema number 17 to 18 by giving the base updater an ordered
' list of SQL statements. The constructor sets the data worker, the checker and the two schema
' numbers, and FillSqlCommands then queues the statements. The statements add region columns to
' CL_UL and CL_AGTS and extend their insert procedures. They also build a per-number attribution
' table from ENV messages and use it to set SKB.TDAttribution, rebuild two schema-bound views over
' SKB, and add a required Departement column to ENV. Many statements rely on objects that earlier
' statements create or alter, so the order matters.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, so the class can only be used inside this assembly and cannot be
    ''' derived from. Everything beyond the constructor and FillSqlCommands comes from
    ''' BaseSqlServerUpdater, which supplies the Enqueue, EnqueueWithInfo, EnqueueCreateIndex and
    ''' EnqueueDropView helpers used below.
    ''' </summary>
    Friend NotInheritable Class Version0017To0018Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so the code that creates updaters needs no knowledge of the worker
        ''' or the checker. Every dependency and both schema numbers are chosen here.
        ''' </summary>
        Public Sub New()
            ' Passes a worker from BelterexDataWorker.NewInstance, a new BelterexDataChecker, and
            ' the pair 17 and 18, which matches the number pair in the class name. The statements
            ' queued in FillSqlCommands assume the database is at the first number. For example,
            ' CL_UL must not yet have a Region column, because ADD fails on a column name that
            ' already exists.
            MyBase.New(BelterexDataWorker.NewInstance,
                       New BelterexDataChecker,
                       17,
                       18)
        End Sub

        ''' <summary>
        ''' Only queues statement text through the base helpers, in this sequence: the region
        ''' columns and the CL_UL/CL_AGTS insert procedures, then the active herd query, the
        ''' attribution table and its index, the rebuilt N98 views, the SKB update procedures, and
        ''' last the ENV column and its insert procedure. Within each group, columns and tables come
        ''' before the procedures that use them. SQL Server compiles an INSERT against an existing
        ''' table only if every column it names already exists.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Intégration champ Région au CL_UL
            Enqueue("ALTER TABLE belterex.CL_UL " & _
                    "ADD Region varchar(3) NULL;")
            ' Both new CL_UL columns are nullable, so the ALTER succeeds on a table that already
            ' holds rows, which get NULL. The columns must exist before the ALTER PROCEDURE below,
            ' because its INSERT names them.
            Enqueue("ALTER TABLE belterex.CL_UL " & _
                    "ADD LibRegion varchar(35) NULL;")
            ' Rewrites the CL_UL insert procedure with two extra parameters, @Region and
            ' @LibRegion, which are copied straight into the new columns. Neither parameter has a
            ' default, so every caller must now pass both or the call fails. Cheptel is not a
            ' parameter; it is the first 8 characters of @UL, so a 13-character UL 'ABCDEFGH12345'
            ' stores Cheptel 'ABCDEFGH'. The three TDa* strings are converted with CONVERT style
            ' 102, the yyyy.mm.dd form, and a string in any other form makes the insert fail.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & Environment.NewLine &
                            "      @AdhCIA varchar(1)," & Environment.NewLine &
                            "      @AdhCL varchar(1)," & Environment.NewLine &
                            "      @AdhFil varchar(1)," & Environment.NewLine &
                            "      @AdhGDS varchar(1)," & Environment.NewLine &
                            "      @AdhUPRA1 varchar(2)," & Environment.NewLine &
                            "      @AdhUPRA2 varchar(2)," & Environment.NewLine &
                            "      @BorInf int," & Environment.NewLine &
                            "      @BorSup int," & Environment.NewLine &
                            "      @CodCLEF varchar(1)," & Environment.NewLine &
                            "      @CodLaiterie varchar(2)," & Environment.NewLine &
                            "      @CodNbTraiObSer char(1)," & Environment.NewLine &
                            "      @CodPreRobTrai char(1)," & Environment.NewLine &
                            "      @CodRespMesur char(1)," & Environment.NewLine &
                            "      @CodTypAdh varchar(1)," & Environment.NewLine &
                            "      @DoubleEch bit," & Environment.NewLine &
                            "      @Fax1 varchar(20)," & Environment.NewLine &
                            "      @Fax2 varchar(20)," & Environment.NewLine &
                            "      @GrouAli varchar(2)," & Environment.NewLine &
                            "      @GrouPro varchar(2)," & Environment.NewLine &
                            "      @HeuTraiMat varchar(4)," & Environment.NewLine &
                            "      @HeuTraiSoi varchar(4)," & Environment.NewLine &
                            "      @LibGrou varchar(35)," & Environment.NewLine &
                            "      @LibLaite varchar(35)," & Environment.NewLine &
                            "      @LibTypAdh varchar(35)," & Environment.NewLine &
                            "      @LibTypInstal varchar(35)," & Environment.NewLine &
                            "      @LibZone varchar(35)," & Environment.NewLine &
                            "      @NatureContrat varchar(1)," & Environment.NewLine &
                            "      @NbPass int," & Environment.NewLine &
                            "      @NbPostTrai int," & Environment.NewLine &
                            "      @SectCL varchar(3)," & Environment.NewLine &
                            "      @TDaCes varchar(10)," & Environment.NewLine &
                            "      @TDaCrea varchar(10)," & Environment.NewLine &
                            "      @TDaValCLEF varchar(10)," & Environment.NewLine &
                            "      @TypInstal varchar(2)," & Environment.NewLine &
                            "      @UL varchar(13)," & Environment.NewLine &
                            "      @ZoneCL varchar(2)," & Environment.NewLine &
                            "      @Departement varchar(2)," & Environment.NewLine &
                            "      @Region varchar(3)," & Environment.NewLine &
                            "      @LibRegion varchar(35)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_UL" & Environment.NewLine &
                            "           (AdhCIA," & Environment.NewLine &
                            "            AdhCL," & Environment.NewLine &
                            "            AdhFil," & Environment.NewLine &
                            "            AdhGDS," & Environment.NewLine &
                            "            AdhUPRA1," & Environment.NewLine &
                            "            AdhUPRA2," & Environment.NewLine &
                            "            BorInf," & Environment.NewLine &
                            "            BorSup," & Environment.NewLine &
                            "            CodCLEF," & Environment.NewLine &
                            "            CodLaiterie," & Environment.NewLine &
                            "            CodNbTraiObSer," & Environment.NewLine &
                            "            CodPreRobTrai," & Environment.NewLine &
                            "            CodRespMesur," & Environment.NewLine &
                            "            CodTypAdh," & Environment.NewLine &
                            "            DoubleEch," & Environment.NewLine &
                            "            Fax1," & Environment.NewLine &
                            "            Fax2," & Environment.NewLine &
                            "            GrouAli," & Environment.NewLine &
                            "            GrouPro," & Environment.NewLine &
                            "            HeuTraiMat," & Environment.NewLine &
                            "            HeuTraiSoi," & Environment.NewLine &
                            "            LibGrou," & Environment.NewLine &
                            "            LibLaite," & Environment.NewLine &
                            "            LibTypAdh," & Environment.NewLine &
                            "            LibTypInstal," & Environment.NewLine &
                            "            LibZone," & Environment.NewLine &
                            "            NatureContrat," & Environment.NewLine &
                            "            NbPass," & Environment.NewLine &
                            "            NbPostTrai," & Environment.NewLine &
                            "            SectCL ," & Environment.NewLine &
                            "            TDaCes," & Environment.NewLine &
                            "            TDaCrea," & Environment.NewLine &
                            "            TDaValCLEF," & Environment.NewLine &
                            "            TypInstal," & Environment.NewLine &
                            "            UL," & Environment.NewLine &
                            "            ZoneCL," & Environment.NewLine &
                            "            Departement," & Environment.NewLine &
                            "            Cheptel," & Environment.NewLine &
                            "            Region," & Environment.NewLine &
                            "            LibRegion)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@AdhCIA," & Environment.NewLine &
                            "            @AdhCL," & Environment.NewLine &
                            "            @AdhFil," & Environment.NewLine &
                            "            @AdhGDS," & Environment.NewLine &
                            "            @AdhUPRA1," & Environment.NewLine &
                            "            @AdhUPRA2," & Environment.NewLine &
                            "            @BorInf," & Environment.NewLine &
                            "            @BorSup," & Environment.NewLine &
                            "            @CodCLEF," & Environment.NewLine &
                            "            @CodLaiterie," & Environment.NewLine &
                            "            @CodNbTraiObSer," & Environment.NewLine &
                            "            @CodPreRobTrai," & Environment.NewLine &
                            "            @CodRespMesur," & Environment.NewLine &
                            "            @CodTypAdh," & Environment.NewLine &
                            "            @DoubleEch," & Environment.NewLine &
                            "            @Fax1," & Environment.NewLine &
                            "            @Fax2," & Environment.NewLine &
                            "            @GrouAli," & Environment.NewLine &
                            "            @GrouPro," & Environment.NewLine &
                            "            @HeuTraiMat," & Environment.NewLine &
                            "            @HeuTraiSoi," & Environment.NewLine &
                            "            @LibGrou," & Environment.NewLine &
                            "            @LibLaite," & Environment.NewLine &
                            "            @LibTypAdh," & Environment.NewLine &
                            "            @LibTypInstal," & Environment.NewLine &
                            "            @LibZone," & Environment.NewLine &
                            "            @NatureContrat," & Environment.NewLine &
                            "            @NbPass," & Environment.NewLine &
                            "            @NbPostTrai," & Environment.NewLine &
                            "            @SectCL ," & Environment.NewLine &
                            "            CONVERT(datetime, @TDaCes, 102)," & Environment.NewLine &
                            "            CONVERT(datetime, @TDaCrea, 102)," & Environment.NewLine &
                            "            CONVERT(datetime, @TDaValCLEF, 102)," & Environment.NewLine &
                            "            @TypInstal," & Environment.NewLine &
                            "            @UL," & Environment.NewLine &
                            "            @ZoneCL," & Environment.NewLine &
                            "            @Departement," & Environment.NewLine &
                            "            LEFT(@UL, 8)," & Environment.NewLine &
                            "            @Region," & Environment.NewLine &
                            "            @LibRegion)" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Intégration Région aux CL_AGTS
            Enqueue("ALTER TABLE belterex.CL_AGTS " & _
                    "ADD Region varchar(3) NULL;")
            ' Same pattern as for CL_UL. The nullable additions let existing agent rows take NULL,
            ' and they come ahead of the CL_AGTS procedure whose INSERT names them.
            Enqueue("ALTER TABLE belterex.CL_AGTS " & _
                    "ADD LibRegion varchar(35) NULL;")
            ' The CL_AGTS insert procedure maps the text @Actif to a bit: 'ACTIF' gives 1, 'NON
            ' ACTIF' gives 0, and any other value, NULL included, leaves @bActif unset, so Actif
            ' is stored as NULL. @Region and @LibRegion are new required parameters that pass
            ' through unchanged. The next statement creates sp_getcol_Cheptels_Actifs. It returns
            ' every column of V_CheptelAsTiers_DernierDet for rows matched to V_ELEVEURS_ACTIF on
            ' country code and number. @Departement is used as a LIKE pattern on Cheptel, so a
            ' prefix match needs the caller to supply the wildcard, as in 'NN%', which fits the
            ' three-character parameter.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_AGTS" & Environment.NewLine &
                            "      @Actif varchar(9)," & Environment.NewLine &
                            "      @Adr1 varchar(30)," & Environment.NewLine &
                            "      @Adr2 varchar(30)," & Environment.NewLine &
                            "      @Autres varchar(20)," & Environment.NewLine &
                            "      @Civ varchar(4)," & Environment.NewLine &
                            "      @Commune varchar(30)," & Environment.NewLine &
                            "      @Copost varchar(5)," & Environment.NewLine &
                            "      @Email varchar(50)," & Environment.NewLine &
                            "      @Fax varchar(20)," & Environment.NewLine &
                            "      @Lacto int," & Environment.NewLine &
                            "      @Libsec varchar(30)," & Environment.NewLine &
                            "      @Nom varchar(30)," & Environment.NewLine &
                            "      @SectCL varchar(3)," & Environment.NewLine &
                            "      @Tel1 varchar(20)," & Environment.NewLine &
                            "      @Tel2 varchar(20)," & Environment.NewLine &
                            "      @Departement varchar(2)," & Environment.NewLine &
                            "      @Region varchar(3)," & Environment.NewLine &
                            "      @LibRegion varchar(35)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     DECLARE @bActif bit;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@Actif='ACTIF') SET @bActif=1;" & Environment.NewLine &
                            "     IF (@Actif='NON ACTIF') SET @bActif=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_AGTS" & Environment.NewLine &
                            "           (Actif," & Environment.NewLine &
                            "            Adr1," & Environment.NewLine &
                            "            Adr2," & Environment.NewLine &
                            "            Autres," & Environment.NewLine &
                            "            Civ," & Environment.NewLine &
                            "            Commune," & Environment.NewLine &
                            "            Copost," & Environment.NewLine &
                            "            Email," & Environment.NewLine &
                            "            Fax," & Environment.NewLine &
                            "            Lacto," & Environment.NewLine &
                            "            Libsec," & Environment.NewLine &
                            "            Nom," & Environment.NewLine &
                            "            SectCL," & Environment.NewLine &
                            "            Tel1," & Environment.NewLine &
                            "            Tel2," & Environment.NewLine &
                            "            Departement," & Environment.NewLine &
                            "            Region," & Environment.NewLine &
                            "            LibRegion)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@bActif," & Environment.NewLine &
                            "            @Adr1," & Environment.NewLine &
                            "            @Adr2," & Environment.NewLine &
                            "            @Autres," & Environment.NewLine &
                            "            @Civ," & Environment.NewLine &
                            "            @Commune," & Environment.NewLine &
                            "            @Copost," & Environment.NewLine &
                            "            @Email," & Environment.NewLine &
                            "            @Fax," & Environment.NewLine &
                            "            @Lacto," & Environment.NewLine &
                            "            @Libsec," & Environment.NewLine &
                            "            @Nom," & Environment.NewLine &
                            "            @SectCL," & Environment.NewLine &
                            "            @Tel1," & Environment.NewLine &
                            "            @Tel2," & Environment.NewLine &
                            "            @Departement," & Environment.NewLine &
                            "            @Region," & Environment.NewLine &
                            "            @LibRegion);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")


            ' Création de la procédure sp_getcol_Cheptels_Actifs
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_Cheptels_Actifs" & Environment.NewLine &
                            "       @Departement varchar(3)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT ch.*" & Environment.NewLine &
                            "     FROM belterex.V_ELEVEURS_ACTIF a" & Environment.NewLine &
                            "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & Environment.NewLine &
                            "     ON ((a.CpCheptel = ch.PaysTiers) AND (a.Cheptel = ch.NumTiers))" & Environment.NewLine &
                            "     WHERE a.Cheptel LIKE @Departement;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' =========================
            '   CORRECTIONS BDN N98
            ' =========================

            ' Création de la table BDN_ATTRIBUTION_N98
            EnqueueWithInfo("CREATE TABLE [stats].[BDN_ATTRIBUTION_N98] (" & Environment.NewLine &
                            "  [NumBovin] char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DtAttribution] datetime NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [BDN_ATTRIBUTION_N98_pk] PRIMARY KEY CLUSTERED ([NumBovin], [Cheptel])" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [INDEX]")

            ' Indexes DtAttribution on the table just created. That table's clustered key on
            ' (NumBovin, Cheptel) allows one date per pair, and sp_Load_BDN_ATTRIBUTION_N98 groups
            ' its rows before inserting to respect this. The table is placed on the INDEX
            ' filegroup, which must already exist. Next, V_STOCK_N98_DISPO is dropped, because
            ' CREATE VIEW fails on an existing name. It is then rebuilt on the new schema-bound
            ' V_BOUCLES_N98_LIVREES, which holds SKB rows with TypeBou '4' and TDLivr set, and it
            ' keeps only rows with CodUtil NULL or '5'. Schema binding requires the two-part names
            ' used here and blocks changes to the SKB columns these views select.
            EnqueueCreateIndex("[stats].[BDN_ATTRIBUTION_N98]",
                               "BDN_ATTRIBUTION_N98_idx",
                               "DtAttribution",
                               "INDEX")

            ' Suppression de la vue V_STOCK_N98_DISPO
            EnqueueDropView("belterex.V_STOCK_N98_DISPO", True)

            ' Création de la vue V_BOUCLES_N98_LIVREES
            EnqueueWithInfo("CREATE VIEW belterex.V_BOUCLES_N98_LIVREES" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "SELECT CodUtil," & Environment.NewLine &
                            "       TDaUtil," & Environment.NewLine &
                            "       NuCom," & Environment.NewLine &
                            "       NuCompRendu," & Environment.NewLine &
                            "       NuEnt," & Environment.NewLine &
                            "       TypeBou," & Environment.NewLine &
                            "       Cheptel," & Environment.NewLine &
                            "       CpBovin," & Environment.NewLine &
                            "       Bovin," & Environment.NewLine &
                            "       NuSerie," & Environment.NewLine &
                            "       NuTrav," & Environment.NewLine &
                            "       CodReb," & Environment.NewLine &
                            "       TDComm," & Environment.NewLine &
                            "       TDLivr," & Environment.NewLine &
                            "       TDRetour," & Environment.NewLine &
                            "       NuComFab," & Environment.NewLine &
                            "       TDAttribution," & Environment.NewLine &
                            "       Fabriquant," & Environment.NewLine &
                            "       Departement" & Environment.NewLine &
                            "FROM   belterex.SKB" & Environment.NewLine &
                            "WHERE  ((TypeBou = '4') AND (TDLivr IS NOT NULL));")

            ' Création de la vue V_STOCK_N98_DISPO
            EnqueueWithInfo("CREATE VIEW belterex.V_STOCK_N98_DISPO" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "SELECT CodUtil," & Environment.NewLine &
                            "       TDaUtil," & Environment.NewLine &
                            "       NuCom," & Environment.NewLine &
                            "       NuCompRendu," & Environment.NewLine &
                            "       NuEnt," & Environment.NewLine &
                            "       TypeBou," & Environment.NewLine &
                            "       Cheptel," & Environment.NewLine &
                            "       CpBovin," & Environment.NewLine &
                            "       Bovin," & Environment.NewLine &
                            "       NuSerie," & Environment.NewLine &
                            "       NuTrav," & Environment.NewLine &
                            "       CodReb," & Environment.NewLine &
                            "       TDComm," & Environment.NewLine &
                            "       TDLivr," & Environment.NewLine &
                            "       TDRetour," & Environment.NewLine &
                            "       NuComFab," & Environment.NewLine &
                            "       TDAttribution," & Environment.NewLine &
                            "       Fabriquant," & Environment.NewLine &
                            "       Departement" & Environment.NewLine &
                            "FROM   belterex.V_BOUCLES_N98_LIVREES" & Environment.NewLine &
                            "WHERE  ((CodUtil IS NULL) OR (CodUtil = '5'));")

            ' Création MajDtAttributionSKB
            EnqueueWithInfo("CREATE PROCEDURE belterex.MajDtAttributionSKB" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET TDAttribution=b.DtAttribution" & Environment.NewLine &
                            "  FROM belterex.SKB s" & Environment.NewLine &
                            "  INNER JOIN stats.BDN_ATTRIBUTION_N98 b" & Environment.NewLine &
                            "  ON ((s.Bovin = b.NumBovin) AND (s.Cheptel = b.Cheptel))" & Environment.NewLine &
                            "  WHERE s.TypeBou='4';" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' ============================================
            '   CORRECTIONS SUITE A REPRISE DETAILLEE
            ' ============================================

            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_SKB" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.TDAttribution = belterex.skb.TDaUtil" & Environment.NewLine &
                            "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil='5'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.TDAttribution = belterex.SKB.TDLivr" & Environment.NewLine &
                            "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil is null));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* BELTEREX - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */" & Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.Fabriquant = 'A'" & Environment.NewLine &
                            "  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))" & Environment.NewLine &
                            "         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)" & Environment.NewLine &
                            "  WHERE (((belterex.COF.NuCahCharg Like '%EDA%') OR (belterex.COF.NuCahCharg Like '%GDA%')) AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.Fabriquant = 'R'" & Environment.NewLine &
                            "  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))" & Environment.NewLine &
                            "         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)" & Environment.NewLine &
                            "  WHERE (((belterex.COF.NuCahCharg Like '%EDD%') OR (belterex.COF.NuCahCharg Like '%GDD%')) AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Ancien Système 67 - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */" & Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.Fabriquant = 'A'" & Environment.NewLine &
                            "  WHERE ((belterex.SKB.Bovin BETWEEN '6770500001' And '6770549999') AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.Fabriquant = 'R'" & Environment.NewLine &
                            "  WHERE ((belterex.SKB.Bovin BETWEEN '6770085501' And '6770272500') AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.SKB" & Environment.NewLine &
                            "  SET belterex.SKB.Fabriquant = 'R'" & Environment.NewLine &
                            "  WHERE ((belterex.SKB.Bovin BETWEEN '6770300001' And '6770309999') AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Codage fabriquant des R2 comme la N98 de départ */" & Environment.NewLine &
                            "  UPDATE REBOUC" & Environment.NewLine &
                            "  SET REBOUC.Fabriquant = belterex.SKB.Fabriquant" & Environment.NewLine &
                            "  FROM belterex.SKB INNER JOIN belterex.SKB AS REBOUC ON belterex.SKB.Bovin = REBOUC.Bovin" & Environment.NewLine &
                            "  WHERE ((REBOUC.TypeBou=8) AND (belterex.SKB.TypeBou=4)) OR ((REBOUC.TypeBou=7) AND (belterex.SKB.TypeBou=4));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Mise à jour de la date d'attribution par rapport à stats.BDN_ATTRIBUTION_N98 */" & Environment.NewLine &
                            "  EXEC belterex.MajDtAttributionSKB;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' This procedure and sp_SPTBAF_V_SKB above both end with MajDtAttributionSKB. That
            ' call copies DtAttribution into TDAttribution for TypeBou '4' SKB rows matched on
            ' Bovin and Cheptel, and leaves unmatched rows unchanged. Here the attribution table
            ' is reloaded first, so the dates follow the current ENV rows. In sp_SPTBAF_V_SKB the
            ' call runs after TDAttribution has been set from TDaUtil (CodUtil '5') or from TDLivr
            ' (CodUtil NULL), so a loaded date wins. Its Fabriquant steps also overwrite one
            ' another in order: a NuCahCharg containing both EDA and EDD ends as 'R'.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_V_ENV" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Rechargement de la table BDN_ATTRIBUTION_N98" & Environment.NewLine &
                            "  EXEC stats.sp_Load_BDN_ATTRIBUTION_N98;" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Mise à jour de la date d'attribution sur SKB" & Environment.NewLine &
                            "  EXEC belterex.MajDtAttributionSKB;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Rebuilds stats.BDN_ATTRIBUTION_N98 from ENV rows whose zones Zone_E5 and Zone_E6,
            ' filled by sp_SPTBCH_V_ENV from Entete, equal 'CRE' and 'NUMA'. Each Corps supplies a
            ' starting number at positions 19–28, Cheptel at 3–10, a count at 31–36, and a
            ' day-month-year date at 37–44, which is reordered into yyyymmdd for style 112. The
            ' inner loop expands a message into count consecutive numbers, so start 100 with count
            ' 3 gives 100, 101 and 102, and a count of 0 gives none. Overlaps collapse to the
            ' latest date per number and herd, which keeps the primary key unique.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_Load_BDN_ATTRIBUTION_N98" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Vidage de la table" & Environment.NewLine &
                            "  TRUNCATE TABLE stats.BDN_ATTRIBUTION_N98;" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Sélection des envois BDN de type NUMA/CRE" & Environment.NewLine &
                            "  DECLARE EnvBdn CURSOR FOR" & Environment.NewLine &
                            "  SELECT CONVERT(bigint, SUBSTRING(Corps, 19, 10)) AS BovinDepart," & Environment.NewLine &
                            "            SUBSTRING(Corps, 3, 8) AS Cheptel," & Environment.NewLine &
                            "            CONVERT(int, SUBSTRING(Corps, 31, 6)) AS NbBoucles," & Environment.NewLine &
                            "            CONVERT(datetime, SUBSTRING(Corps, 41, 4) +" & Environment.NewLine &
                            "                              SUBSTRING(Corps, 39, 2) +" & Environment.NewLine &
                            "                              SUBSTRING(Corps, 37, 2), 112) AS DtAttribution" & Environment.NewLine &
                            "  FROM belterex.ENV" & Environment.NewLine &
                            "  WHERE Zone_E5='CRE' AND Zone_E6='NUMA';" & Environment.NewLine &
                            Environment.NewLine &
                            "  --- DEBUT DE TRAITEMENT ---" & Environment.NewLine &
                            "  OPEN EnvBdn;" & Environment.NewLine &
                            "  DECLARE @CurBovin BIGINT;" & Environment.NewLine &
                            "  DECLARE @BovinDepart BIGINT;" & Environment.NewLine &
                            "  DECLARE @Cheptel CHAR(8);" & Environment.NewLine &
                            "  DECLARE @NbBoucles INT;" & Environment.NewLine &
                            "  DECLARE @DtAttribution DATETIME;" & Environment.NewLine &
                            "  DECLARE @tbTraitement TABLE" & Environment.NewLine &
                            "          (NumBovin char(10)," & Environment.NewLine &
                            "           Cheptel char(8)," & Environment.NewLine &
                            "           DtAttribution datetime);" & Environment.NewLine &
                            Environment.NewLine &
                            "  FETCH NEXT FROM EnvBdn" & Environment.NewLine &
                            "  INTO @BovinDepart, @Cheptel, @NbBoucles, @DtAttribution" & Environment.NewLine &
                            "  WHILE @@FETCH_STATUS = 0" & Environment.NewLine &
                            "  BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    SET @CurBovin = @BovinDepart;" & Environment.NewLine &
                            Environment.NewLine &
                            "    WHILE @CurBovin < (@BovinDepart+@NbBoucles)" & Environment.NewLine &
                            "    BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "      INSERT INTO @tbTraitement" & Environment.NewLine &
                            "          (NumBovin," & Environment.NewLine &
                            "           Cheptel," & Environment.NewLine &
                            "           DtAttribution)" & Environment.NewLine &
                            "      VALUES" & Environment.NewLine &
                            "          (@CurBovin," & Environment.NewLine &
                            "           @Cheptel," & Environment.NewLine &
                            "           @DtAttribution);" & Environment.NewLine &
                            Environment.NewLine &
                            "      SET @CurBovin = @CurBovin+1;" & Environment.NewLine &
                            Environment.NewLine &
                            "    END" & Environment.NewLine &
                            Environment.NewLine &
                            "    FETCH NEXT FROM EnvBdn" & Environment.NewLine &
                            "    INTO @BovinDepart, @Cheptel, @NbBoucles, @DtAttribution" & Environment.NewLine &
                            Environment.NewLine &
                            "  END" & Environment.NewLine &
                            "  CLOSE EnvBdn;" & Environment.NewLine &
                            "  DEALLOCATE EnvBdn;" & Environment.NewLine &
                            "  -- FIN DE TRAITEMENT -----" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Insertion des résultats dans la table" & Environment.NewLine &
                            "  INSERT INTO stats.BDN_ATTRIBUTION_N98" & Environment.NewLine &
                            "  SELECT rq.NumBovin," & Environment.NewLine &
                            "         rq.Cheptel," & Environment.NewLine &
                            "         rq.DtMax AS DtAttribution" & Environment.NewLine &
                            "  FROM (SELECT NumBovin, Cheptel, MAX(DtAttribution) AS DtMax" & Environment.NewLine &
                            "        FROM @tbTraitement" & Environment.NewLine &
                            "        GROUP BY NumBovin, Cheptel) rq" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Lists delivered TypeBou '4' rows for one herd whose TDAttribution falls in the
            ' inclusive range. It keeps only three cases: CodUtil and TDaUtil both NULL, CodUtil
            ' '5', or CodUtil '1' with TDaUtil strictly after @MaxDtAttribution. A CodUtil '1' row
            ' with TDaUtil exactly equal to @MaxDtAttribution is left out, while one a day later
            ' is kept. Both bounds are datetime, so a maximum given at midnight excludes
            ' attributions later that same day.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_SKB_CheptelDt" & Environment.NewLine &
                            "       @NumCheptel varchar(8)," & Environment.NewLine &
                            "       @MinDtAttribution datetime," & Environment.NewLine &
                            "       @MaxDtAttribution datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.V_BOUCLES_N98_LIVREES" & Environment.NewLine &
                            "  WHERE (TDAttribution Between @MinDtAttribution And @MaxDtAttribution)" & Environment.NewLine &
                            "        AND" & Environment.NewLine &
                            "        (Cheptel=@NumCheptel)" & Environment.NewLine &
                            "        AND" & Environment.NewLine &
                            "        (" & Environment.NewLine &
                            "         ((CodUtil Is Null) AND (TDaUtil Is Null))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         (CodUtil='5')" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CodUtil='1') AND (TDaUtil>@MaxDtAttribution))" & Environment.NewLine &
                            "        );" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' ======================
            '   INTEGRATION DE ENV
            ' ======================

            ' Ajout et alimentation de la colonne Departement
            Enqueue("ALTER TABLE belterex.ENV " & _
                    "ADD Departement varchar(2) NULL;")
            ' Gives every existing ENV row the same Departement value. This step must sit between
            ' the nullable ADD and the NOT NULL change. Adding a NOT NULL column without a default
            ' to a table that holds rows fails, and the ALTER COLUMN fails if any NULL remains.
            Enqueue("UPDATE belterex.ENV " & _
                    "SET Departement='67';")
            ' From here on, every insert into ENV must supply Departement. A NULL @Departement
            ' passed to sp_SPTBCH_V_ENV makes its insert fail rather than store a row without one.
            Enqueue("ALTER TABLE belterex.ENV " & _
                    "ALTER COLUMN Departement varchar(2) NOT NULL;")
            ' Indexes the new column after it has been filled and made NOT NULL. The insert
            ' procedure rewritten next adds @Departement with no default, so every caller must
            ' pass it. The procedure also derives zone columns from fixed positions. Zone_C1 is
            ' Corps 1–2, and Zone_C2 is Corps 3–14 with trailing spaces removed. Zone_E5 and
            ' Zone_E6 are Entete 19–21 and 22–25, which sp_Load_BDN_ATTRIBUTION_N98 filters on.
            ' Zone_E9 is Entete 35–42 converted to int, so text that is not a valid integer makes
            ' the insert fail. @TDatEnv must be in style 102, yyyy.mm.dd.
            EnqueueCreateIndex("belterex.ENV",
                               "ENV_idx5",
                               "Departement",
                               "INDEX")

            ' Ajout de la colonne Departement dans la procédure d'insertion
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ENV" & Environment.NewLine &
                            "       @TDatEnv varchar(10)," & Environment.NewLine &
                            "       @HeureEnv char(6)," & Environment.NewLine &
                            "       @Entete varchar(62)," & Environment.NewLine &
                            "       @Corps varchar(168)," & Environment.NewLine &
                            "       @Pied varchar(26)," & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @Cheptel varchar(8)," & Environment.NewLine &
                            "       @CodRelanc int," & Environment.NewLine &
                            "       @Departement varchar(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.ENV" & Environment.NewLine &
                            "         (TDatEnv," & Environment.NewLine &
                            "          HeureEnv," & Environment.NewLine &
                            "          Entete," & Environment.NewLine &
                            "          Corps," & Environment.NewLine &
                            "          Pied," & Environment.NewLine &
                            "          Bovin," & Environment.NewLine &
                            "          Cheptel," & Environment.NewLine &
                            "          CodRelanc," & Environment.NewLine &
                            "          Zone_C1," & Environment.NewLine &
                            "          Zone_C2," & Environment.NewLine &
                            "          Zone_E5," & Environment.NewLine &
                            "          Zone_E6," & Environment.NewLine &
                            "          Zone_E9," & Environment.NewLine &
                            "          Departement)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "         (CONVERT(datetime, @TDatEnv, 102)," & Environment.NewLine &
                            "          @HeureEnv," & Environment.NewLine &
                            "          @Entete," & Environment.NewLine &
                            "          @Corps," & Environment.NewLine &
                            "          @Pied," & Environment.NewLine &
                            "          @Bovin," & Environment.NewLine &
                            "          @Cheptel," & Environment.NewLine &
                            "          @CodRelanc," & Environment.NewLine &
                            "          SUBSTRING(@Corps,1,2)," & Environment.NewLine &
                            "          RTRIM(SUBSTRING(@Corps,3,12))," & Environment.NewLine &
                            "          SUBSTRING(@Entete,19,3)," & Environment.NewLine &
                            "          SUBSTRING(@Entete,22,4)," & Environment.NewLine &
                            "          CONVERT(int,SUBSTRING(@Entete,35,8))," & Environment.NewLine &
                            "          @Departement);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
