' Rebuilds the belterex.CL_PALMARES table and its insert procedure when moving from version 76 to
' 77. FillSqlCommands queues its statements in a fixed order. It empties the table, drops the
' procedure and then the table, and creates the table again. Last comes a procedure that inserts
' one row into it. Because the table is emptied and dropped before it is recreated, none of its
' earlier rows survive this update. The constructor gives the base updater everything it works
' with: a data worker, a checker and the two version numbers.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Contient la mise à jour de la version 76 à 77.
    ''' </summary>
    Friend NotInheritable Class Version0076To0077Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()

            ' Passes a new worker from BelterexDataWorker.NewInstance and a new
            ' BelterexDataChecker to the base updater, together with 76 and 77, the same pair the
            ' class summary names.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 76, 77)

        End Sub

        ''' <inheritdoc />
        Protected Overrides Sub FillSqlCommands()

            ' TRUNCATE has no existence check, so this step relies on belterex.CL_PALMARES being
            ' present at version 76, and fails otherwise.
            Me.Enqueue("TRUNCATE TABLE belterex.CL_PALMARES;")

            ' The procedure is dropped first, then the table. With both gone, the CREATE TABLE and
            ' CREATE PROCEDURE below can reuse the same names without a conflict. The TRUNCATE
            ' above has already removed the rows, so this pair of drops only removes the objects.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_PALMARES", False)
            ' Without this drop the CREATE TABLE that follows would fail, because an object named
            ' belterex.CL_PALMARES would still exist.
            Me.EnqueueDropTable("belterex.CL_PALMARES", False)

            ' Holds one row per animal. The clustered key (vCOPAIP, vnumero) rejects a second
            ' insert for the same animal with an error, because IGNORE_DUP_KEY is OFF. Under
            ' French_CI_AS, keys that differ only in letter case count as the same key. nom, rue,
            ' cp and commune are NOT NULL, and the procedure below passes them through unchanged,
            ' so a NULL for any of them fails the insert. The table goes on the BELTEREX filegroup,
            ' which must already exist.
            Me.EnqueueWithInfo("CREATE TABLE belterex.CL_PALMARES (" & System.Environment.NewLine &
                               "  UL varchar(13) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  Civ varchar(4) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                               "  nom varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  rue varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  cp varchar(5) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  commune varchar(30) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  Naisseur char(8) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                               "  vCOPAIP char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  vnumero varchar(12) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  vnom varchar(10) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                               "  race char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  dnais datetime NOT NULL," & System.Environment.NewLine &
                               "  NomPere varchar(10) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                               "  DuLact smallint NOT NULL," & System.Environment.NewLine &
                               "  nblact tinyint NOT NULL," & System.Environment.NewLine &
                               "  laittotal int NOT NULL," & System.Environment.NewLine &
                               "  mgtotal decimal(10, 2) NOT NULL," & System.Environment.NewLine &
                               "  mptotal decimal(10, 2) NOT NULL," & System.Environment.NewLine &
                               "  mu decimal(10, 1) NOT NULL," & System.Environment.NewLine &
                               "  dsortie datetime NULL," & System.Environment.NewLine &
                               "  dentree datetime NOT NULL," & System.Environment.NewLine &
                               "  dsortie_crit datetime NULL," & System.Environment.NewLine &
                               "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  CONSTRAINT CL_PALMARES_pk PRIMARY KEY CLUSTERED (vCOPAIP, vnumero)" & System.Environment.NewLine &
                               "    WITH (" & System.Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
                               ")" & System.Environment.NewLine &
                               "ON BELTEREX")

            ' Takes every column except Cheptel as a parameter. Cheptel is the first eight
            ' characters of @UL, so a 13-character UL gives its 8-character prefix. dnais, dsortie
            ' and dentree arrive as varchar(10) text and go through CONVERT style 102, which reads
            ' yyyy.mm.dd; '2001.02.03' (ten characters, the full width) becomes midnight of that
            ' day. Only @dsortie is set to NULL when it is empty or all spaces, which fits its
            ' nullable column. dnais and dentree have NOT NULL columns, so a NULL there fails the
            ' insert. @mu is decimal(10, 1), so 12.34 is stored as 12.3.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_PALMARES" & System.Environment.NewLine &
                               "       @UL varchar(13)," & System.Environment.NewLine &
                               "       @Civ varchar(4)," & System.Environment.NewLine &
                               "       @nom varchar(30)," & System.Environment.NewLine &
                               "       @rue varchar(30)," & System.Environment.NewLine &
                               "       @cp varchar(5)," & System.Environment.NewLine &
                               "       @commune varchar(30)," & System.Environment.NewLine &
                               "       @Naisseur char(8)," & System.Environment.NewLine &
                               "       @vCOPAIP varchar(2)," & System.Environment.NewLine &
                               "       @vnumero varchar(12)," & System.Environment.NewLine &
                               "       @vnom varchar(10)," & System.Environment.NewLine &
                               "       @race char(2)," & System.Environment.NewLine &
                               "       @dnais varchar(10)," & System.Environment.NewLine &
                               "       @NomPere varchar(10)," & System.Environment.NewLine &
                               "       @DuLact smallint," & System.Environment.NewLine &
                               "       @nblact tinyint," & System.Environment.NewLine &
                               "       @laittotal int," & System.Environment.NewLine &
                               "       @mgtotal decimal(10, 2)," & System.Environment.NewLine &
                               "       @mptotal decimal(10, 2)," & System.Environment.NewLine &
                               "       @mu decimal(10, 1)," & System.Environment.NewLine &
                               "       @dsortie varchar(10)," & System.Environment.NewLine &
                               "       @dentree varchar(10)," & System.Environment.NewLine &
                               "       @dsortie_crit datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (RTRIM(LTRIM(@dsortie))='') SET @dsortie=NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     INSERT INTO belterex.CL_PALMARES" & System.Environment.NewLine &
                               "           (UL," & System.Environment.NewLine &
                               "            Civ," & System.Environment.NewLine &
                               "            nom," & System.Environment.NewLine &
                               "            rue," & System.Environment.NewLine &
                               "            cp," & System.Environment.NewLine &
                               "            commune," & System.Environment.NewLine &
                               "            Naisseur," & System.Environment.NewLine &
                               "            vCOPAIP," & System.Environment.NewLine &
                               "            vnumero," & System.Environment.NewLine &
                               "            vnom," & System.Environment.NewLine &
                               "            race," & System.Environment.NewLine &
                               "            dnais," & System.Environment.NewLine &
                               "            NomPere," & System.Environment.NewLine &
                               "            DuLact," & System.Environment.NewLine &
                               "            nblact," & System.Environment.NewLine &
                               "            laittotal," & System.Environment.NewLine &
                               "            mgtotal," & System.Environment.NewLine &
                               "            mptotal," & System.Environment.NewLine &
                               "            mu," & System.Environment.NewLine &
                               "            dsortie," & System.Environment.NewLine &
                               "            dentree," & System.Environment.NewLine &
                               "            dsortie_crit," & System.Environment.NewLine &
                               "            Cheptel)" & System.Environment.NewLine &
                               "     VALUES" & System.Environment.NewLine &
                               "           (@UL," & System.Environment.NewLine &
                               "            @Civ," & System.Environment.NewLine &
                               "            @nom," & System.Environment.NewLine &
                               "            @rue," & System.Environment.NewLine &
                               "            @cp," & System.Environment.NewLine &
                               "            @commune," & System.Environment.NewLine &
                               "            LEFT(@Naisseur, 8)," & System.Environment.NewLine &
                               "            @vCOPAIP," & System.Environment.NewLine &
                               "            @vnumero," & System.Environment.NewLine &
                               "            @vnom," & System.Environment.NewLine &
                               "            @race," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dnais, 102)," & System.Environment.NewLine &
                               "            @NomPere," & System.Environment.NewLine &
                               "            @DuLact," & System.Environment.NewLine &
                               "            @nblact," & System.Environment.NewLine &
                               "            @laittotal," & System.Environment.NewLine &
                               "            @mgtotal," & System.Environment.NewLine &
                               "            @mptotal," & System.Environment.NewLine &
                               "            @mu," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dsortie, 102)," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dentree, 102)," & System.Environment.NewLine &
                               "            @dsortie_crit," & System.Environment.NewLine &
                               "            LEFT(@UL, 8));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        End Sub

    End Class

End Namespace
