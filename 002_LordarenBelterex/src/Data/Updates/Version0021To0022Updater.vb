' Queues SQL Server schema changes for the belterex schema. They add a pivot view over ROC with
' four read procedures on it, and a required Departement column on RET with an index and a
' matching insert procedure. They also give new bodies to four insert-if-absent procedures on
' IVFEBR, IVFEBT, IVMAAD and IVPOEL. The constructor passes a data worker, a checker and the
' numbers 21 and 22 to BaseSqlServerUpdater, and FillSqlCommands only builds statement text and
' queues it. The order of the queued statements matters: the view comes before the procedures that
' read it, and Departement is filled and made NOT NULL before its index and the procedure that
' writes it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
   ''' <summary>
   ''' Friend keeps the class inside its assembly, and NotInheritable stops any subclass from
   ''' overriding FillSqlCommands again, so the statements queued below are fixed for this step.
   ''' </summary>
   Friend NotInheritable Class Version0021To0022Updater
      Inherits BaseSqlServerUpdater

      ''' <summary>
      ''' Takes no arguments, so every value the base needs is decided inside this constructor
      ''' rather than by the caller.
      ''' </summary>
      Public Sub New()
         ' Each construction creates a fresh worker through BelterexDataWorker.NewInstance and a
         ' new BelterexDataChecker and passes them straight on with 21 and 22. This class keeps no
         ' field for any of them, so all later use of these objects happens in
         ' BaseSqlServerUpdater.
         MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 21, 22)
      End Sub

      ''' <summary>
      ''' Each T-SQL body is one string joined with Environment.NewLine, queued on its own because
      ''' SQL Server wants CREATE VIEW, CREATE PROCEDURE and ALTER PROCEDURE alone in their batch.
      ''' The last four strings redefine the IVFEBR, IVFEBT, IVMAAD and IVPOEL procedures. Each
      ''' counts rows with the given CpBovin and NumBovin and inserts only when that count is 0, so
      ''' a repeated call leaves the stored row unchanged and raises no error. Their numeric
      ''' parameters bound the inputs: numeric(3,2) holds at most 9.99, numeric(3,1) 99.9 and
      ''' numeric(3,0) 999. A larger value such as 12.5 for a numeric(3,2) parameter fails with an
      ''' overflow when the call is made.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' V_RECENSEMENT_OC
         EnqueueDropView("belterex.V_RECENCEMENT_OC", True)
         ' The inner SELECT keeps only five ROC columns because PIVOT groups by every column it
         ' does not pivot or aggregate. Here those are CpCheptel, Cheptel and Annee, so the view
         ' has one row per such triple. Effectif is summed for each listed Categorie code, and
         ' each code becomes a renamed column; codes outside the IN list are ignored, and a code
         ' with no rows gives NULL, not 0. Example: EFOLAN rows of 10 and 5 plus one REOLAN row of
         ' 3 give OvinsLaitAnneePassee 15, OvinsLaitReproducteurs 3 and NULL elsewhere. WITH
         ' SCHEMABINDING blocks changes to the ROC columns it uses while the view exists.
         EnqueueWithInfo(
            "CREATE VIEW belterex.V_RECENSEMENT_OC" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "  SELECT CpCheptel," & Environment.NewLine &
            "         Cheptel," & Environment.NewLine &
            "         Annee," & Environment.NewLine &
            "         [EFOLAN] AS OvinsLaitAnneePassee," & Environment.NewLine &
            "         [EFOVAN] AS OvinsViandeAnneePassee," & Environment.NewLine &
            "         [REOLAN] AS OvinsLaitReproducteurs," & Environment.NewLine &
            "         [REOVAN] AS OvinsViandeReproducteurs," & Environment.NewLine &
            "         [EFOEAP] AS OvinsEngraissesAnneePassee," & Environment.NewLine &
            "         [EFCAAN] AS CaprinsLaitAnneePassee," & Environment.NewLine &
            "         [EFCVAN] AS CaprinsViandeAnneePassee," & Environment.NewLine &
            "         [RECAAN] AS CaprinsLaitReproducteurs," & Environment.NewLine &
            "         [RECVAN] AS CaprinsViandeReproducteurs," & Environment.NewLine &
            "         [EFCEAP] AS CaprinsEngraissesAnneePassee" & Environment.NewLine &
            "  FROM" & Environment.NewLine &
            "    (SELECT CpCheptel," & Environment.NewLine &
            "            Cheptel," & Environment.NewLine &
            "            Annee," & Environment.NewLine &
            "            Categorie," & Environment.NewLine &
            "            Effectif" & Environment.NewLine &
            "     FROM belterex.ROC" & Environment.NewLine &
            "    ) AS Recensement" & Environment.NewLine &
            "  PIVOT (Sum(Effectif) FOR Categorie" & Environment.NewLine &
            "         IN ([EFOLAN]," & Environment.NewLine &
            "             [EFOVAN]," & Environment.NewLine &
            "             [REOLAN]," & Environment.NewLine &
            "             [REOVAN]," & Environment.NewLine &
            "             [EFOEAP]," & Environment.NewLine &
            "             [EFCAAN]," & Environment.NewLine &
            "             [EFCVAN]," & Environment.NewLine &
            "             [RECAAN]," & Environment.NewLine &
            "             [RECVAN]," & Environment.NewLine &
            "             [EFCEAP])" & Environment.NewLine &
            "        ) AS Pvt"
         )
         ' The view holds at most one row per CpCheptel, Cheptel and Annee, so filtering on all
         ' three returns zero or one row. SQL Server's = ignores trailing spaces, so the blank
         ' padding of the char parameters does not stop a shorter stored value from matching. A
         ' value longer than the declared size is cut to that size when passed in.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_get_V_RECENSEMENT_OC" & Environment.NewLine &
            "       @CpCheptel char(2)," & Environment.NewLine &
            "       @Cheptel char(8)," & Environment.NewLine &
            "       @Annee char(4)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine &
            "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (Annee=@Annee))" & Environment.NewLine &
            "END"
         )
         ' Returns just the row with the lowest Annee for the CpCheptel and Cheptel pair, or an
         ' empty result when the pair has no ROC rows. Ties cannot occur, because Annee is unique
         ' per pair in the view. If Annee is text, the ordering is by characters, which follows
         ' numeric order only while all values have the same width.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_get_V_RECENSEMENT_OC_MinAnnee" & Environment.NewLine &
            "       @CpCheptel char(2)," & Environment.NewLine &
            "       @Cheptel char(8)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT TOP(1) * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine &
            "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
            "  ORDER BY Annee ASC;" & Environment.NewLine &
            "END"
         )
         ' Same filter as MinAnnee but ordered DESC, so the single row is the highest Annee. For a
         ' pair with three years, MinAnnee returns the first and this returns the third in
         ' ascending order; for a pair with one year, both return that same row.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_get_V_RECENSEMENT_OC_MaxAnnee" & Environment.NewLine &
            "       @CpCheptel char(2)," & Environment.NewLine &
            "       @Cheptel char(8)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT TOP(1) * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine &
            "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
            "  ORDER BY Annee DESC;" & Environment.NewLine &
            "END"
         )
         ' Returns every Annee row for the pair in ascending order, so its first row matches
         ' sp_get_V_RECENSEMENT_OC_MinAnnee and its last matches sp_get_V_RECENSEMENT_OC_MaxAnnee.
         ' An unknown pair gives an empty result set rather than an error.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_getcol_V_RECENSEMENT_OC" & Environment.NewLine &
            "       @CpCheptel char(2)," & Environment.NewLine &
            "       @Cheptel char(8)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine &
            "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
            "  ORDER BY Annee ASC;" & Environment.NewLine &
            "END"
         )

         ' RET
         Enqueue("ALTER TABLE belterex.RET ADD Departement varchar(2) NULL")
         ' The column is first added as NULL because SQL Server rejects adding a NOT NULL column
         ' without a default to a table that already has rows. This UPDATE then writes '67' into
         ' every existing row so the NOT NULL change can succeed. It is queued apart from the
         ' ALTER TABLE because SQL Server compiles a whole batch before running it and would
         ' reject a reference to a column added in that same batch.
         Enqueue("UPDATE belterex.RET SET Departement='67';")
         ' Fails if any row still holds NULL in Departement, so it relies on the UPDATE above
         ' having run first. From here on, every INSERT into RET must supply Departement, which is
         ' why sp_SPTBCH_V_RET is redefined below with a Departement parameter.
         Enqueue("ALTER TABLE belterex.RET ALTER COLUMN Departement varchar(2) NOT NULL")
         ' Created only after the NOT NULL change because SQL Server refuses ALTER COLUMN on a
         ' column an index depends on. The reverse order would need RET_idx7 dropped and rebuilt
         ' around that change.
         EnqueueCreateIndex("belterex.RET", "RET_idx7", "Departement", "INDEX")
         ' @TDatarchi is normalised in three steps. Blanks become NULL, CodeArchi 0 forces NULL,
         ' and CodeArchi 1 with NULL takes a fixed fallback. For example, CodeArchi 1 with '   '
         ' trims to '', becomes NULL and then gets the fallback; a NULL CodeArchi skips both later
         ' checks. Style 102 reads yyyy.mm.dd, so dates in another form raise a conversion error.
         ' Zone_C1 is characters 8–9 of @Corps, and Zone_C2 is characters 10–21 with trailing
         ' spaces trimmed; a short @Corps gives shorter or empty strings. @Departement has no
         ' default, so every caller must pass it.
         EnqueueWithInfo(
            "ALTER PROCEDURE belterex.sp_SPTBCH_V_RET" & Environment.NewLine &
            "       @CodeAno char(4)," & Environment.NewLine &
            "       @CodeArchi bit," & Environment.NewLine &
            "       @TDatRecep varchar(10)," & Environment.NewLine &
            "       @HeureRecep char(6)," & Environment.NewLine &
            "       @Bovin varchar(12)," & Environment.NewLine &
            "       @Cheptel varchar(8)," & Environment.NewLine &
            "       @Entete varchar(62)," & Environment.NewLine &
            "       @Corps varchar(168)," & Environment.NewLine &
            "       @Pied varchar(26)," & Environment.NewLine &
            "       @TDatarchi varchar(10)," & Environment.NewLine &
            "       @Departement varchar(2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     IF (RTRIM(@TDatarchi)='') SET @TDatarchi=NULL;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@CodeArchi=0) SET @TDatarchi=NULL;" & Environment.NewLine &
            Environment.NewLine &
            "     IF ((@CodeArchi=1) AND (@TDatarchi IS NULL)) SET @TDatarchi='1950.01.01';" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.RET" & Environment.NewLine &
            "         (CodeAno," & Environment.NewLine &
            "          CodeArchi," & Environment.NewLine &
            "          TDatRecep," & Environment.NewLine &
            "          HeureRecep," & Environment.NewLine &
            "          Bovin," & Environment.NewLine &
            "          Cheptel," & Environment.NewLine &
            "          Entete," & Environment.NewLine &
            "          Corps," & Environment.NewLine &
            "          Pied," & Environment.NewLine &
            "          TDatarchi," & Environment.NewLine &
            "          Zone_C1," & Environment.NewLine &
            "          Zone_C2," & Environment.NewLine &
            "          Departement)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "         (@CodeAno," & Environment.NewLine &
            "          @CodeArchi," & Environment.NewLine &
            "          CONVERT(datetime, @TDatRecep, 102)," & Environment.NewLine &
            "          @HeureRecep," & Environment.NewLine &
            "          @Bovin," & Environment.NewLine &
            "          @Cheptel," & Environment.NewLine &
            "          @Entete," & Environment.NewLine &
            "          @Corps," & Environment.NewLine &
            "          @Pied," & Environment.NewLine &
            "          CONVERT(datetime, @TDatarchi, 102)," & Environment.NewLine &
            "          SUBSTRING(@Corps,8,2)," & Environment.NewLine &
            "          RTRIM(SUBSTRING(@Corps,10,12))," & Environment.NewLine &
            "          @Departement);" & Environment.NewLine &
            Environment.NewLine &
            "END"
         )

         ' IVFEBR
         EnqueueWithInfo(
            "ALTER PROCEDURE belterex.sp_SPTBCH_VS_IVFEBR" & Environment.NewLine &
            "       @CpBovin char(2)," & Environment.NewLine &
            "       @NumBovin varchar(12)," & Environment.NewLine &
            "       @RACEIN char(2)," & Environment.NewLine &
            "       @ANNEIN char(4)," & Environment.NewLine &
            "       @RANGIN varchar(2)," & Environment.NewLine &
            "       @IFNAIS numeric(3, 0)," & Environment.NewLine &
            "       @CDIFNA numeric(3, 2)," & Environment.NewLine &
            "       @CRSEVU numeric(3, 1)," & Environment.NewLine &
            "       @CRSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDCRSE numeric(3, 2)," & Environment.NewLine &
            "       @DMSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DMSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDMSE numeric(3, 2)," & Environment.NewLine &
            "       @DSSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DSSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDSSE numeric(3, 2)," & Environment.NewLine &
            "       @IFVELA numeric(3, 0)," & Environment.NewLine &
            "       @CDIFVE numeric(3, 2)," & Environment.NewLine &
            "       @ALAITU numeric(3, 1)," & Environment.NewLine &
            "       @ALAITS numeric(3, 0)," & Environment.NewLine &
            "       @CDALAI numeric(3, 2)," & Environment.NewLine &
            "       @MERPSU numeric(3, 1)," & Environment.NewLine &
            "       @MERPSS numeric(3, 0)," & Environment.NewLine &
            "       @CDMERP numeric(3, 2)," & Environment.NewLine &
            "       @ISEVRE numeric(3, 0)," & Environment.NewLine &
            "       @CDISEV numeric(3, 2)," & Environment.NewLine &
            "       @IVMATE numeric(3, 0)," & Environment.NewLine &
            "       @CDIVMA numeric(3, 2)," & Environment.NewLine &
            "       @COHORT varchar(1)," & Environment.NewLine &
            "       @ACINAC varchar(1)," & Environment.NewLine &
            "       @AVELAG numeric(3, 0)," & Environment.NewLine &
            "       @CDAVEL numeric(3, 2)," & Environment.NewLine &
            "       @LIVARE varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @idExists INT;" & Environment.NewLine &
            "     SELECT @idExists = (SELECT Count(*)" & Environment.NewLine &
            "                         FROM belterex.IVFEBR" & Environment.NewLine &
            "                         WHERE ((CpBovin=@CpBovin) AND (NumBovin=@NumBovin)));" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@idExists=0)" & Environment.NewLine &
            "     BEGIN" & Environment.NewLine &
            "          INSERT INTO belterex.IVFEBR" & Environment.NewLine &
            "                 (CpBovin," & Environment.NewLine &
            "                  NumBovin," & Environment.NewLine &
            "                  RACEIN," & Environment.NewLine &
            "                  ANNEIN," & Environment.NewLine &
            "                  RANGIN," & Environment.NewLine &
            "                  IFNAIS," & Environment.NewLine &
            "                  CDIFNA," & Environment.NewLine &
            "                  CRSEVU," & Environment.NewLine &
            "                  CRSEVS," & Environment.NewLine &
            "                  CDCRSE," & Environment.NewLine &
            "                  DMSEVU," & Environment.NewLine &
            "                  DMSEVS," & Environment.NewLine &
            "                  CDDMSE," & Environment.NewLine &
            "                  DSSEVU," & Environment.NewLine &
            "                  DSSEVS," & Environment.NewLine &
            "                  CDDSSE," & Environment.NewLine &
            "                  IFVELA," & Environment.NewLine &
            "                  CDIFVE," & Environment.NewLine &
            "                  ALAITU," & Environment.NewLine &
            "                  ALAITS," & Environment.NewLine &
            "                  CDALAI," & Environment.NewLine &
            "                  MERPSU," & Environment.NewLine &
            "                  MERPSS," & Environment.NewLine &
            "                  CDMERP," & Environment.NewLine &
            "                  ISEVRE," & Environment.NewLine &
            "                  CDISEV," & Environment.NewLine &
            "                  IVMATE," & Environment.NewLine &
            "                  CDIVMA," & Environment.NewLine &
            "                  COHORT," & Environment.NewLine &
            "                  ACINAC," & Environment.NewLine &
            "                  AVELAG," & Environment.NewLine &
            "                  CDAVEL," & Environment.NewLine &
            "                  LIVARE)" & Environment.NewLine &
            "          VALUES" & Environment.NewLine &
            "                 (@CpBovin," & Environment.NewLine &
            "                  @NumBovin," & Environment.NewLine &
            "                  @RACEIN," & Environment.NewLine &
            "                  @ANNEIN," & Environment.NewLine &
            "                  @RANGIN," & Environment.NewLine &
            "                  @IFNAIS," & Environment.NewLine &
            "                  @CDIFNA," & Environment.NewLine &
            "                  @CRSEVU," & Environment.NewLine &
            "                  @CRSEVS," & Environment.NewLine &
            "                  @CDCRSE," & Environment.NewLine &
            "                  @DMSEVU," & Environment.NewLine &
            "                  @DMSEVS," & Environment.NewLine &
            "                  @CDDMSE," & Environment.NewLine &
            "                  @DSSEVU," & Environment.NewLine &
            "                  @DSSEVS," & Environment.NewLine &
            "                  @CDDSSE," & Environment.NewLine &
            "                  @IFVELA," & Environment.NewLine &
            "                  @CDIFVE," & Environment.NewLine &
            "                  @ALAITU," & Environment.NewLine &
            "                  @ALAITS," & Environment.NewLine &
            "                  @CDALAI," & Environment.NewLine &
            "                  @MERPSU," & Environment.NewLine &
            "                  @MERPSS," & Environment.NewLine &
            "                  @CDMERP," & Environment.NewLine &
            "                  @ISEVRE," & Environment.NewLine &
            "                  @CDISEV," & Environment.NewLine &
            "                  @IVMATE," & Environment.NewLine &
            "                  @CDIVMA," & Environment.NewLine &
            "                  @COHORT," & Environment.NewLine &
            "                  @ACINAC," & Environment.NewLine &
            "                  @AVELAG," & Environment.NewLine &
            "                  @CDAVEL," & Environment.NewLine &
            "                  @LIVARE);" & Environment.NewLine &
            "     END" & Environment.NewLine &
            Environment.NewLine &
            "END"
         )

         ' IVFEBT
         EnqueueWithInfo(
            "ALTER PROCEDURE belterex.sp_SPTBCH_VS_IVFEBT" & Environment.NewLine &
            "       @CpBovin char(2)," & Environment.NewLine &
            "       @NumBovin varchar(12)," & Environment.NewLine &
            "       @RACEIN char(2)," & Environment.NewLine &
            "       @ANNEIN char(4)," & Environment.NewLine &
            "       @RANGIN varchar(2)," & Environment.NewLine &
            "       @IFNAIS numeric(3, 0)," & Environment.NewLine &
            "       @CDIFNA numeric(3, 2)," & Environment.NewLine &
            "       @CRSEVU numeric(3, 1)," & Environment.NewLine &
            "       @CRSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDCRSE numeric(3, 2)," & Environment.NewLine &
            "       @DMSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DMSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDMSE numeric(3, 2)," & Environment.NewLine &
            "       @DSSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DSSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDSSE numeric(3, 2)," & Environment.NewLine &
            "       @IFVELA numeric(3, 0)," & Environment.NewLine &
            "       @CDIFVE numeric(3, 2)," & Environment.NewLine &
            "       @ALAITU numeric(3, 1)," & Environment.NewLine &
            "       @ALAITS numeric(3, 0)," & Environment.NewLine &
            "       @CDALAI numeric(3, 2)," & Environment.NewLine &
            "       @MERPSU numeric(3, 1)," & Environment.NewLine &
            "       @MERPSS numeric(3, 0)," & Environment.NewLine &
            "       @CDMERP numeric(3, 2)," & Environment.NewLine &
            "       @COHORT varchar(1)," & Environment.NewLine &
            "       @ACINAC varchar(1)," & Environment.NewLine &
            "       @AVELAG numeric(3, 0)," & Environment.NewLine &
            "       @CDAVEL numeric(3, 2)," & Environment.NewLine &
            "       @LIVARE varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @idExists INT;" & Environment.NewLine &
            "     SELECT @idExists = (SELECT Count(*)" & Environment.NewLine &
            "                         FROM belterex.IVFEBT" & Environment.NewLine &
            "                         WHERE ((CpBovin=@CpBovin) AND (NumBovin=@NumBovin)));" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@idExists=0)" & Environment.NewLine &
            "     BEGIN" & Environment.NewLine &
            "          INSERT INTO belterex.IVFEBT" & Environment.NewLine &
            "                (CpBovin," & Environment.NewLine &
            "                 NumBovin," & Environment.NewLine &
            "                 RACEIN," & Environment.NewLine &
            "                 ANNEIN," & Environment.NewLine &
            "                 RANGIN," & Environment.NewLine &
            "                 IFNAIS," & Environment.NewLine &
            "                 CDIFNA," & Environment.NewLine &
            "                 CRSEVU," & Environment.NewLine &
            "                 CRSEVS," & Environment.NewLine &
            "                 CDCRSE," & Environment.NewLine &
            "                 DMSEVU," & Environment.NewLine &
            "                 DMSEVS," & Environment.NewLine &
            "                 CDDMSE," & Environment.NewLine &
            "                 DSSEVU," & Environment.NewLine &
            "                 DSSEVS," & Environment.NewLine &
            "                 CDDSSE," & Environment.NewLine &
            "                 IFVELA," & Environment.NewLine &
            "                 CDIFVE," & Environment.NewLine &
            "                 ALAITU," & Environment.NewLine &
            "                 ALAITS," & Environment.NewLine &
            "                 CDALAI," & Environment.NewLine &
            "                 MERPSU," & Environment.NewLine &
            "                 MERPSS," & Environment.NewLine &
            "                 CDMERP," & Environment.NewLine &
            "                 COHORT," & Environment.NewLine &
            "                 ACINAC," & Environment.NewLine &
            "                 AVELAG," & Environment.NewLine &
            "                 CDAVEL," & Environment.NewLine &
            "                 LIVARE)" & Environment.NewLine &
            "          VALUES" & Environment.NewLine &
            "                (@CpBovin," & Environment.NewLine &
            "                 @NumBovin," & Environment.NewLine &
            "                 @RACEIN," & Environment.NewLine &
            "                 @ANNEIN," & Environment.NewLine &
            "                 @RANGIN," & Environment.NewLine &
            "                 @IFNAIS," & Environment.NewLine &
            "                 @CDIFNA," & Environment.NewLine &
            "                 @CRSEVU," & Environment.NewLine &
            "                 @CRSEVS," & Environment.NewLine &
            "                 @CDCRSE," & Environment.NewLine &
            "                 @DMSEVU," & Environment.NewLine &
            "                 @DMSEVS," & Environment.NewLine &
            "                 @CDDMSE," & Environment.NewLine &
            "                 @DSSEVU," & Environment.NewLine &
            "                 @DSSEVS," & Environment.NewLine &
            "                 @CDDSSE," & Environment.NewLine &
            "                 @IFVELA," & Environment.NewLine &
            "                 @CDIFVE," & Environment.NewLine &
            "                 @ALAITU," & Environment.NewLine &
            "                 @ALAITS," & Environment.NewLine &
            "                 @CDALAI," & Environment.NewLine &
            "                 @MERPSU," & Environment.NewLine &
            "                 @MERPSS," & Environment.NewLine &
            "                 @CDMERP," & Environment.NewLine &
            "                 @COHORT," & Environment.NewLine &
            "                 @ACINAC," & Environment.NewLine &
            "                 @AVELAG," & Environment.NewLine &
            "                 @CDAVEL," & Environment.NewLine &
            "                 @LIVARE);" & Environment.NewLine &
            "     END" & Environment.NewLine &
            Environment.NewLine &
            "END"
         )

         ' IVMAAD
         EnqueueWithInfo(
            "ALTER PROCEDURE belterex.sp_SPTBCH_VS_IVMAAD" & Environment.NewLine &
            "       @CpBovin char(2)," & Environment.NewLine &
            "       @NumBovin varchar(12)," & Environment.NewLine &
            "       @RACEIN char(2)," & Environment.NewLine &
            "       @ANNEIN char(4)," & Environment.NewLine &
            "       @RANGIN char(2)," & Environment.NewLine &
            "       @IFNAIS numeric(3, 0)," & Environment.NewLine &
            "       @CDIFNA numeric(3, 2)," & Environment.NewLine &
            "       @CRSEVU numeric(3, 1)," & Environment.NewLine &
            "       @CRSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDCRSE numeric(3, 2)," & Environment.NewLine &
            "       @DMSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DMSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDMSE numeric(3, 2)," & Environment.NewLine &
            "       @DSSEVU numeric(3, 1)," & Environment.NewLine &
            "       @DSSEVS numeric(3, 0)," & Environment.NewLine &
            "       @CDDSSE numeric(3, 2)," & Environment.NewLine &
            "       @IFVELA numeric(3, 0)," & Environment.NewLine &
            "       @CDIFVE numeric(3, 2)," & Environment.NewLine &
            "       @ALAITU numeric(3, 1)," & Environment.NewLine &
            "       @ALAITS numeric(3, 0)," & Environment.NewLine &
            "       @CDALAI numeric(3, 2)," & Environment.NewLine &
            "       @MERPSU numeric(3, 1)," & Environment.NewLine &
            "       @MERPSS numeric(3, 0)," & Environment.NewLine &
            "       @CDMERP numeric(3, 2)," & Environment.NewLine &
            "       @ISEVRE numeric(3, 0)," & Environment.NewLine &
            "       @CDISEV numeric(3, 2)," & Environment.NewLine &
            "       @IVMATE numeric(3, 0)," & Environment.NewLine &
            "       @CDIVMA numeric(3, 2)," & Environment.NewLine &
            "       @COHORT varchar(1)," & Environment.NewLine &
            "       @ACINAC varchar(1)," & Environment.NewLine &
            "       @AVELAG numeric(3, 0)," & Environment.NewLine &
            "       @CDAVEL numeric(3, 2)," & Environment.NewLine &
            "       @LIVARE varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @idExists INT;" & Environment.NewLine &
            "     SELECT @idExists = (SELECT Count(*)" & Environment.NewLine &
            "                         FROM belterex.IVMAAD" & Environment.NewLine &
            "                         WHERE ((CpBovin=@CpBovin) AND (NumBovin=@NumBovin)));" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@idExists=0)" & Environment.NewLine &
            "     BEGIN" & Environment.NewLine &
            "          INSERT INTO belterex.IVMAAD" & Environment.NewLine &
            "                 (CpBovin," & Environment.NewLine &
            "                  NumBovin," & Environment.NewLine &
            "                  RACEIN," & Environment.NewLine &
            "                  ANNEIN," & Environment.NewLine &
            "                  RANGIN," & Environment.NewLine &
            "                  IFNAIS," & Environment.NewLine &
            "                  CDIFNA," & Environment.NewLine &
            "                  CRSEVU," & Environment.NewLine &
            "                  CRSEVS," & Environment.NewLine &
            "                  CDCRSE," & Environment.NewLine &
            "                  DMSEVU," & Environment.NewLine &
            "                  DMSEVS," & Environment.NewLine &
            "                  CDDMSE," & Environment.NewLine &
            "                  DSSEVU," & Environment.NewLine &
            "                  DSSEVS," & Environment.NewLine &
            "                  CDDSSE," & Environment.NewLine &
            "                  IFVELA," & Environment.NewLine &
            "                  CDIFVE," & Environment.NewLine &
            "                  ALAITU," & Environment.NewLine &
            "                  ALAITS," & Environment.NewLine &
            "                  CDALAI," & Environment.NewLine &
            "                  MERPSU," & Environment.NewLine &
            "                  MERPSS," & Environment.NewLine &
            "                  CDMERP," & Environment.NewLine &
            "                  ISEVRE," & Environment.NewLine &
            "                  CDISEV," & Environment.NewLine &
            "                  IVMATE," & Environment.NewLine &
            "                  CDIVMA," & Environment.NewLine &
            "                  COHORT," & Environment.NewLine &
            "                  ACINAC," & Environment.NewLine &
            "                  AVELAG," & Environment.NewLine &
            "                  CDAVEL," & Environment.NewLine &
            "                  LIVARE)" & Environment.NewLine &
            "          VALUES" & Environment.NewLine &
            "                (@CpBovin," & Environment.NewLine &
            "                 @NumBovin," & Environment.NewLine &
            "                 @RACEIN," & Environment.NewLine &
            "                 @ANNEIN," & Environment.NewLine &
            "                 @RANGIN," & Environment.NewLine &
            "                 @IFNAIS," & Environment.NewLine &
            "                 @CDIFNA," & Environment.NewLine &
            "                 @CRSEVU," & Environment.NewLine &
            "                 @CRSEVS," & Environment.NewLine &
            "                 @CDCRSE," & Environment.NewLine &
            "                 @DMSEVU," & Environment.NewLine &
            "                 @DMSEVS," & Environment.NewLine &
            "                 @CDDMSE," & Environment.NewLine &
            "                 @DSSEVU," & Environment.NewLine &
            "                 @DSSEVS," & Environment.NewLine &
            "                 @CDDSSE," & Environment.NewLine &
            "                 @IFVELA," & Environment.NewLine &
            "                 @CDIFVE," & Environment.NewLine &
            "                 @ALAITU," & Environment.NewLine &
            "                 @ALAITS," & Environment.NewLine &
            "                 @CDALAI," & Environment.NewLine &
            "                 @MERPSU," & Environment.NewLine &
            "                 @MERPSS," & Environment.NewLine &
            "                 @CDMERP," & Environment.NewLine &
            "                 @ISEVRE," & Environment.NewLine &
            "                 @CDISEV," & Environment.NewLine &
            "                 @IVMATE," & Environment.NewLine &
            "                 @CDIVMA," & Environment.NewLine &
            "                 @COHORT," & Environment.NewLine &
            "                 @ACINAC," & Environment.NewLine &
            "                 @AVELAG," & Environment.NewLine &
            "                 @CDAVEL," & Environment.NewLine &
            "                 @LIVARE);" & Environment.NewLine &
            "     END" & Environment.NewLine &
            Environment.NewLine &
            "END"
         )

         ' IVPOEL
         EnqueueWithInfo(
            "ALTER PROCEDURE belterex.sp_SPTBCH_VS_IVPOEL" & Environment.NewLine &
            "       @CpBovin char(2)," & Environment.NewLine &
            "       @NumBovin varchar(12)," & Environment.NewLine &
            "       @RACEIN char(2)," & Environment.NewLine &
            "       @ANNEIN char(4)," & Environment.NewLine &
            "       @RANGIN char(2)," & Environment.NewLine &
            "       @DEESEV varchar(2)," & Environment.NewLine &
            "       @LADSEV varchar(2)," & Environment.NewLine &
            "       @LACSEV varchar(2)," & Environment.NewLine &
            "       @ARCSEV varchar(2)," & Environment.NewLine &
            "       @EPDSEV varchar(2)," & Environment.NewLine &
            "       @GRCSEV varchar(2)," & Environment.NewLine &
            "       @LODSEV varchar(2)," & Environment.NewLine &
            "       @LOBSEV varchar(2)," & Environment.NewLine &
            "       @LAHSEV varchar(2)," & Environment.NewLine &
            "       @DEVSEV varchar(2)," & Environment.NewLine &
            "       @TETSEV varchar(2)," & Environment.NewLine &
            "       @AAVSEV varchar(2)," & Environment.NewLine &
            "       @AARSEV varchar(2)," & Environment.NewLine &
            "       @REDSEV varchar(2)," & Environment.NewLine &
            "       @ETASEV varchar(2)," & Environment.NewLine &
            "       @LOCSEV varchar(2)," & Environment.NewLine &
            "       @LATSEV varchar(2)," & Environment.NewLine &
            "       @LAPSEV varchar(2)," & Environment.NewLine &
            "       @PPOSEV varchar(2)," & Environment.NewLine &
            "       @LIVARE varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @idExists INT;" & Environment.NewLine &
            "     SELECT @idExists = (SELECT Count(*)" & Environment.NewLine &
            "                         FROM belterex.IVPOEL" & Environment.NewLine &
            "                         WHERE ((CpBovin=@CpBovin) AND (NumBovin=@NumBovin)));" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@idExists=0)" & Environment.NewLine &
            "     BEGIN" & Environment.NewLine &
            "          INSERT INTO belterex.IVPOEL" & Environment.NewLine &
            "                 (CpBovin," & Environment.NewLine &
            "                  NumBovin," & Environment.NewLine &
            "                  RACEIN," & Environment.NewLine &
            "                  ANNEIN," & Environment.NewLine &
            "                  RANGIN," & Environment.NewLine &
            "                  DEESEV," & Environment.NewLine &
            "                  LADSEV," & Environment.NewLine &
            "                  LACSEV," & Environment.NewLine &
            "                  ARCSEV," & Environment.NewLine &
            "                  EPDSEV," & Environment.NewLine &
            "                  GRCSEV," & Environment.NewLine &
            "                  LODSEV," & Environment.NewLine &
            "                  LOBSEV," & Environment.NewLine &
            "                  LAHSEV," & Environment.NewLine &
            "                  DEVSEV," & Environment.NewLine &
            "                  TETSEV," & Environment.NewLine &
            "                  AAVSEV," & Environment.NewLine &
            "                  AARSEV," & Environment.NewLine &
            "                  REDSEV," & Environment.NewLine &
            "                  ETASEV," & Environment.NewLine &
            "                  LOCSEV," & Environment.NewLine &
            "                  LATSEV," & Environment.NewLine &
            "                  LAPSEV," & Environment.NewLine &
            "                  PPOSEV," & Environment.NewLine &
            "                  LIVARE)" & Environment.NewLine &
            "          VALUES" & Environment.NewLine &
            "                (@CpBovin," & Environment.NewLine &
            "                 @NumBovin," & Environment.NewLine &
            "                 @RACEIN," & Environment.NewLine &
            "                 @ANNEIN," & Environment.NewLine &
            "                 @RANGIN," & Environment.NewLine &
            "                 @DEESEV," & Environment.NewLine &
            "                 @LADSEV," & Environment.NewLine &
            "                 @LACSEV," & Environment.NewLine &
            "                 @ARCSEV," & Environment.NewLine &
            "                 @EPDSEV," & Environment.NewLine &
            "                 @GRCSEV," & Environment.NewLine &
            "                 @LODSEV," & Environment.NewLine &
            "                 @LOBSEV," & Environment.NewLine &
            "                 @LAHSEV," & Environment.NewLine &
            "                 @DEVSEV," & Environment.NewLine &
            "                 @TETSEV," & Environment.NewLine &
            "                 @AAVSEV," & Environment.NewLine &
            "                 @AARSEV," & Environment.NewLine &
            "                 @REDSEV," & Environment.NewLine &
            "                 @ETASEV," & Environment.NewLine &
            "                 @LOCSEV," & Environment.NewLine &
            "                 @LATSEV," & Environment.NewLine &
            "                 @LAPSEV," & Environment.NewLine &
            "                 @PPOSEV," & Environment.NewLine &
            "                 @LIVARE);" & Environment.NewLine &
            "     END" & Environment.NewLine &
            Environment.NewLine &
            "END"
         )

      End Sub

   End Class
End Namespace
