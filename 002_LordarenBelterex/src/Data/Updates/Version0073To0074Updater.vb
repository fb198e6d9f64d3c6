Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Schema step 73 to 74: creates ROCBC, ROCBL and CL_PALMARES, each with its own loading
    ''' procedure.
    ''' </summary>
    Friend NotInheritable Class Version0073To0074Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments and passes the base class four values: whatever
        ''' BelterexDataWorker.NewInstance() returns, a BelterexDataChecker created here, and the
        ''' from and to versions. Both objects are obtained once for each updater, when it is
        ''' constructed. Because the class is Friend and NotInheritable, it can be created only from
        ''' inside this assembly, and no subclass can override FillSqlCommands to change the twelve
        ''' commands it queues.
        ''' </summary>
        Public Sub New()
            ' The 73 and 74 match the versions in the class name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 73, 74)
        End Sub

        ''' <summary>
        ''' Each Create_ method drops and recreates its table, so running this step again empties
        ''' all three.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The three calls queue twelve commands, four from each method, in a fixed order: for
            ' each table, its procedure is dropped, then the table is dropped, then the table is
            ' created, then its procedure is created. All of ROCBC's commands come before ROCBL's,
            ' and ROCBL's come before CL_PALMARES's. None of the three tables references another
            ' in the DDL shown. Reordering these calls therefore changes only the queue order, not
            ' which objects exist once every command has succeeded.
            Me.Create_ROCBC()
            ' ROCBL repeats ROCBC's CpCheptel, Cheptel and Annee with the same types and
            ' collation, and its key extends them with CpBelier and Belier. One ROCBC row for a
            ' herd and year may therefore correspond to many ROCBL rows, one per ram. No foreign
            ' key ties the two tables, so a ROCBL row can be loaded for a herd and year that ROCBC
            ' lacks, and the order in which the two procedures are later called does not matter to
            ' the database.
            Me.Create_ROCBL()
            ' CL_PALMARES shares no key with the two earlier tables. Its only herd column,
            ' Cheptel, is computed inside its procedure from @UL rather than passed in, and its
            ' key is the animal number alone. Nothing queued before this call is needed by it; it
            ' comes last only in queue order.
            Me.Create_CL_PALMARES()
        End Sub

        ''' <summary>
        ''' Queues four commands in dependency order: drop the procedure, drop the table, create the
        ''' table, then create the procedure that inserts into it. Because the columns use
        ''' French_CI_AS, key comparison ignores case, so a load with CpCheptel 'ab' after one with
        ''' 'AB' for the same Cheptel and Annee is a duplicate. Trailing spaces are also ignored in
        ''' the comparison, and char columns pad short input, so a 7-character Cheptel is stored
        ''' with one trailing space. Text longer than a parameter's declared width is cut to fit on
        ''' the call, so two 9-character Cheptel values that share their first 8 characters collide
        ''' on the key.
        ''' </summary>
        Private Sub Create_ROCBC()
            ' CREATE PROCEDURE fails when a procedure of that name already exists, so this drop
            ' must be queued before the creation at the end of this method. Each of the six drop
            ' calls in this class passes True as its second argument. Dropping the procedure
            ' before the table also means that, if a later command fails, no procedure is left
            ' pointing at a table that is gone.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_VS_ROCBC", True)
            ' Any existing rows are discarded; the table can only be refilled through the
            ' procedure created below.
            Me.EnqueueDropTable("belterex.ROCBC", True)
            ' One row per herd and year, so a second load for the same CpCheptel, Cheptel and
            ' Annee fails on the key. NbBeli is tinyint, 0 to 255. ON BELTEREX places the table in
            ' that filegroup, which must exist in the database.
            Me.EnqueueWithInfo("CREATE TABLE belterex.ROCBC (" & Environment.NewLine &
                               "  CpCheptel char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Annee char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  TyProd char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  NbBeli tinyint NOT NULL," & Environment.NewLine &
                               "  EstAuCP bit NOT NULL," & Environment.NewLine &
                               "  CONSTRAINT ROCBC_pk PRIMARY KEY CLUSTERED (CpCheptel, Cheptel, Annee)" & Environment.NewLine &
                               "    WITH (" & Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON BELTEREX")
            ' A NULL @NbBeli is stored as 0 because the column is NOT NULL. A NULL in any other
            ' parameter fails the insert. A value above 255 is rejected on conversion to tinyint.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_ROCBC" & Environment.NewLine &
                               "       @CpCheptel char(2)," & Environment.NewLine &
                               "       @Cheptel char(8)," & Environment.NewLine &
                               "       @Annee char(4)," & Environment.NewLine &
                               "       @TyProd char(1)," & Environment.NewLine &
                               "       @NbBeli tinyint," & Environment.NewLine &
                               "       @EstAuCP bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "                IF (@NbBeli IS NULL) SET @NbBeli=0;" & Environment.NewLine & Environment.NewLine &
                               "     INSERT INTO belterex.ROCBC" & Environment.NewLine &
                               "         (CpCheptel," & Environment.NewLine &
                               "          Cheptel," & Environment.NewLine &
                               "          Annee," & Environment.NewLine &
                               "          TyProd," & Environment.NewLine &
                               "          NbBeli," & Environment.NewLine &
                               "          EstAuCP)" & Environment.NewLine &
                               "     VALUES" & Environment.NewLine &
                               "         (@CpCheptel," & Environment.NewLine &
                               "          @Cheptel," & Environment.NewLine &
                               "          @Annee," & Environment.NewLine &
                               "          @TyProd," & Environment.NewLine &
                               "          @NbBeli," & Environment.NewLine &
                               "          @EstAuCP);" & Environment.NewLine & Environment.NewLine &
                               "END")
        End Sub

        Private Sub Create_ROCBL()
            ' Dropped first for the same reason as in Create_ROCBC: the CREATE PROCEDURE queued
            ' last in this method would fail if the procedure survived from an earlier run.
            ' Because the drop comes before the table drop, a failure part way through leaves no
            ' procedure behind whose table has already been removed.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_VS_ROCBL", True)
            ' Any existing rows are discarded, as for ROCBC.
            Me.EnqueueDropTable("belterex.ROCBL", True)
            ' Keyed on herd, year and ram, so each ram appears once per herd and year. COAL1B and
            ' COAL2B are the only columns that accept NULL. Like ROCBC, the table goes in the
            ' BELTEREX filegroup.
            Me.EnqueueWithInfo("CREATE TABLE belterex.ROCBL (" & Environment.NewLine &
                               "  CpCheptel char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Annee char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  CpBelier char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Belier varchar(14) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  TDNotif datetime NOT NULL," & Environment.NewLine &
                               "  ModeNotif char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  CORAOV char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  COAL1B varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  COAL2B varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  CONSTRAINT ROCBL_pk PRIMARY KEY CLUSTERED (CpCheptel, Cheptel, Annee, CpBelier, Belier)" & Environment.NewLine &
                               "    WITH (" & Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON BELTEREX")
            ' @TDNotif arrives as text and is converted with style 102, so it must read
            ' yyyy.mm.dd. A NULL or unreadable value fails the insert because TDNotif is NOT NULL.
            ' No default is applied here, so every other NOT NULL parameter must also be supplied.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_ROCBL" & Environment.NewLine &
                               "       @CpCheptel char(2)," & Environment.NewLine &
                               "       @Cheptel char(8)," & Environment.NewLine &
                               "       @Annee char(4)," & Environment.NewLine &
                               "       @CpBelier char(2)," & Environment.NewLine &
                               "       @Belier varchar(14)," & Environment.NewLine &
                               "       @TDNotif varchar(10)," & Environment.NewLine &
                               "       @ModeNotif char(1)," & Environment.NewLine &
                               "       @CORAOV char(3)," & Environment.NewLine &
                               "       @COAL1B varchar(3)," & Environment.NewLine &
                               "       @COAL2B varchar(3)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     INSERT INTO belterex.ROCBL" & Environment.NewLine &
                               "         (CpCheptel," & Environment.NewLine &
                               "          Cheptel," & Environment.NewLine &
                               "          Annee," & Environment.NewLine &
                               "          CpBelier," & Environment.NewLine &
                               "          Belier," & Environment.NewLine &
                               "          TDNotif," & Environment.NewLine &
                               "          ModeNotif," & Environment.NewLine &
                               "          CORAOV," & Environment.NewLine &
                               "          COAL1B," & Environment.NewLine &
                               "          COAL2B)" & Environment.NewLine &
                               "     VALUES" & Environment.NewLine &
                               "         (@CpCheptel," & Environment.NewLine &
                               "          @Cheptel," & Environment.NewLine &
                               "          @Annee," & Environment.NewLine &
                               "          @CpBelier," & Environment.NewLine &
                               "          @Belier," & Environment.NewLine &
                               "          CONVERT(datetime, @TDNotif, 102)," & Environment.NewLine &
                               "          @ModeNotif," & Environment.NewLine &
                               "          @CORAOV," & Environment.NewLine &
                               "          @COAL1B," & Environment.NewLine &
                               "          @COAL2B);" & Environment.NewLine & Environment.NewLine &
                               "END")
        End Sub

        Private Sub Create_CL_PALMARES()
            ' This procedure's name uses V_ where the other two use VS_, and callers must use it
            ' exactly as written here. It is dropped before its table for the same reason as in
            ' Create_ROCBC, so that the CREATE PROCEDURE queued at the end of this method does not
            ' find an existing procedure of that name.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_PALMARES", True)
            ' Any existing rows are discarded, as for the two tables above.
            Me.EnqueueDropTable("belterex.CL_PALMARES", True)
            ' The key is vnumero alone, so an animal appears at most once whatever its herd, and
            ' loading it a second time fails. Unlike the two tables above, this one is placed ON
            ' [PRIMARY].
            Me.EnqueueWithInfo("CREATE TABLE belterex.CL_PALMARES (" & Environment.NewLine &
                               "  UL varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Civ varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  nom varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  rue varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  cp varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  commune varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  Naisseur char(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  vnumero varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  vnom varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  race char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  dnais datetime NOT NULL," & Environment.NewLine &
                               "  NomPere varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  DuLact smallint NOT NULL," & Environment.NewLine &
                               "  nblact tinyint NOT NULL," & Environment.NewLine &
                               "  laittotal int NOT NULL," & Environment.NewLine &
                               "  mgtotal decimal(10, 2) NOT NULL," & Environment.NewLine &
                               "  mptotal decimal(10, 2) NOT NULL," & Environment.NewLine &
                               "  mu decimal(10, 1) NOT NULL," & Environment.NewLine &
                               "  dsortie datetime NULL," & Environment.NewLine &
                               "  dentree datetime NOT NULL," & Environment.NewLine &
                               "  dsortie_crit datetime NULL," & Environment.NewLine &
                               "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  CONSTRAINT CL_PALMARES_pk PRIMARY KEY CLUSTERED (vnumero)" & Environment.NewLine &
                               "    WITH (" & Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [PRIMARY]")
            ' @dnais, @dsortie and @dentree arrive as yyyy.mm.dd text for style 102, while
            ' @dsortie_crit is already a datetime. A blank @dsortie is set to NULL before
            ' conversion, because SQL Server turns '' into 1900-01-01. @dentree gets no such step
            ' and is NOT NULL, so it must hold a real date. Cheptel is not a parameter: it is the
            ' first 8 characters of @UL, so a 13-character UL gives its leading 8.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_PALMARES" & Environment.NewLine &
                               "       @UL varchar(13)," & Environment.NewLine &
                               "       @Civ varchar(4)," & Environment.NewLine &
                               "       @nom varchar(30)," & Environment.NewLine &
                               "       @rue varchar(30)," & Environment.NewLine &
                               "       @cp varchar(5)," & Environment.NewLine &
                               "       @commune varchar(30)," & Environment.NewLine &
                               "       @Naisseur char(8)," & Environment.NewLine &
                               "       @vnumero varchar(12)," & Environment.NewLine &
                               "       @vnom varchar(10)," & Environment.NewLine &
                               "       @race char(2)," & Environment.NewLine &
                               "       @dnais varchar(10)," & Environment.NewLine &
                               "       @NomPere varchar(10)," & Environment.NewLine &
                               "       @DuLact smallint," & Environment.NewLine &
                               "       @nblact tinyint," & Environment.NewLine &
                               "       @laittotal int," & Environment.NewLine &
                               "       @mgtotal decimal(10, 2)," & Environment.NewLine &
                               "       @mptotal decimal(10, 2)," & Environment.NewLine &
                               "       @mu decimal(10, 1)," & Environment.NewLine &
                               "       @dsortie varchar(10)," & Environment.NewLine &
                               "       @dentree varchar(10)," & Environment.NewLine &
                               "       @dsortie_crit datetime" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     IF (RTRIM(LTRIM(@dsortie))='') SET @dsortie=NULL;" & Environment.NewLine & Environment.NewLine &
                               "     INSERT INTO belterex.CL_PALMARES" & Environment.NewLine &
                               "           (UL," & Environment.NewLine &
                               "            Civ," & Environment.NewLine &
                               "            nom," & Environment.NewLine &
                               "            rue," & Environment.NewLine &
                               "            cp," & Environment.NewLine &
                               "            commune," & Environment.NewLine &
                               "            Naisseur," & Environment.NewLine &
                               "            vnumero," & Environment.NewLine &
                               "            vnom," & Environment.NewLine &
                               "            race," & Environment.NewLine &
                               "            dnais," & Environment.NewLine &
                               "            NomPere," & Environment.NewLine &
                               "            DuLact," & Environment.NewLine &
                               "            nblact," & Environment.NewLine &
                               "            laittotal," & Environment.NewLine &
                               "            mgtotal," & Environment.NewLine &
                               "            mptotal," & Environment.NewLine &
                               "            mu," & Environment.NewLine &
                               "            dsortie," & Environment.NewLine &
                               "            dentree," & Environment.NewLine &
                               "            dsortie_crit," & Environment.NewLine &
                               "            Cheptel)" & Environment.NewLine &
                               "     VALUES" & Environment.NewLine &
                               "           (@UL," & Environment.NewLine &
                               "            @Civ," & Environment.NewLine &
                               "            @nom," & Environment.NewLine &
                               "            @rue," & Environment.NewLine &
                               "            @cp," & Environment.NewLine &
                               "            @commune," & Environment.NewLine &
                               "            LEFT(@Naisseur, 8)," & Environment.NewLine &
                               "            @vnumero," & Environment.NewLine &
                               "            @vnom," & Environment.NewLine &
                               "            @race," & Environment.NewLine &
                               "            CONVERT(datetime, @dnais, 102)," & Environment.NewLine &
                               "            @NomPere," & Environment.NewLine &
                               "            @DuLact," & Environment.NewLine &
                               "            @nblact," & Environment.NewLine &
                               "            @laittotal," & Environment.NewLine &
                               "            @mgtotal," & Environment.NewLine &
                               "            @mptotal," & Environment.NewLine &
                               "            @mu," & Environment.NewLine &
                               "            CONVERT(datetime, @dsortie, 102)," & Environment.NewLine &
                               "            CONVERT(datetime, @dentree, 102)," & Environment.NewLine &
                               "            @dsortie_crit," & Environment.NewLine &
                               "            LEFT(@UL, 8));" & Environment.NewLine & Environment.NewLine &
                               "END")
        End Sub

    End Class

End Namespace
