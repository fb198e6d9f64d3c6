' Moves the belterex schema to its next version through a list of SQL Server commands built in
' FillSqlCommands. It adds a mandatory DtNaissance column to CL_LACT and changes that table's
' insert procedure to fill it. It then drops five old procedures, creates the CL_OBSV table with
' its key and indexes, adds an insert procedure and three lookup procedures for it, and finally
' drops the OBS table. The commands depend on each other in order: the column must exist before it
' is filled and made NOT NULL, and CL_OBSV must exist before its key, indexes and procedures are
' created.
Imports GallaTor.Data

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Updater for one schema step; its only behaviour is the constructor arguments and the list of
    ''' commands added in FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0026To0027Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Hands the base updater a new data worker, a new data checker and the integers 26 and 27;
        ''' no other state is kept in this class.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 26, 27)
        End Sub

        ''' <summary>
        ''' Adds every command for this step in one fixed order. Later commands refer to objects
        ''' created by earlier ones, so moving a call can make a command fail against a missing
        ''' column, table or procedure.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The column is added as nullable first, because existing rows have no value for it
            ' and a NOT NULL column could not be added directly.
            Enqueue("ALTER TABLE belterex.CL_LACT ADD DtNaissance datetime NULL;")
            ' With no WHERE clause, every existing row gets the same fixed date, so no NULL is
            ' left when the next command makes the column NOT NULL. The literal is parsed under
            ' the server's date settings.
            Enqueue("UPDATE belterex.CL_LACT SET DtNaissance='01/01/1950 00:00:00';")
            ' Succeeds only because the UPDATE above left no NULL in the column; placing it
            ' earlier would make this ALTER fail on any table that already holds rows.
            Enqueue("ALTER TABLE belterex.CL_LACT ALTER COLUMN DtNaissance datetime NOT NULL;")

            ' Redefines the CL_LACT insert procedure so that new rows also supply DtNaissance,
            ' which is now NOT NULL. The new @DaNais text is converted with style 102, which reads
            ' yyyy.mm.dd (for example '2021.04.30'). A NULL @DaNais converts to NULL and the
            ' insert is rejected. Cheptel is not a parameter; it is taken from the first 8
            ' characters of @UL, so a 13-character UL such as 'ABCDEFGH12345' stores 'ABCDEFGH'.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_LACT" & Environment.NewLine &
                       "       @Bovin varchar(12)," & Environment.NewLine &
                       "       @CaNoQu varchar(1)," & Environment.NewLine &
                       "       @DaTaDe varchar(10)," & Environment.NewLine &
                       "       @DaTariss1 varchar(10)," & Environment.NewLine &
                       "       @DuLact smallint," & Environment.NewLine &
                       "       @LA305L int," & Environment.NewLine &
                       "       @LaToLa int," & Environment.NewLine &
                       "       @MG305L int," & Environment.NewLine &
                       "       @MGToLa int," & Environment.NewLine &
                       "       @MP305L int," & Environment.NewLine &
                       "       @MPToLa int," & Environment.NewLine &
                       "       @MSU305 int," & Environment.NewLine &
                       "       @MSUToLa int," & Environment.NewLine &
                       "       @NomBovi varchar(10)," & Environment.NewLine &
                       "       @NomPere varchar(10)," & Environment.NewLine &
                       "       @NuLact smallint," & Environment.NewLine &
                       "       @Race varchar(2)," & Environment.NewLine &
                       "       @TB305L smallint," & Environment.NewLine &
                       "       @TBTOLA smallint," & Environment.NewLine &
                       "       @TP305L smallint," & Environment.NewLine &
                       "       @TPToLa smallint," & Environment.NewLine &
                       "       @TyQuLa varchar(2)," & Environment.NewLine &
                       "       @UL varchar(13)," & Environment.NewLine &
                       "       @Velage varchar(10)," & Environment.NewLine &
                       "       @DaNais varchar(10)," & Environment.NewLine &
                       "       @Departement varchar(2)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     INSERT INTO belterex.CL_LACT" & Environment.NewLine &
                       "           (Bovin," & Environment.NewLine &
                       "            CaNoQu," & Environment.NewLine &
                       "            DaTaDe," & Environment.NewLine &
                       "            DaTariss1," & Environment.NewLine &
                       "            DuLact," & Environment.NewLine &
                       "            LA305L," & Environment.NewLine &
                       "            LaToLa," & Environment.NewLine &
                       "            MG305L," & Environment.NewLine &
                       "            MGToLa," & Environment.NewLine &
                       "            MP305L," & Environment.NewLine &
                       "            MPToLa," & Environment.NewLine &
                       "            MSU305," & Environment.NewLine &
                       "            MSUToLa," & Environment.NewLine &
                       "            NomBovi," & Environment.NewLine &
                       "            NomPere," & Environment.NewLine &
                       "            NuLact," & Environment.NewLine &
                       "            Race," & Environment.NewLine &
                       "            TB305L," & Environment.NewLine &
                       "            TBTOLA," & Environment.NewLine &
                       "            TP305L," & Environment.NewLine &
                       "            TPToLa," & Environment.NewLine &
                       "            TyQuLa," & Environment.NewLine &
                       "            UL," & Environment.NewLine &
                       "            Velage," & Environment.NewLine &
                       "            DtNaissance," & Environment.NewLine &
                       "            Cheptel," & Environment.NewLine &
                       "            Departement)" & Environment.NewLine &
                       "     VALUES" & Environment.NewLine &
                       "           (@Bovin," & Environment.NewLine &
                       "            @CaNoQu," & Environment.NewLine &
                       "            CONVERT(datetime, @DaTaDe, 102)," & Environment.NewLine &
                       "            CONVERT(datetime, @DaTariss1, 102)," & Environment.NewLine &
                       "            @DuLact," & Environment.NewLine &
                       "            @LA305L," & Environment.NewLine &
                       "            @LaToLa," & Environment.NewLine &
                       "            @MG305L," & Environment.NewLine &
                       "            @MGToLa," & Environment.NewLine &
                       "            @MP305L," & Environment.NewLine &
                       "            @MPToLa," & Environment.NewLine &
                       "            @MSU305," & Environment.NewLine &
                       "            @MSUToLa," & Environment.NewLine &
                       "            @NomBovi," & Environment.NewLine &
                       "            @NomPere," & Environment.NewLine &
                       "            @NuLact," & Environment.NewLine &
                       "            @Race," & Environment.NewLine &
                       "            @TB305L," & Environment.NewLine &
                       "            @TBTOLA," & Environment.NewLine &
                       "            @TP305L," & Environment.NewLine &
                       "            @TPToLa," & Environment.NewLine &
                       "            @TyQuLa," & Environment.NewLine &
                       "            @UL," & Environment.NewLine &
                       "            CONVERT(datetime, @Velage, 102)," & Environment.NewLine &
                       "            CONVERT(datetime, @DaNais, 102)," & Environment.NewLine &
                       "            LEFT(@UL, 8)," & Environment.NewLine &
                       "            @Departement);" & Environment.NewLine & Environment.NewLine &
                       "END")

            ' These five procedures are dropped before the OBS table is removed at the end, and
            ' before their CL_OBSV counterparts are created. The meaning of the True flag belongs
            ' to the base class.
            EnqueueDropProcedure("belterex.sp_SPTBBE_V_OBS67", True)
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_OBS67", True)
            EnqueueDropProcedure("belterex.sp_get_OBS", True)
            EnqueueDropProcedure("belterex.sp_getcol_OBS_bovin", True)
            EnqueueDropProcedure("belterex.sp_getcol_OBS_lactation", True)

            ' The new observation table is placed on the BELTEREX filegroup. Bovin, EtFeOb,
            ' NuLact, UL, Race, Cheptel and Departement are NOT NULL, so the insert procedure
            ' fails if any of them receives NULL. All measurement columns accept NULL.
            EnqueueWithInfo("CREATE TABLE belterex.CL_OBSV (" & Environment.NewLine &
                       "  [DaPaUL] datetime NOT NULL," & Environment.NewLine &
                       "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                       "  [CaAbTx] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                       "  [EtFeOb] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                       "  [NuLact] smallint NOT NULL," & Environment.NewLine &
                       "  [Lai24H] smallint NULL," & Environment.NewLine &
                       "  [TB] smallint NULL," & Environment.NewLine &
                       "  [TP] smallint NULL," & Environment.NewLine &
                       "  [TA] smallint NULL," & Environment.NewLine &
                       "  [Cellule] smallint NULL," & Environment.NewLine &
                       "  [Uree] smallint NULL," & Environment.NewLine &
                       "  [DaAnEc] datetime NULL," & Environment.NewLine &
                       "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                       "  [Race] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                       "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                       "  [Departement] char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                       ")" & Environment.NewLine &
                       "ON [BELTEREX]")
            ' The primary key is DaPaUL, Bovin and UL. A second insert with the same date, animal
            ' and UL is rejected, even if NuLact differs.
            EnqueueCreatePrimaryKey("belterex.CL_OBSV", "CL_OBSV_pk", "[DaPaUL], [Bovin], [UL]", "BELTEREX")
            ' Three secondary indexes follow: one on CaAbTx, one on Cheptel with Departement, and
            ' one on NuLact. The lookup procedures below filter on Bovin and NuLact, and Bovin is
            ' covered only through the primary key.
            EnqueueCreateIndex("belterex.CL_OBSV", "CL_OBSV_idx", "[CaAbTx]", "INDEX")
            EnqueueCreateIndex("belterex.CL_OBSV", "CL_OBSV_idx2", "[Cheptel], [Departement]", "INDEX")
            EnqueueCreateIndex("belterex.CL_OBSV", "CL_OBSV_idx3", "[NuLact]", "INDEX")

            ' Inserts one observation. @DaPaUL arrives as text and is converted with style 102
            ' (yyyy.mm.dd), while @DaAnEc is already a datetime and is stored as given. Trailing
            ' spaces are removed from Bovin before storage, so a padded value matches its trimmed
            ' form in later key checks. Cheptel is derived as the first 8 characters of @UL, as in
            ' the CL_LACT procedure. If UL is shorter than 8 characters, the whole value is padded
            ' into the char(8) column.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_OBSV" & Environment.NewLine &
                       "       @DaPaUL varchar(10)," & Environment.NewLine &
                       "       @Bovin varchar(12)," & Environment.NewLine &
                       "       @CaAbTx char(1)," & Environment.NewLine &
                       "       @EtFeOb char(1)," & Environment.NewLine &
                       "       @NuLact smallint," & Environment.NewLine &
                       "       @Lai24H smallint," & Environment.NewLine &
                       "       @TB smallint," & Environment.NewLine &
                       "       @TP smallint," & Environment.NewLine &
                       "       @TA smallint," & Environment.NewLine &
                       "       @Cellule smallint," & Environment.NewLine &
                       "       @Uree smallint," & Environment.NewLine &
                       "       @DaAnEc datetime," & Environment.NewLine &
                       "       @UL char(13)," & Environment.NewLine &
                       "       @Race char(2)," & Environment.NewLine &
                       "       @Departement varchar(2)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     INSERT INTO belterex.CL_OBSV" & Environment.NewLine &
                       "           (DaPaUL," & Environment.NewLine &
                       "            Bovin," & Environment.NewLine &
                       "            CaAbTx," & Environment.NewLine &
                       "            EtFeOb," & Environment.NewLine &
                       "            NuLact," & Environment.NewLine &
                       "            Lai24H," & Environment.NewLine &
                       "            TB," & Environment.NewLine &
                       "            TP," & Environment.NewLine &
                       "            TA," & Environment.NewLine &
                       "            Cellule," & Environment.NewLine &
                       "            Uree," & Environment.NewLine &
                       "            DaAnEc," & Environment.NewLine &
                       "            UL," & Environment.NewLine &
                       "            Race," & Environment.NewLine &
                       "            Cheptel," & Environment.NewLine &
                       "            Departement)" & Environment.NewLine &
                       "     VALUES" & Environment.NewLine &
                       "           (CONVERT(datetime, @DaPaUL, 102)," & Environment.NewLine &
                       "            RTRIM(@Bovin)," & Environment.NewLine &
                       "            @CaAbTx," & Environment.NewLine &
                       "            @EtFeOb," & Environment.NewLine &
                       "            @NuLact," & Environment.NewLine &
                       "            @Lai24H," & Environment.NewLine &
                       "            @TB," & Environment.NewLine &
                       "            @TP," & Environment.NewLine &
                       "            @TA," & Environment.NewLine &
                       "            @Cellule," & Environment.NewLine &
                       "            @Uree," & Environment.NewLine &
                       "            @DaAnEc," & Environment.NewLine &
                       "            @UL," & Environment.NewLine &
                       "            @Race," & Environment.NewLine &
                       "            LEFT(@UL, 8)," & Environment.NewLine &
                       "            @Departement);" & Environment.NewLine & Environment.NewLine &
                       "END")

            ' Returns rows matching an exact datetime, animal and lactation number. The datetime
            ' comparison includes the time part. Because NuLact is not in the primary key while UL
            ' is, more than one row can match when the same date and animal occur under different
            ' UL values.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_OBSV" & Environment.NewLine &
                       "       @DaPaUL datetime," & Environment.NewLine &
                       "       @Bovin varchar(12)," & Environment.NewLine &
                       "       @NuLact smallint" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT *" & Environment.NewLine &
                       "  FROM belterex.CL_OBSV" & Environment.NewLine &
                       "  WHERE ((DaPaUL=@DaPaUL) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & Environment.NewLine &
                       "END")
            ' Returns all observations for one animal, sorted first by lactation number and then
            ' by date within each lactation.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_OBSV_bovin" & Environment.NewLine &
                       "       @Bovin varchar(12)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT *" & Environment.NewLine &
                       "  FROM belterex.CL_OBSV" & Environment.NewLine &
                       "  WHERE Bovin=@Bovin ORDER BY NuLact ASC, DaPaUL ASC" & Environment.NewLine &
                       "END")
            ' Returns the observations of one animal for a single lactation, sorted by date.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_OBSV_lactation" & Environment.NewLine &
                       "       @Bovin varchar(12)," & Environment.NewLine &
                       "       @NuLact smallint" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT *" & Environment.NewLine &
                       "  FROM belterex.CL_OBSV" & Environment.NewLine &
                       "  WHERE ((Bovin=@Bovin) AND (NuLact=@NuLact)) ORDER BY DaPaUL ASC" & Environment.NewLine &
                       "END")

            ' Runs last, after the old procedures are dropped and the CL_OBSV table and its
            ' procedures are created. The meaning of the False flag belongs to the base class.
            EnqueueDropTable("belterex.OBS", False)

        End Sub

    End Class

End Namespace
