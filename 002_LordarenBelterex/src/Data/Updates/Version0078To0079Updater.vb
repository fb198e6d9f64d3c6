Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Contient la mise à jour de la version 78 à 79.
    ''' </summary>
    Friend NotInheritable Class Version0078To0079Updater

        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so the updater can be built with New alone. It hands the base class
        ''' the object returned by BelterexDataWorker.NewInstance and a new BelterexDataChecker, so
        ''' each updater object gets its own checker. The constructor only configures the base
        ''' class. The SQL for this step is supplied separately by the FillSqlCommands override
        ''' below, which queues its statements through the base class's Enqueue methods. Because the
        ''' class is Friend and NotInheritable, it can only be instantiated inside this assembly and
        ''' cannot be subclassed.
        ''' </summary>
        Public Sub New()

            ' The last two arguments are the source and target schema versions, 78 and 79.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 78, 79)

        End Sub

        ''' <inheritdoc />
        Protected Overrides Sub FillSqlCommands()

            ' The procedure and table are rebuilt together, with the procedure dropped first
            ' because it writes to the table. After the CREATE TABLE below, the table is new and
            ' empty; no step carries earlier rows across.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_RVG_PALMARES", True)
            ' Dropping the table also drops its RVG_PALMARES_pk constraint, and that name must be
            ' free before the CREATE TABLE below reuses it, because SQL Server constraint names
            ' are unique within a schema. Both drop calls pass True. The statements are enqueued
            ' in this order: procedure drop, table drop, CREATE TABLE, CREATE PROCEDURE. In the
            ' recreated procedure, @dnais and @dentree are converted with style 102 but neither is
            ' set to NULL when blank. A NULL for either reaches a NOT NULL column and the insert
            ' fails. @dsortie_crit arrives as a datetime and is stored without conversion.
            Me.EnqueueDropTable("belterex.RVG_PALMARES", True)

            ' Same layout and key as CL_PALMARES in the 76-to-77 step. There is one row per
            ' (vCOPAIP, vnumero), a duplicate raises an error because IGNORE_DUP_KEY is OFF, and
            ' key comparisons are case-insensitive under French_CI_AS. The table is placed on the
            ' BELTEREX filegroup.
            Me.EnqueueWithInfo("CREATE TABLE belterex.RVG_PALMARES (" & System.Environment.NewLine &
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
                               "  CONSTRAINT RVG_PALMARES_pk PRIMARY KEY CLUSTERED (vCOPAIP, vnumero)" & System.Environment.NewLine &
                               "    WITH (" & System.Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
                               ")" & System.Environment.NewLine &
                               "ON BELTEREX")

            ' Mirrors the CL_PALMARES insert procedure but writes to RVG_PALMARES. Dates are
            ' yyyy.mm.dd text (style 102, ten characters), and only @dsortie becomes NULL when
            ' blank. This version has no placeholder for a NULL nom, rue, cp or commune, so such a
            ' call fails on the NOT NULL columns; the 79-to-80 step alters the procedure to
            ' substitute them. Cheptel is the first 8 characters of @UL, so a 13-character UL
            ' '1234567890123' yields '12345678'.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_PALMARES" & System.Environment.NewLine &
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
                               "     INSERT INTO belterex.RVG_PALMARES" & System.Environment.NewLine &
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
