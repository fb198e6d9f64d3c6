' Recreates three tables in the belterex schema, each with its own insert procedure: CL_BOVIN,
' CL_DET and CL_MAMCLI. It also changes the type of CL_ALIM_DETAIL.PctMS and rebuilds the two
' schema-bound ede views that read that column. FillSqlCommands calls one private helper per
' object, and each helper enqueues its drops, creates and procedure in dependency order. Because
' the tables are dropped and created again, any rows they held before this step are discarded.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0092To0093Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker(),
                92, 93)
        End Sub

        ''' <summary>
        ''' The three tables are independent of each other. The CL_ALIM_DETAIL change is kept in its
        ''' own helper because it has to drop and recreate the dependent views around the ALTER
        ''' COLUMN.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Me.Create_CL_BOVIN()
            Me.Create_CL_DET()
            Me.Create_CL_MAMCLI()

            Me.Maj_CL_ALIM_DETAIL()
        End Sub

        ''' <summary>
        ''' The procedure is dropped before the table and created after it, so the procedure is only
        ''' built once the table it inserts into exists.
        ''' </summary>
        Private Sub Create_CL_BOVIN()
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_BOVIN", True)
            Me.EnqueueDropTable("belterex.CL_BOVIN", True)

            ' Bovin is the clustered primary key, so each Bovin value can appear only once. DaNais
            ' is stored as datetime even though the procedure below receives it as text.
            Me.EnqueueWithInfo(
                "CREATE TABLE belterex.CL_BOVIN (" & Environment.NewLine &
                "  Bovin varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Race char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  DaNais datetime NOT NULL," & Environment.NewLine &
                "  NomBovi varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  NuTrav varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Sexe char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CONSTRAINT CL_BOVIN_pk PRIMARY KEY CLUSTERED (Bovin)" & Environment.NewLine &
                "    WITH (" & Environment.NewLine &
                "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            ' Inserts only when no row with this Bovin exists yet, so calling it again for a Bovin
            ' already present does nothing and does not raise a primary-key violation. @DaNais is
            ' text parsed with style 102 (yyyy.mm.dd). A NULL @Race, @DaNais or @Sexe fails,
            ' because those columns are NOT NULL.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_BOVIN" & Environment.NewLine &
                "       @Bovin varchar(12)," & Environment.NewLine &
                "       @Race char(2)," & Environment.NewLine &
                "       @DaNais varchar(10)," & Environment.NewLine &
                "       @NomBovi varchar(10)," & Environment.NewLine &
                "       @NuTrav varchar(4)," & Environment.NewLine &
                "       @Sexe char(1)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                vbTab & "IF NOT EXISTS (SELECT * FROM belterex.CL_BOVIN WHERE Bovin=@Bovin)" & Environment.NewLine &
                "    BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_BOVIN" & Environment.NewLine &
                "           (Bovin," & Environment.NewLine &
                "            Race," & Environment.NewLine &
                "            DaNais," & Environment.NewLine &
                "            NomBovi," & Environment.NewLine &
                "            NuTrav," & Environment.NewLine &
                "            Sexe)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Bovin," & Environment.NewLine &
                "            @Race," & Environment.NewLine &
                "            CONVERT(datetime, @DaNais, 102)," & Environment.NewLine &
                "            @NomBovi," & Environment.NewLine &
                "            @NuTrav," & Environment.NewLine &
                "            @Sexe);" & Environment.NewLine &
                Environment.NewLine &
                "    END" & Environment.NewLine &
                Environment.NewLine &
                "END")
        End Sub

        ''' <summary>
        ''' Follows the same drop-procedure, drop-table, create-table, create-procedure order as
        ''' Create_CL_BOVIN, and then adds a unique index that needs the new table.
        ''' </summary>
        Private Sub Create_CL_DET()
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_DET", True)
            Me.EnqueueDropTable("belterex.CL_DET", True)

            ' Cheptel is the clustered primary key, and the unique index enqueued at the end of
            ' this helper also makes UL unique, so each row is unique on both columns.
            Me.EnqueueWithInfo(
                "CREATE TABLE belterex.CL_DET (" & Environment.NewLine &
                "  Adr1 varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Adr2 varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Civ varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CodAct bit NOT NULL," & Environment.NewLine &
                "  Commune varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CoPost varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Email varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Fax varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  NomPre varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  SectIPG varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Tel1 varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Tel2 varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  UL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CONSTRAINT CL_DET_pk PRIMARY KEY CLUSTERED (Cheptel)" & Environment.NewLine &
                "    WITH (" & Environment.NewLine &
                "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            ' Unlike the CL_BOVIN procedure, this one has no existence check, so inserting a
            ' Cheptel or UL that is already present raises a key violation. Departement is derived
            ' as the first two characters of @Cheptel; for example, a Cheptel of 'AB123456' gives
            ' 'AB'.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_DET" & Environment.NewLine &
                "       @Adr1 varchar(30)," & Environment.NewLine &
                "       @Adr2 varchar(30)," & Environment.NewLine &
                "       @Cheptel char(8)," & Environment.NewLine &
                "       @Civ varchar(4)," & Environment.NewLine &
                "       @CodAct bit," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoPost varchar(5)," & Environment.NewLine &
                "       @Email varchar(50)," & Environment.NewLine &
                "       @Fax varchar(20)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @SectIPG varchar(3)," & Environment.NewLine &
                "       @Tel1 varchar(20)," & Environment.NewLine &
                "       @Tel2 varchar(20)," & Environment.NewLine &
                "       @UL char(13)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_DET" & Environment.NewLine &
                "           (Adr1," & Environment.NewLine &
                "            Adr2," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Civ," & Environment.NewLine &
                "            CodAct," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoPost," & Environment.NewLine &
                "            Email," & Environment.NewLine &
                "            Fax," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            SectIPG," & Environment.NewLine &
                "            Tel1," & Environment.NewLine &
                "            Tel2," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adr1," & Environment.NewLine &
                "            @Adr2," & Environment.NewLine &
                "            @Cheptel," & Environment.NewLine &
                "            @Civ," & Environment.NewLine &
                "            @CodAct," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoPost," & Environment.NewLine &
                "            @Email," & Environment.NewLine &
                "            @Fax," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @SectIPG," & Environment.NewLine &
                "            @Tel1," & Environment.NewLine &
                "            @Tel2," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            LEFT(@Cheptel, 2));" & Environment.NewLine &
                Environment.NewLine &
                "END")

            ' The index is created after the table and the procedure, on UL, and rejects a second
            ' row with the same UL.
            Me.EnqueueCreateUniqueIndex("belterex.CL_DET", "CL_DET_uq", "UL", "INDEX")
        End Sub

        ''' <summary>
        ''' Same drop-then-create order as the other table helpers.
        ''' </summary>
        Private Sub Create_CL_MAMCLI()
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_MAMCLI", True)
            Me.EnqueueDropTable("belterex.CL_MAMCLI", True)

            ' This table has no primary key or unique constraint, so identical rows can be stored
            ' more than once. NuOrdMa is tinyint, which limits it to 0–255.
            Me.EnqueueWithInfo(
                "CREATE TABLE belterex.CL_MAMCLI (" & Environment.NewLine &
                "  PaysUL char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  UL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Sect char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CodRace char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  DaNais datetime NOT NULL," & Environment.NewLine &
                "  Nom varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Bovin varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  PayBovin char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Orig char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  DaColMa datetime NOT NULL," & Environment.NewLine &
                "  NuOrdMa tinyint NOT NULL," & Environment.NewLine &
                "  CodOriCol char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  DaMaCli datetime NOT NULL," & Environment.NewLine &
                "  PeMaCli varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  SevMaCli varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  LOANTG bit NOT NULL," & Environment.NewLine &
                "  LOANTD bit NOT NULL," & Environment.NewLine &
                "  LOPOSG bit NOT NULL," & Environment.NewLine &
                "  LOPOSD bit NOT NULL," & Environment.NewLine &
                "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  Departement char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            ' The date parameters are already datetime, so unlike the other procedures in this
            ' class no CONVERT is applied. Cheptel and Departement are both cut from @UL; for
            ' example, a @UL of 'ABCDEFGHIJKLM' gives Cheptel 'ABCDEFGH' and Departement 'AB'.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_MAMCLI" & Environment.NewLine &
                "       @PaysUL char(2)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @Sect char(3)," & Environment.NewLine &
                "       @CodRace char(2)," & Environment.NewLine &
                "       @DaNais datetime," & Environment.NewLine &
                "       @Nom varchar(10)," & Environment.NewLine &
                "       @Bovin varchar(12)," & Environment.NewLine &
                "       @PayBovin char(2)," & Environment.NewLine &
                "       @Orig char(1)," & Environment.NewLine &
                "       @DaColMa datetime," & Environment.NewLine &
                "       @NuOrdMa tinyint," & Environment.NewLine &
                "       @CodOriCol char(1)," & Environment.NewLine &
                "       @DaMaCli datetime," & Environment.NewLine &
                "       @PeMaCli varchar(1)," & Environment.NewLine &
                "       @SevMaCli varchar(1)," & Environment.NewLine &
                "       @LOANTG bit," & Environment.NewLine &
                "       @LOANTD bit," & Environment.NewLine &
                "       @LOPOSG bit," & Environment.NewLine &
                "       @LOPOSD bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_MAMCLI" & Environment.NewLine &
                "           (PaysUL," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            Sect," & Environment.NewLine &
                "            CodRace," & Environment.NewLine &
                "            DaNais," & Environment.NewLine &
                "            Nom," & Environment.NewLine &
                "            Bovin," & Environment.NewLine &
                "            PayBovin," & Environment.NewLine &
                "            Orig," & Environment.NewLine &
                "            DaColMa," & Environment.NewLine &
                "            NuOrdMa," & Environment.NewLine &
                "            CodOriCol," & Environment.NewLine &
                "            DaMaCli," & Environment.NewLine &
                "            PeMaCli," & Environment.NewLine &
                "            SevMaCli," & Environment.NewLine &
                "            LOANTG," & Environment.NewLine &
                "            LOANTD," & Environment.NewLine &
                "            LOPOSG," & Environment.NewLine &
                "            LOPOSD," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@PaysUL," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @Sect," & Environment.NewLine &
                "            @CodRace," & Environment.NewLine &
                "            @DaNais," & Environment.NewLine &
                "            @Nom," & Environment.NewLine &
                "            @Bovin," & Environment.NewLine &
                "            @PayBovin," & Environment.NewLine &
                "            @Orig," & Environment.NewLine &
                "            @DaColMa," & Environment.NewLine &
                "            @NuOrdMa," & Environment.NewLine &
                "            @CodOriCol," & Environment.NewLine &
                "            @DaMaCli," & Environment.NewLine &
                "            @PeMaCli," & Environment.NewLine &
                "            @SevMaCli," & Environment.NewLine &
                "            @LOANTG," & Environment.NewLine &
                "            @LOANTD," & Environment.NewLine &
                "            @LOPOSG," & Environment.NewLine &
                "            @LOPOSD," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            LEFT(@UL, 2));" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub

        ''' <summary>
        ''' SQL Server refuses to alter a column that a schema-bound view references, so both views
        ''' are dropped first and rebuilt after the ALTER.
        ''' </summary>
        Private Sub Maj_CL_ALIM_DETAIL()
            ' V_TECH_ECO_ALIM_DETAIL_REGROUP is schema-bound to V_TECH_ECO_ALIM_DETAIL, so it has
            ' to be dropped first; dropping the base view while it exists would fail.
            Me.EnqueueDropView("ede.V_TECH_ECO_ALIM_DETAIL_REGROUP", True)
            Me.EnqueueDropView("ede.V_TECH_ECO_ALIM_DETAIL", True)

            ' decimal(5,2) holds values up to 999.99. The ALTER fails if any existing row has a
            ' NULL PctMS or a value that does not fit this type.
            Me.Enqueue("ALTER TABLE belterex.CL_ALIM_DETAIL ALTER COLUMN PctMS decimal(5,2) NOT NULL;")
            ' NbJoursMois is the number of days in DaCtle's month. DATEDIFF counts the months from
            ' the day before the base date, which is one month more than counting from the base
            ' date itself. Adding that count to base 0 therefore lands on the first day of the
            ' month after DaCtle, and stepping back one day gives that month's last day. For
            ' example, a DaCtle in April gives 30. QteMS scales the quantity by the percentage: a
            ' Qte of 200 with a PctMS of 35.50 gives 71.
            Me.EnqueueWithInfo(
                "CREATE VIEW ede.V_TECH_ECO_ALIM_DETAIL" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT Cheptel," & Environment.NewLine &
                "  " & vbTab & "     DaCtle," & Environment.NewLine &
                "         DAY(DATEADD(DD,-1,DATEADD(MM,DATEDIFF(MM,-1,DaCtle),0))) AS NbJoursMois," & Environment.NewLine &
                "         CodAli," & Environment.NewLine &
                "         Libelle," & Environment.NewLine &
                "         Qte," & Environment.NewLine &
                "         Prix," & Environment.NewLine &
                "         PctMS," & Environment.NewLine &
                "         ((Qte*PctMS)/100) AS QteMS" & Environment.NewLine &
                "  FROM belterex.CL_ALIM_DETAIL")

            ' Created after V_TECH_ECO_ALIM_DETAIL because it selects from that view under
            ' SCHEMABINDING. It returns one row per Cheptel and DaCtle pair with its row count.
            Me.EnqueueWithInfo(
                "CREATE VIEW ede.V_TECH_ECO_ALIM_DETAIL_REGROUP" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT Cheptel," & Environment.NewLine &
                "  " & vbTab & vbTab & " DaCtle," & Environment.NewLine &
                "         COUNT(*) AS NbAliments" & Environment.NewLine &
                "  FROM ede.V_TECH_ECO_ALIM_DETAIL" & Environment.NewLine &
                "  GROUP BY Cheptel, DaCtle")
        End Sub
    End Class
End Namespace
