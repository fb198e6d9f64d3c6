' Builds, through the base SQL Server updater, the list of SQL statements for one schema step. It
' narrows a column of ULCLDB and rebuilds the CL_RFTXACTI table with its insert, end-date fill and
' lookup procedures. It reshapes CL_OBSV around a new NuCont key column, and it switches NuLact to
' tinyint NOT NULL in CL_LACT and RVG_LACT, together with the procedures that take that parameter.
' FillSqlCommands is the only override; it calls one private helper per table, and each helper
' appends statements through the inherited Enqueue methods. The order of the calls is the order of
' the statements, and within each helper the drops come before the creates, and key changes come
' before the column changes that depend on them.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Friend and NotInheritable, so it is only built inside this assembly; it holds no fields, and the
''' statements it queues are its whole content.
''' </summary>
Friend NotInheritable Class Version0070To0071Updater

  Inherits BaseSqlServerUpdater

  ''' <summary>
  ''' Hands the base updater a new data worker, a new data checker and the pair 70 and 71; none of
  ''' them is kept by this class.
  ''' </summary>
  Public Sub New()
    MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 70, 71)
  End Sub

  ''' <summary>
  ''' Queues the whole step. Each call below appends its batch after the one before it, so moving a
  ''' call changes when its table is touched. Each helper works on a different table, and none reads
  ''' what another created.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    ' IDAGTR becomes fixed-width char(3): shorter stored values are padded with spaces, and SQL
    ' Server rejects the change if any stored value is longer than three characters.
    Enqueue("ALTER TABLE belterex.ULCLDB ALTER COLUMN IDAGTR char(3);")
    ' The fill procedure created in this helper rewrites DATEFIN from the rows present when it
    ' runs, so rows inserted later only get a DATEFIN on its next run. On an empty table the first
    ' FETCH fails and the loop is never entered; with a single row the loop's FETCH fails and
    ' BREAK leaves at once, so nothing is updated.
    Create_CL_RFTXACTI()
    Maj_CL_OBSV()
    Maj_CL_LACT()
    Maj_RVG_LACT()
  End Sub


  ''' <summary>
  ''' Rebuilds CL_RFTXACTI from nothing, so any rows it held are lost, then creates one insert
  ''' procedure, one procedure that derives DATEFIN and six read procedures. The fill procedure
  ''' walks the rows by NUMOCL and NAGENT with DATEDEB descending and keeps the previous row in the
  ''' _EnrPrec variables. When the current row has the same NUMOCL and NAGENT, its DATEFIN becomes
  ''' the day before the previous, newer row's DATEDEB. Example: periods of one pair starting on day
  ''' 1 and day 40 give the older row a DATEFIN on day 39; the newest row of each pair keeps its own
  ''' DATEFIN.
  ''' </summary>
  Private Sub Create_CL_RFTXACTI()

    ' The procedures go before the table they read, and every name is dropped ahead of the CREATE
    ' statements below, so each one is free when it is created again.
    EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_RFTXACTI", True)
    EnqueueDropProcedure("belterex.sp_SPTBAF_CL_RFTXACTI", True)
    EnqueueDropProcedure("belterex.sp_getcol_CL_RFTXACTI_Ocl", True)
    EnqueueDropProcedure("belterex.sp_getcol_CL_RFTXACTI_OclDtRech", True)
    EnqueueDropProcedure("belterex.sp_getcol_CL_RFTXACTI_Agent", True)
    EnqueueDropProcedure("belterex.sp_getcol_CL_RFTXACTI_All", True)
    EnqueueDropProcedure("belterex.sp_get_CL_RFTXACTI_OclAgentDtRech", True)
    EnqueueDropProcedure("belterex.sp_get_CL_RFTXACTI_Id", True)

    ' Dropping the table discards its data; it is then created empty with the layout below.
    EnqueueDropTable("belterex.CL_RFTXACTI", True)

    ' Each row holds one TXACTI value for a NUMOCL and NAGENT from DATEDEB on. The clustered key
    ' NUMOCL, NAGENT, DATEDEB forbids two periods of one pair starting at the same instant, and it
    ' stores each pair's rows together in date order, which is the order the cursor and the read
    ' procedures walk. decimal(5, 2) allows three integer digits and two decimals, so 999.99 is
    ' the largest TXACTI, and DATEFIN is the only nullable column.
    EnqueueWithInfo("CREATE TABLE belterex.CL_RFTXACTI (" & System.Environment.NewLine &
                    "  TXACTI decimal(5, 2) NOT NULL," & System.Environment.NewLine &
                    "  NUMOCL char(4) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                    "  DATEDEB datetime NOT NULL," & System.Environment.NewLine &
                    "  DATEFIN datetime NULL," & System.Environment.NewLine &
                    "  NAGENT char(5) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                    "  DMAJ datetime NOT NULL," & System.Environment.NewLine &
                    "  CONSTRAINT CL_RFTXACTI_pk PRIMARY KEY CLUSTERED (NUMOCL, NAGENT, DATEDEB)" & System.Environment.NewLine &
                    "    WITH (" & System.Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
                    ")" & System.Environment.NewLine &
                    "ON [PRIMARY]")

    ' Inserts one period. The dates arrive as text, and CONVERT style 102 reads them as
    ' yyyy.mm.dd, which is exactly ten characters and fits the varchar(10) parameters. A NULL
    ' @DATEFIN is stored as NULL and filled later by sp_SPTBAF_CL_RFTXACTI, which also replaces
    ' any DATEFIN given here for a row that has a newer period. A NULL @DMAJ fails on its NOT NULL
    ' column. @TXACTI is text converted implicitly to decimal(5, 2), so a value out of that range
    ' fails the insert, as does a repeat of NUMOCL, NAGENT and DATEDEB.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_RFTXACTI" & System.Environment.NewLine &
                    "       @TXACTI varchar(10)," & System.Environment.NewLine &
                    "       @NUMOCL char(4)," & System.Environment.NewLine &
                    "       @DATEDEB varchar(10)," & System.Environment.NewLine &
                    "       @DATEFIN varchar(10)," & System.Environment.NewLine &
                    "       @NAGENT char(5)," & System.Environment.NewLine &
                    "       @DMAJ varchar(10)" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "     INSERT INTO belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "         (TXACTI," & System.Environment.NewLine &
                    "          NUMOCL," & System.Environment.NewLine &
                    "          DATEDEB," & System.Environment.NewLine &
                    "          DATEFIN," & System.Environment.NewLine &
                    "          NAGENT," & System.Environment.NewLine &
                    "          DMAJ)" & System.Environment.NewLine &
                    "     VALUES" & System.Environment.NewLine &
                    "         (@TXACTI," & System.Environment.NewLine &
                    "          @NUMOCL," & System.Environment.NewLine &
                    "          CONVERT(datetime, @DATEDEB, 102)," & System.Environment.NewLine &
                    "          CONVERT(datetime, @DATEFIN, 102)," & System.Environment.NewLine &
                    "          @NAGENT," & System.Environment.NewLine &
                    "          CONVERT(datetime, @DMAJ, 102));" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "END")

    '
    ' Création des Procédures pour remplir la date de Fin
    '
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_CL_RFTXACTI" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "  -- Remplissage de la date de Fin" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "  DECLARE @NUMOCL_EnrPrec AS CHAR(4);" & System.Environment.NewLine &
                    "  DECLARE @NUMOCL AS CHAR(4);" & System.Environment.NewLine &
                    "  DECLARE @NAGENT_EnrPrec AS CHAR(5);" & System.Environment.NewLine &
                    "  DECLARE @NAGENT AS CHAR(5);" & System.Environment.NewLine &
                    "  DECLARE @DATEDEB_EnrPrec AS datetime;" & System.Environment.NewLine &
                    "  DECLARE @DATEDEB AS datetime;" & System.Environment.NewLine &
                    "  DECLARE @DATEFIN AS datetime;" & System.Environment.NewLine &
                    "  DECLARE CurseurTx CURSOR FOR" & System.Environment.NewLine &
                    "    SELECT NUMOCL, NAGENT, DATEDEB" & System.Environment.NewLine &
                    "    FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "    ORDER BY NUMOCL ASC, NAGENT ASC, DATEDEB DESC;" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "  OPEN CurseurTx;" & System.Environment.NewLine &
                    "  FETCH NEXT FROM CurseurTx INTO @NUMOCL_EnrPrec, @NAGENT_EnrPrec, @DATEDEB_EnrPrec" & System.Environment.NewLine &
                    "  WHILE @@FETCH_STATUS = 0" & System.Environment.NewLine &
                    "  BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "    FETCH NEXT FROM CurseurTx INTO @NUMOCL, @NAGENT, @DATEDEB" & System.Environment.NewLine &
                    "    IF (@@FETCH_STATUS <> 0) BREAK" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "	IF (@NUMOCL<>@NUMOCL_EnrPrec) GOTO Suite" & System.Environment.NewLine &
                    "    IF (@NAGENT<>@NAGENT_EnrPrec) GOTO Suite" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "    SET @DATEFIN=DATEADD(d,-1,@DATEDEB_EnrPrec);" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "    UPDATE belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "    SET DATEFIN=@DATEFIN" & System.Environment.NewLine &
                    "    WHERE ((NUMOCL=@NUMOCL)" & System.Environment.NewLine &
                    "       AND (NAGENT=@NAGENT)" & System.Environment.NewLine &
                    "       AND (DATEDEB=@DATEDEB));" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "    Suite:" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "    SET @NUMOCL_EnrPrec=@NUMOCL;" & System.Environment.NewLine &
                    "    SET @NAGENT_EnrPrec=@NAGENT;" & System.Environment.NewLine &
                    "    SET @DATEDEB_EnrPrec=@DATEDEB;" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    System.Environment.NewLine &
                    "  END" & System.Environment.NewLine &
                    "  CLOSE CurseurTx;" & System.Environment.NewLine &
                    "  DEALLOCATE CurseurTx;" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "END")

    ' Returns every period of one NUMOCL, grouped by NAGENT and oldest first within each group; an
    ' unknown NUMOCL gives an empty result rather than an error.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_RFTXACTI_Ocl" & System.Environment.NewLine &
                    "       @NUMOCL char(4)" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  WHERE (NUMOCL=@NUMOCL)" & System.Environment.NewLine &
                    "  ORDER BY NAGENT ASC, DATEDEB ASC;" & System.Environment.NewLine &
                    "END")

    ' A row applies on @DtRech when it started on or before that date and has no end date or ends
    ' on or after it. Rows with no DATEFIN therefore match every date from their start. The result has
    ' one row per agent for the center when the periods do not overlap.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_RFTXACTI_OclDtRech" & System.Environment.NewLine &
                    "       @NUMOCL char(4)," & System.Environment.NewLine &
                    "       @DtRech datetime" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  WHERE ((NUMOCL=@NUMOCL)" & System.Environment.NewLine &
                    "     AND (DATEDEB<=@DtRech) AND ((DATEFIN IS NULL) OR (DATEFIN>=@DtRech)))" & System.Environment.NewLine &
                    "  ORDER BY NAGENT ASC;" & System.Environment.NewLine &
                    "END")

    ' Returns one NAGENT's periods across all NUMOCL values. It sorts only by DATEDEB, so rows of
    ' different NUMOCL interleave when their dates do.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_RFTXACTI_Agent" & System.Environment.NewLine &
                    "       @NAGENT char(5)" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  WHERE (NAGENT=@NAGENT)" & System.Environment.NewLine &
                    "  ORDER BY DATEDEB ASC;" & System.Environment.NewLine &
                    "END")

    ' Returns the whole table in key order with DATEDEB ascending; the fill procedure walks the
    ' same grouping with DATEDEB reversed, so within a pair this list runs oldest to newest while
    ' the cursor runs newest to oldest.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_RFTXACTI_All" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  ORDER BY NUMOCL ASC, NAGENT ASC, DATEDEB ASC;" & System.Environment.NewLine &
                    "END")

    ' Uses the same date test as sp_getcol_CL_RFTXACTI_OclDtRech, narrowed to one NAGENT. It has
    ' no ORDER BY, so it yields one row when that pair's periods do not overlap, several rows in
    ' no set order when they do, and none when @DtRech falls before the first DATEDEB.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_RFTXACTI_OclAgentDtRech" & System.Environment.NewLine &
                    "       @NUMOCL char(4)," & System.Environment.NewLine &
                    "       @NAGENT char(5)," & System.Environment.NewLine &
                    "       @DtRech datetime" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  WHERE ((NUMOCL=@NUMOCL)" & System.Environment.NewLine &
                    "     AND (NAGENT=@NAGENT)" & System.Environment.NewLine &
                    "     AND (DATEDEB<=@DtRech) AND ((DATEFIN IS NULL) OR (DATEFIN>=@DtRech)));" & System.Environment.NewLine &
                    "END")

    ' Filters on the full primary key, so it returns zero or one row; @DATEDEB must match the
    ' stored value to the time of day, not only the date.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_RFTXACTI_Id" & System.Environment.NewLine &
                    "       @NUMOCL char(4)," & System.Environment.NewLine &
                    "       @NAGENT char(5)," & System.Environment.NewLine &
                    "       @DATEDEB datetime" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_RFTXACTI" & System.Environment.NewLine &
                    "  WHERE ((NUMOCL=@NUMOCL)" & System.Environment.NewLine &
                    "     AND (NAGENT=@NAGENT)" & System.Environment.NewLine &
                    "     AND (DATEDEB=@DATEDEB));" & System.Environment.NewLine &
                    "END")

  End Sub


  ''' <summary>
  ''' Empties CL_OBSV before reshaping it, so none of its rows survive. With no rows, making NuLact
  ''' NOT NULL and adding a key over the new NuCont column cannot fail on existing data.
  ''' </summary>
  Private Sub Maj_CL_OBSV()

    '
    ' Vidage de la table
    '
    Enqueue("TRUNCATE TABLE belterex.CL_OBSV;")

    ' The index and the primary key are both dropped before the ALTER COLUMN below, since SQL
    ' Server rejects altering a column that an index or key still uses. CL_OBSV_idx3 comes back at
    ' once on DaPaUL, which that statement does not touch.
    EnqueueDropIndex("belterex.CL_OBSV", "CL_OBSV_idx3", True)
    EnqueueDropPrimaryKey("belterex.CL_OBSV", "CL_OBSV_pk", True)

    EnqueueCreateIndex("belterex.CL_OBSV", "CL_OBSV_idx3", "DaPaUL", "INDEX")

    ' NuLact must now hold a value from 0 to 255 on every row. The table is empty at this point,
    ' so only later inserts face that rule, and these match the tinyint @NuLact of the procedures
    ' below.
    Enqueue("ALTER TABLE belterex.CL_OBSV ALTER COLUMN NuLact tinyint NOT NULL")

    ' NuCont is added as a tinyint with the text "0" passed as the last argument; it has to exist
    ' before the primary key that lists it is created.
    EnqueueCreateColumn("belterex", "CL_OBSV", "NuCont", "tinyint", False, False, "0")

    ' The new key makes Bovin, NuLact and NuCont unique together. DaPaUL is not part of it, so a
    ' second row with the same three values is rejected even if its DaPaUL differs.
    EnqueueCreatePrimaryKey("belterex.CL_OBSV", "CL_OBSV_pk", "Bovin, NuLact, NuCont", "INDEX")

    ' Now takes @NuCont and stores it. Bovin is right-trimmed, DaPaUL is read with CONVERT style
    ' 102 while @DaAnEc already arrives as datetime, and Cheptel and Departement are the first 8
    ' and the first 2 characters of @UL: a @UL of ABCDEFGH12345 gives Cheptel ABCDEFGH and
    ' Departement AB.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_OBSV" & System.Environment.NewLine &
                    "       @DaPaUL varchar(10)," & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @CaAbTx char(1)," & System.Environment.NewLine &
                    "       @EtFeOb char(1)," & System.Environment.NewLine &
                    "       @NuLact tinyint," & System.Environment.NewLine &
                    "       @Lai24H smallint," & System.Environment.NewLine &
                    "       @TB smallint," & System.Environment.NewLine &
                    "       @TP smallint," & System.Environment.NewLine &
                    "       @TA smallint," & System.Environment.NewLine &
                    "       @Cellule smallint," & System.Environment.NewLine &
                    "       @Uree smallint," & System.Environment.NewLine &
                    "       @DaAnEc datetime," & System.Environment.NewLine &
                    "       @UL char(13)," & System.Environment.NewLine &
                    "       @Race char(2)," & System.Environment.NewLine &
                    "       @NuCont tinyint" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "     INSERT INTO belterex.CL_OBSV" & System.Environment.NewLine &
                    "           (DaPaUL," & System.Environment.NewLine &
                    "            Bovin," & System.Environment.NewLine &
                    "            CaAbTx," & System.Environment.NewLine &
                    "            EtFeOb," & System.Environment.NewLine &
                    "            NuLact," & System.Environment.NewLine &
                    "            Lai24H," & System.Environment.NewLine &
                    "            TB," & System.Environment.NewLine &
                    "            TP," & System.Environment.NewLine &
                    "            TA," & System.Environment.NewLine &
                    "            Cellule," & System.Environment.NewLine &
                    "            Uree," & System.Environment.NewLine &
                    "            DaAnEc," & System.Environment.NewLine &
                    "            UL," & System.Environment.NewLine &
                    "            Race," & System.Environment.NewLine &
                    "            NuCont," & System.Environment.NewLine &
                    "            Cheptel," & System.Environment.NewLine &
                    "            Departement)" & System.Environment.NewLine &
                    "     VALUES" & System.Environment.NewLine &
                    "           (CONVERT(datetime, @DaPaUL, 102)," & System.Environment.NewLine &
                    "            RTRIM(@Bovin)," & System.Environment.NewLine &
                    "            @CaAbTx," & System.Environment.NewLine &
                    "            @EtFeOb," & System.Environment.NewLine &
                    "            @NuLact," & System.Environment.NewLine &
                    "            @Lai24H," & System.Environment.NewLine &
                    "            @TB," & System.Environment.NewLine &
                    "            @TP," & System.Environment.NewLine &
                    "            @TA," & System.Environment.NewLine &
                    "            @Cellule," & System.Environment.NewLine &
                    "            @Uree," & System.Environment.NewLine &
                    "            @DaAnEc," & System.Environment.NewLine &
                    "            @UL," & System.Environment.NewLine &
                    "            @Race," & System.Environment.NewLine &
                    "            @NuCont," & System.Environment.NewLine &
                    "            LEFT(@UL, 8)," & System.Environment.NewLine &
                    "            LEFT(@UL, 2));" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "END")

    ' Looks a row up by all three columns of the new key, so it returns zero or one row; callers
    ' now have to pass @NuCont as well.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_CL_OBSV" & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @NuLact tinyint," & System.Environment.NewLine &
                    "       @NuCont tinyint" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_OBSV" & System.Environment.NewLine &
                    "  WHERE ((Bovin=@Bovin) AND (NuLact=@NuLact) AND (NuCont=@NuCont))" & System.Environment.NewLine &
                    "END")

    ' Looks up rows by date, Bovin and NuLact. NuCont is not filtered, so every NuCont recorded
    ' for that Bovin and NuLact on that DaPaUL comes back, and DaPaUL must match exactly, time
    ' included.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_OBSV_DateBovinLact" & System.Environment.NewLine &
                    "       @DaPaUL datetime," & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @NuLact smallint" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_OBSV" & System.Environment.NewLine &
                    "  WHERE ((DaPaUL=@DaPaUL) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & System.Environment.NewLine &
                    "END")

  End Sub


  Private Sub Maj_CL_LACT()

    Enqueue("ALTER TABLE belterex.CL_LACT ALTER COLUMN NuLact tinyint NOT NULL")

    ' Inserts one row. Four dates arrive as text and are read with CONVERT style 102, and @DaNais
    ' is stored in DtNaissance. Cheptel and Departement are cut from the first 8 and first 2
    ' characters of @UL, and @Pays is stored as passed; @NuLact is tinyint, the type of the
    ' altered column.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_LACT" & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @CaNoQu varchar(1)," & System.Environment.NewLine &
                    "       @DaTaDe varchar(10)," & System.Environment.NewLine &
                    "       @DaTariss1 varchar(10)," & System.Environment.NewLine &
                    "       @DuLact smallint," & System.Environment.NewLine &
                    "       @LA305L int," & System.Environment.NewLine &
                    "       @LaToLa int," & System.Environment.NewLine &
                    "       @MG305L int," & System.Environment.NewLine &
                    "       @MGToLa int," & System.Environment.NewLine &
                    "       @MP305L int," & System.Environment.NewLine &
                    "       @MPToLa int," & System.Environment.NewLine &
                    "       @MSU305 int," & System.Environment.NewLine &
                    "       @MSUToLa int," & System.Environment.NewLine &
                    "       @NomBovi varchar(10)," & System.Environment.NewLine &
                    "       @NomPere varchar(10)," & System.Environment.NewLine &
                    "       @NuLact tinyint," & System.Environment.NewLine &
                    "       @Race varchar(2)," & System.Environment.NewLine &
                    "       @TB305L smallint," & System.Environment.NewLine &
                    "       @TBTOLA smallint," & System.Environment.NewLine &
                    "       @TP305L smallint," & System.Environment.NewLine &
                    "       @TPToLa smallint," & System.Environment.NewLine &
                    "       @TyQuLa varchar(2)," & System.Environment.NewLine &
                    "       @UL varchar(13)," & System.Environment.NewLine &
                    "       @Velage varchar(10)," & System.Environment.NewLine &
                    "       @DaNais varchar(10)," & System.Environment.NewLine &
                    "       @Pays varchar(2)" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "     INSERT INTO belterex.CL_LACT" & System.Environment.NewLine &
                    "           (Bovin," & System.Environment.NewLine &
                    "            CaNoQu," & System.Environment.NewLine &
                    "            DaTaDe," & System.Environment.NewLine &
                    "            DaTariss1," & System.Environment.NewLine &
                    "            DuLact," & System.Environment.NewLine &
                    "            LA305L," & System.Environment.NewLine &
                    "            LaToLa," & System.Environment.NewLine &
                    "            MG305L," & System.Environment.NewLine &
                    "            MGToLa," & System.Environment.NewLine &
                    "            MP305L," & System.Environment.NewLine &
                    "            MPToLa," & System.Environment.NewLine &
                    "            MSU305," & System.Environment.NewLine &
                    "            MSUToLa," & System.Environment.NewLine &
                    "            NomBovi," & System.Environment.NewLine &
                    "            NomPere," & System.Environment.NewLine &
                    "            NuLact," & System.Environment.NewLine &
                    "            Race," & System.Environment.NewLine &
                    "            TB305L," & System.Environment.NewLine &
                    "            TBTOLA," & System.Environment.NewLine &
                    "            TP305L," & System.Environment.NewLine &
                    "            TPToLa," & System.Environment.NewLine &
                    "            TyQuLa," & System.Environment.NewLine &
                    "            UL," & System.Environment.NewLine &
                    "            Velage," & System.Environment.NewLine &
                    "            DtNaissance," & System.Environment.NewLine &
                    "            Cheptel," & System.Environment.NewLine &
                    "            Departement," & System.Environment.NewLine &
                    "            Pays)" & System.Environment.NewLine &
                    "     VALUES" & System.Environment.NewLine &
                    "           (@Bovin," & System.Environment.NewLine &
                    "            @CaNoQu," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaTaDe, 102)," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaTariss1, 102)," & System.Environment.NewLine &
                    "            @DuLact," & System.Environment.NewLine &
                    "            @LA305L," & System.Environment.NewLine &
                    "            @LaToLa," & System.Environment.NewLine &
                    "            @MG305L," & System.Environment.NewLine &
                    "            @MGToLa," & System.Environment.NewLine &
                    "            @MP305L," & System.Environment.NewLine &
                    "            @MPToLa," & System.Environment.NewLine &
                    "            @MSU305," & System.Environment.NewLine &
                    "            @MSUToLa," & System.Environment.NewLine &
                    "            @NomBovi," & System.Environment.NewLine &
                    "            @NomPere," & System.Environment.NewLine &
                    "            @NuLact," & System.Environment.NewLine &
                    "            @Race," & System.Environment.NewLine &
                    "            @TB305L," & System.Environment.NewLine &
                    "            @TBTOLA," & System.Environment.NewLine &
                    "            @TP305L," & System.Environment.NewLine &
                    "            @TPToLa," & System.Environment.NewLine &
                    "            @TyQuLa," & System.Environment.NewLine &
                    "            @UL," & System.Environment.NewLine &
                    "            CONVERT(datetime, @Velage, 102)," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaNais, 102)," & System.Environment.NewLine &
                    "            LEFT(@UL, 8)," & System.Environment.NewLine &
                    "            LEFT(@UL, 2)," & System.Environment.NewLine &
                    "            @Pays);" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "END")

    ' Filters on Pays, Bovin and NuLact together, with @NuLact typed like the altered column; no
    ' match gives an empty result.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_CL_LACT" & System.Environment.NewLine &
                    "       @Pays char(2)," & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @NuLact tinyint" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.CL_LACT" & System.Environment.NewLine &
                    "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & System.Environment.NewLine &
                    "END")

  End Sub


  ''' <summary>
  ''' Applies to RVG_LACT the same change that Maj_CL_LACT applies to CL_LACT; the statements differ
  ''' only in the table and procedure names, so both methods change together when the column list
  ''' does.
  ''' </summary>
  Private Sub Maj_RVG_LACT()

    ' The table keeps its rows here too, so any NULL or out-of-range NuLact already stored makes
    ' this ALTER fail.
    Enqueue("ALTER TABLE belterex.RVG_LACT ALTER COLUMN NuLact tinyint NOT NULL")

    ' Inserts into RVG_LACT with the same conversions as sp_SPTBCH_V_CL_LACT: the text dates are
    ' read with style 102, @DaNais goes into DtNaissance, and Cheptel and Departement come from
    ' the start of @UL.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_RVG_LACT" & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @CaNoQu varchar(1)," & System.Environment.NewLine &
                    "       @DaTaDe varchar(10)," & System.Environment.NewLine &
                    "       @DaTariss1 varchar(10)," & System.Environment.NewLine &
                    "       @DuLact smallint," & System.Environment.NewLine &
                    "       @LA305L int," & System.Environment.NewLine &
                    "       @LaToLa int," & System.Environment.NewLine &
                    "       @MG305L int," & System.Environment.NewLine &
                    "       @MGToLa int," & System.Environment.NewLine &
                    "       @MP305L int," & System.Environment.NewLine &
                    "       @MPToLa int," & System.Environment.NewLine &
                    "       @MSU305 int," & System.Environment.NewLine &
                    "       @MSUToLa int," & System.Environment.NewLine &
                    "       @NomBovi varchar(10)," & System.Environment.NewLine &
                    "       @NomPere varchar(10)," & System.Environment.NewLine &
                    "       @NuLact tinyint," & System.Environment.NewLine &
                    "       @Race varchar(2)," & System.Environment.NewLine &
                    "       @TB305L smallint," & System.Environment.NewLine &
                    "       @TBTOLA smallint," & System.Environment.NewLine &
                    "       @TP305L smallint," & System.Environment.NewLine &
                    "       @TPToLa smallint," & System.Environment.NewLine &
                    "       @TyQuLa varchar(2)," & System.Environment.NewLine &
                    "       @UL varchar(13)," & System.Environment.NewLine &
                    "       @Velage varchar(10)," & System.Environment.NewLine &
                    "       @DaNais varchar(10)," & System.Environment.NewLine &
                    "       @Pays varchar(2)" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "     INSERT INTO belterex.RVG_LACT" & System.Environment.NewLine &
                    "           (Bovin," & System.Environment.NewLine &
                    "            CaNoQu," & System.Environment.NewLine &
                    "            DaTaDe," & System.Environment.NewLine &
                    "            DaTariss1," & System.Environment.NewLine &
                    "            DuLact," & System.Environment.NewLine &
                    "            LA305L," & System.Environment.NewLine &
                    "            LaToLa," & System.Environment.NewLine &
                    "            MG305L," & System.Environment.NewLine &
                    "            MGToLa," & System.Environment.NewLine &
                    "            MP305L," & System.Environment.NewLine &
                    "            MPToLa," & System.Environment.NewLine &
                    "            MSU305," & System.Environment.NewLine &
                    "            MSUToLa," & System.Environment.NewLine &
                    "            NomBovi," & System.Environment.NewLine &
                    "            NomPere," & System.Environment.NewLine &
                    "            NuLact," & System.Environment.NewLine &
                    "            Race," & System.Environment.NewLine &
                    "            TB305L," & System.Environment.NewLine &
                    "            TBTOLA," & System.Environment.NewLine &
                    "            TP305L," & System.Environment.NewLine &
                    "            TPToLa," & System.Environment.NewLine &
                    "            TyQuLa," & System.Environment.NewLine &
                    "            UL," & System.Environment.NewLine &
                    "            Velage," & System.Environment.NewLine &
                    "            DtNaissance," & System.Environment.NewLine &
                    "            Cheptel," & System.Environment.NewLine &
                    "            Departement," & System.Environment.NewLine &
                    "            Pays)" & System.Environment.NewLine &
                    "     VALUES" & System.Environment.NewLine &
                    "           (@Bovin," & System.Environment.NewLine &
                    "            @CaNoQu," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaTaDe, 102)," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaTariss1, 102)," & System.Environment.NewLine &
                    "            @DuLact," & System.Environment.NewLine &
                    "            @LA305L," & System.Environment.NewLine &
                    "            @LaToLa," & System.Environment.NewLine &
                    "            @MG305L," & System.Environment.NewLine &
                    "            @MGToLa," & System.Environment.NewLine &
                    "            @MP305L," & System.Environment.NewLine &
                    "            @MPToLa," & System.Environment.NewLine &
                    "            @MSU305," & System.Environment.NewLine &
                    "            @MSUToLa," & System.Environment.NewLine &
                    "            @NomBovi," & System.Environment.NewLine &
                    "            @NomPere," & System.Environment.NewLine &
                    "            @NuLact," & System.Environment.NewLine &
                    "            @Race," & System.Environment.NewLine &
                    "            @TB305L," & System.Environment.NewLine &
                    "            @TBTOLA," & System.Environment.NewLine &
                    "            @TP305L," & System.Environment.NewLine &
                    "            @TPToLa," & System.Environment.NewLine &
                    "            @TyQuLa," & System.Environment.NewLine &
                    "            @UL," & System.Environment.NewLine &
                    "            CONVERT(datetime, @Velage, 102)," & System.Environment.NewLine &
                    "            CONVERT(datetime, @DaNais, 102)," & System.Environment.NewLine &
                    "            LEFT(@UL, 8)," & System.Environment.NewLine &
                    "            LEFT(@UL, 2)," & System.Environment.NewLine &
                    "            @Pays);" & System.Environment.NewLine &
                    System.Environment.NewLine &
                    "END")

    ' Uses the same three-column filter as sp_get_CL_LACT, applied to RVG_LACT.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_RVG_LACT" & System.Environment.NewLine &
                    "       @Pays char(2)," & System.Environment.NewLine &
                    "       @Bovin varchar(12)," & System.Environment.NewLine &
                    "       @NuLact tinyint" & System.Environment.NewLine &
                    "AS" & System.Environment.NewLine &
                    "BEGIN" & System.Environment.NewLine &
                    "  SELECT *" & System.Environment.NewLine &
                    "  FROM belterex.RVG_LACT" & System.Environment.NewLine &
                    "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & System.Environment.NewLine &
                    "END")

  End Sub


End Class
End Namespace
