' Moves the Belterex schema from version 102 to 103 by queuing SQL Server statements through the
' inherited updater. The constructor gives the base a data worker, a checker and the version pair.
' The FillSqlCommands override queues two groups of work: first the new CL_PATHO table with its
' indexes and insert procedure, then two column type changes on CL_MAMCLI. The calls run top to
' bottom, so the table statement is queued before every statement that depends on it.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0102To0103Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The pair 102, 103 is the version this step starts from and the one it leaves. The next
        ''' updater here starts at 103, so each step's end number is the following step's start.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 102, 103)
        End Sub

        ''' <summary>
        ''' Calls the two helpers in a fixed order, so every CL_PATHO statement is queued ahead of
        ''' the CL_MAMCLI changes.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Create_CL_PATHO()
            Maj_CL_MAMCLI()
        End Sub

        ''' <summary>
        ''' Queues the CREATE TABLE first, then six indexes, then the insert procedure. The indexes
        ''' have to follow the table because CREATE INDEX against a table that does not exist yet
        ''' fails. Since these are CREATE statements rather than ALTER, running this step against a
        ''' database that already has CL_PATHO or the procedure fails.
        ''' </summary>
        Private Sub Create_CL_PATHO()

            ' Cheptel and Departement are NOT NULL but have no procedure parameter. The procedure
            ' derives both from UL, so any other insert path must fill them itself. Text columns
            ' use French_CI_AS, so comparisons on them and their indexes ignore case. The BELTEREX
            ' filegroup must already exist, or the statement fails.
            EnqueueWithInfo("CREATE TABLE belterex.CL_PATHO (" & Environment.NewLine &
                            "  Bovin varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CodOriCol char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CodRace char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  DaColEv int NULL," & Environment.NewLine &
                            "  DaEv datetime NOT NULL," & Environment.NewLine &
                            "  DaNais datetime NOT NULL," & Environment.NewLine &
                            "  TypeEnr char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  MoTrait1 varchar(7) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  LibMot1 varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  MoTrait2 varchar(7) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  LibMot2 varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Comm varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  LOANTG bit NULL," & Environment.NewLine &
                            "  LOANTD bit NULL," & Environment.NewLine &
                            "  LOPOSG bit NULL," & Environment.NewLine &
                            "  LOPOSD bit NULL," & Environment.NewLine &
                            "  Nom varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  PaysBovin char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  PaysUL char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Sect char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  UL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Departement char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")

            ' The composite index is led by PaysBovin, so it serves lookups on PaysBovin alone or
            ' on PaysBovin with Bovin, but not on Bovin alone. The 103-to-104 step drops this
            ' index name and rebuilds it when PaysBovin is renamed.
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx", "PaysBovin, Bovin", "INDEX")
            ' The remaining five indexes each cover a single column, so each one helps only
            ' filters or sorts on that column. Every extra index also adds work to each insert the
            ' procedure below makes.
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx2", "DaEv", "INDEX")
            ' Cheptel and Departement are indexed as stored columns, so queries can seek on these
            ' values directly instead of applying LEFT to UL.
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx3", "Cheptel", "INDEX")
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx4", "Departement", "INDEX")
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx5", "MoTrait1", "INDEX")
            EnqueueCreateIndex("belterex.CL_PATHO", "CL_PATHO_idx6", "MoTrait2", "INDEX")

            ' The procedure declares 21 parameters with no defaults, so every caller must pass all
            ' of them. Worked example: @UL = '1234567890123' stores Cheptel '12345678' and
            ' Departement '12'. An @UL shorter than eight characters still inserts, because LEFT
            ' returns what is there and char(8) pads with spaces. A NULL @UL fails the insert,
            ' because UL, Cheptel and Departement are all NOT NULL.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_PATHO" & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @CodOriCol char(1)," & Environment.NewLine &
                            "       @CodRace char(2)," & Environment.NewLine &
                            "       @DaColEv int," & Environment.NewLine &
                            "       @DaEv datetime," & Environment.NewLine &
                            "       @DaNais datetime," & Environment.NewLine &
                            "       @TypeEnr char(2)," & Environment.NewLine &
                            "       @MoTrait1 varchar(7)," & Environment.NewLine &
                            "       @LibMot1 varchar(50)," & Environment.NewLine &
                            "       @MoTrait2 varchar(7)," & Environment.NewLine &
                            "       @LibMot2 varchar(50)," & Environment.NewLine &
                            "       @Comm varchar(250)," & Environment.NewLine &
                            "       @LOANTG bit," & Environment.NewLine &
                            "       @LOANTD bit," & Environment.NewLine &
                            "       @LOPOSG bit," & Environment.NewLine &
                            "       @LOPOSD bit," & Environment.NewLine &
                            "       @Nom varchar(10)," & Environment.NewLine &
                            "       @PaysBovin char(2)," & Environment.NewLine &
                            "       @PaysUL char(2)," & Environment.NewLine &
                            "       @Sect char(3)," & Environment.NewLine &
                            "       @UL char(13)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_PATHO" & Environment.NewLine &
                            "           (Bovin," & Environment.NewLine &
                            "            CodOriCol," & Environment.NewLine &
                            "            CodRace," & Environment.NewLine &
                            "            DaColEv," & Environment.NewLine &
                            "            DaEv," & Environment.NewLine &
                            "            DaNais," & Environment.NewLine &
                            "            TypeEnr," & Environment.NewLine &
                            "            MoTrait1," & Environment.NewLine &
                            "            LibMot1," & Environment.NewLine &
                            "            MoTrait2," & Environment.NewLine &
                            "            LibMot2," & Environment.NewLine &
                            "            Comm," & Environment.NewLine &
                            "            LOANTG," & Environment.NewLine &
                            "            LOANTD," & Environment.NewLine &
                            "            LOPOSG," & Environment.NewLine &
                            "            LOPOSD," & Environment.NewLine &
                            "            Nom," & Environment.NewLine &
                            "            PaysBovin," & Environment.NewLine &
                            "            PaysUL," & Environment.NewLine &
                            "            Sect," & Environment.NewLine &
                            "            UL," & Environment.NewLine &
                            "            Cheptel," & Environment.NewLine &
                            "            Departement)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@Bovin," & Environment.NewLine &
                            "            @CodOriCol," & Environment.NewLine &
                            "            @CodRace," & Environment.NewLine &
                            "            @DaColEv," & Environment.NewLine &
                            "            @DaEv," & Environment.NewLine &
                            "            @DaNais," & Environment.NewLine &
                            "            @TypeEnr," & Environment.NewLine &
                            "            @MoTrait1," & Environment.NewLine &
                            "            @LibMot1," & Environment.NewLine &
                            "            @MoTrait2," & Environment.NewLine &
                            "            @LibMot2," & Environment.NewLine &
                            "            @Comm," & Environment.NewLine &
                            "            @LOANTG," & Environment.NewLine &
                            "            @LOANTD," & Environment.NewLine &
                            "            @LOPOSG," & Environment.NewLine &
                            "            @LOPOSD," & Environment.NewLine &
                            "            @Nom," & Environment.NewLine &
                            "            @PaysBovin," & Environment.NewLine &
                            "            @PaysUL," & Environment.NewLine &
                            "            @Sect," & Environment.NewLine &
                            "            @UL," & Environment.NewLine &
                            "            LEFT(@UL, 8)," & Environment.NewLine &
                            "            LEFT(@UL, 2));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Changes two CL_MAMCLI column types in place, with no data migration. Neither statement
        ''' states NULL or NOT NULL, so each column's nullability is set again by SQL Server's
        ''' defaults and is not carried over from its old definition.
        ''' </summary>
        Private Sub Maj_CL_MAMCLI()

            ' tinyint holds 0 to 255, so any stored NuOrdMa value outside that range makes this
            ' ALTER fail with an overflow.
            Enqueue("ALTER TABLE belterex.CL_MAMCLI ALTER COLUMN NuOrdMa tinyint")
            ' CodOriCol becomes char(1), the same type as the CodOriCol column and parameter of
            ' CL_PATHO above. Any stored value longer than one character makes the ALTER fail with
            ' a truncation error.
            Enqueue("ALTER TABLE belterex.CL_MAMCLI ALTER COLUMN CodOriCol char(1)")
        End Sub
    End Class
End Namespace
