' Defines the update step from 107 to 108, which picks up where the step ending at 107 stops, and
' only queues SQL text through the base class, with FillSqlCommands as the one place that fills
' the queue. It adds two columns to octave.ENTERPRISE, then rewrites octave.sp_Sync_ENTERPRISE to
' take and store them, then creates the octave.HISTORY table, its two indexes and its own upsert
' procedure. The queue order carries dependencies: the procedure rewrite names the new columns,
' and the indexes and sp_Sync_HISTORY name the new table. Both procedures follow one pattern: an
' insert when no row has the key, otherwise an update of every other column.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' The base class supplies the Enqueue, EnqueueWithInfo, EnqueueCreateColumn and
  ''' EnqueueCreateIndex helpers used below, so this class contributes only its constructor
  ''' arguments and its list of commands.
  ''' </summary>
  Friend NotInheritable Class Version0107To0108Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Passes a fresh worker from InterServicesDataWorker.NewInstance, a new
    ''' InterServicesDataChecker and the pair 107 and 108. The first number equals the second one
    ''' that Version0106To0107Updater passes, which is how the two steps line up one after the
    ''' other.
    ''' </summary>
    Public Sub New()
      MyBase.New(InterServicesDataWorker.NewInstance(),
                 New InterServicesDataChecker(),
                 107,
                 108)
    End Sub

#Region " BaseClass Implementations "

    Protected Overrides Sub FillSqlCommands()
      ' Both new columns get the same sizes as the matching procedure parameters, varchar(16) for
      ' @entcodeape_ and varchar(250) for @EntCodeApeLibelle. Any value the procedure accepts
      ' therefore fits the column without truncation.
      MyBase.EnqueueCreateColumn("octave", "ENTERPRISE", "EntCodeApe", "varchar(16)", False)
      ' The ALTER that follows writes both columns in its INSERT and UPDATE lists, which is why
      ' they are queued first. In that script, the date '01/01/1800' that replaces NULL reads the
      ' same in month-first and day-first order and lies inside the datetime range, which starts
      ' in 1753. This keeps the comparison independent of the session's date format.
      MyBase.EnqueueCreateColumn("octave", "ENTERPRISE", "EntCodeApeLibelle", "varchar(250)", False)

      ' ALTER fails if sp_Sync_ENTERPRISE does not already exist, and it keeps the procedure's
      ' existing permissions. The new @entcodeape_ and @EntCodeApeLibelle parameters have no
      ' defaults, so every caller must now pass them or the call fails. DateCessation takes the
      ' later of the economic and legal cessation dates, with NULL counted as the oldest. If only
      ' one date is set, that one is used. If both are equal, that date is used, and if both are
      ' NULL, DateCessation stays NULL. Actif is 1 only for the label 'Actif' and 0 only for 'Inactif'.
      ' Any other label, or NULL, stores NULL. The row is matched on EntId: a missing row is
      ' inserted, and an existing one has every column overwritten, including the creation date
      ' and creator.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_ENTERPRISE" & Environment.NewLine &
                             "  	@entid varchar(16)," & Environment.NewLine &
                             "  	@entcodeid_ varchar(16)," & Environment.NewLine &
                             "  	@entsiren varchar(10)," & Environment.NewLine &
                             "  	@entnumagrin_ varchar(9)," & Environment.NewLine &
                             "  	@entnumdet_ varchar(255)," & Environment.NewLine &
                             "  	@entclerdo_ varchar(50)," & Environment.NewLine &
                             "  	@entcodeint_ varchar(50)," & Environment.NewLine &
                             "  	@entphone varchar(20)," & Environment.NewLine &
                             "  	@entfax varchar(20)," & Environment.NewLine &
                             "  	@entmobprinc_ varchar(20)," & Environment.NewLine &
                             "  	@entadrmailprinc_ varchar(100)," & Environment.NewLine &
                             "  	@entcorpname varchar(100)," & Environment.NewLine &
                             "  	@entshortcorpname_ varchar(38)," & Environment.NewLine &
                             "    @entformejur_ varchar(16)," & Environment.NewLine &
                             "    @EntFormeJurLibelle varchar(250)," & Environment.NewLine &
                             "  	@entdatecreaent_ datetime," & Environment.NewLine &
                             "  	@entdatecessjur_ datetime," & Environment.NewLine &
                             "  	@entdatecesseco_ datetime," & Environment.NewLine &
                             "    @entstatfiche_ varchar(16)," & Environment.NewLine &
                             "    @EntStatFicheLibelle varchar(250)," & Environment.NewLine &
                             "    @entcodeape_ varchar(16)," & Environment.NewLine &
                             "    @EntCodeApeLibelle varchar(250)," & Environment.NewLine &
                             "    @entcrdt datetime," & Environment.NewLine &
                             "    @entcreid varchar(16)," & Environment.NewLine &
                             "    @entupd datetime," & Environment.NewLine &
                             "    @entmodid varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "    DECLARE @DateCessation datetime;" & Environment.NewLine &
                             "    IF (ISNULL(@entdatecesseco_,'01/01/1800')>=ISNULL(@entdatecessjur_,'01/01/1800')) SET @DateCessation = @entdatecesseco_;" & Environment.NewLine &
                             "    IF (ISNULL(@entdatecessjur_,'01/01/1800')>ISNULL(@entdatecesseco_,'01/01/1800')) SET @DateCessation = @entdatecessjur_;" & Environment.NewLine &
                             Environment.NewLine &
                             "	DECLARE @Actif bit;" & Environment.NewLine &
                             "    IF (@EntStatFicheLibelle='Actif') SET @Actif=1;" & Environment.NewLine &
                             "    IF (@EntStatFicheLibelle='Inactif') SET @Actif=0;" & Environment.NewLine &
                             Environment.NewLine &
                             "	IF ((SELECT COUNT(*) FROM octave.ENTERPRISE WHERE EntId=@entid) = 0)" & Environment.NewLine &
                             "    	INSERT INTO octave.ENTERPRISE" & Environment.NewLine &
                             "    	(EntId," & Environment.NewLine &
                             "  		 EntCodeId," & Environment.NewLine &
                             "  		 EntSiren," & Environment.NewLine &
                             "  	 	 EntNumagrin," & Environment.NewLine &
                             "  		 EntNumDet," & Environment.NewLine &
                             "  		 EntCleRDO," & Environment.NewLine &
                             "  		 EntCodeInt," & Environment.NewLine &
                             "  		 EntPhone," & Environment.NewLine &
                             " 	 	 EntFax," & Environment.NewLine &
                             "  		 EntMobPrinc," & Environment.NewLine &
                             "  		 EntAdrMailPrinc," & Environment.NewLine &
                             "  		 EntCorpName," & Environment.NewLine &
                             "  		 EntShortCorpName," & Environment.NewLine &
                             "  	     EntFormeJur," & Environment.NewLine &
                             " 	     EntFormeJurLibelle," & Environment.NewLine &
                             "  		 EntDateCreaEnt," & Environment.NewLine &
                             "  		 EntDateCessJur," & Environment.NewLine &
                             "  		 EntDateCessEco," & Environment.NewLine &
                             "  		 DateCessation," & Environment.NewLine &
                             "  	     EntStatFiche," & Environment.NewLine &
                             "         EntStatFicheLibelle," & Environment.NewLine &
                             "  	     Actif," & Environment.NewLine &
                             "         EntCodeApe," & Environment.NewLine &
                             "         EntCodeApeLibelle," & Environment.NewLine &
                             "    	 EntCrDt," & Environment.NewLine &
                             "    	 EntCreId," & Environment.NewLine &
                             "    	 EntUpD," & Environment.NewLine &
                             "    	 EntModId)" & Environment.NewLine &
                             "    	VALUES" & Environment.NewLine &
                             "    	(@entid," & Environment.NewLine &
                             "  		 @entcodeid_," & Environment.NewLine &
                             "  		 @entsiren," & Environment.NewLine &
                             "   		 @entnumagrin_," & Environment.NewLine &
                             "  		 @entnumdet_," & Environment.NewLine &
                             "  		 @entclerdo_," & Environment.NewLine &
                             "  		 @entcodeint_," & Environment.NewLine &
                             "  		 @entphone," & Environment.NewLine &
                             "  		 @entfax," & Environment.NewLine &
                             "  		 @entmobprinc_," & Environment.NewLine &
                             "  		 @entadrmailprinc_," & Environment.NewLine &
                             "  		 @entcorpname," & Environment.NewLine &
                             "  		 @entshortcorpname_," & Environment.NewLine &
                             "    	 @entformejur_," & Environment.NewLine &
                             "    	 @EntFormeJurLibelle," & Environment.NewLine &
                             "  		 @entdatecreaent_," & Environment.NewLine &
                             "  		 @entdatecessjur_," & Environment.NewLine &
                             "  		 @entdatecesseco_," & Environment.NewLine &
                             "    	 @DateCessation," & Environment.NewLine &
                             "    	 @entstatfiche_," & Environment.NewLine &
                             "    	 @EntStatFicheLibelle," & Environment.NewLine &
                             "    	 @Actif," & Environment.NewLine &
                             "         @entcodeape_," & Environment.NewLine &
                             "         @EntCodeApeLibelle," & Environment.NewLine &
                             "    	 @entcrdt," & Environment.NewLine &
                             "    	 @entcreid," & Environment.NewLine &
                             "   	 	 @entupd," & Environment.NewLine &
                             "    	 @entmodid);" & Environment.NewLine &
                             "    ELSE" & Environment.NewLine &
                             "    	UPDATE octave.ENTERPRISE" & Environment.NewLine &
                             "    	SET EntCodeId=@entcodeid_," & Environment.NewLine &
                             "    	    EntSiren=@entsiren," & Environment.NewLine &
                             "    	    EntNumagrin=@entnumagrin_," & Environment.NewLine &
                             "    	    EntNumDet=@entnumdet_," & Environment.NewLine &
                             "            EntCleRDO=@entclerdo_," & Environment.NewLine &
                             "            EntCodeInt=@entcodeint_," & Environment.NewLine &
                             "            EntPhone=@entphone," & Environment.NewLine &
                             "            EntFax=@entfax," & Environment.NewLine &
                             "            EntMobPrinc=@entmobprinc_," & Environment.NewLine &
                             "            EntAdrMailPrinc=@entadrmailprinc_," & Environment.NewLine &
                             "            EntCorpName=@entcorpname," & Environment.NewLine &
                             "            EntShortCorpName=@entshortcorpname_," & Environment.NewLine &
                             "            EntFormeJur=@entformejur_," & Environment.NewLine &
                             "            EntFormeJurLibelle=@EntFormeJurLibelle," & Environment.NewLine &
                             "            EntDateCreaEnt=@entdatecreaent_," & Environment.NewLine &
                             "            EntDateCessJur=@entdatecessjur_," & Environment.NewLine &
                             "    	    EntDateCessEco=@entdatecesseco_," & Environment.NewLine &
                             "    	    DateCessation=@DateCessation," & Environment.NewLine &
                             "    	    EntStatFiche=@entstatfiche_," & Environment.NewLine &
                             "            EntStatFicheLibelle=@EntStatFicheLibelle," & Environment.NewLine &
                             "            Actif=@Actif," & Environment.NewLine &
                             "            EntCodeApe=@entcodeape_," & Environment.NewLine &
                             "            EntCodeApeLibelle=@EntCodeApeLibelle," & Environment.NewLine &
                             "            EntCrDt=@entcrdt," & Environment.NewLine &
                             "            EntCreId=@entcreid," & Environment.NewLine &
                             "            EntUpD=@entupd," & Environment.NewLine &
                             "            EntModId=@entmodid" & Environment.NewLine &
                             "        WHERE EntId=@entid;" & Environment.NewLine &
                             Environment.NewLine &
                             "END")

      ' Every column is NOT NULL, so a sp_Sync_HISTORY call with any NULL argument fails on insert
      ' or update. The char(16) columns pad shorter ids with trailing spaces. French_CI_AS makes
      ' comparisons on these columns, including the HisId match in sp_Sync_HISTORY, ignore case
      ' but not accents. HisId is the clustered primary key, and IGNORE_DUP_KEY = OFF makes a
      ' duplicate insert raise an error instead of being silently dropped. The table is placed ON
      ' [PRIMARY].
      MyBase.EnqueueWithInfo("CREATE TABLE octave.HISTORY (" & Environment.NewLine &
                             "  HisId char(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisType int NOT NULL," & Environment.NewLine &
                             "  HisDate datetime NOT NULL," & Environment.NewLine &
                             "  HisActId char(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisName varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisObjectId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisCreId char(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisModId char(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  HisCrDt datetime NOT NULL," & Environment.NewLine &
                             "  HisUpD datetime NOT NULL," & Environment.NewLine &
                             "  CONSTRAINT HISTORY_pk PRIMARY KEY CLUSTERED (HisId)" & Environment.NewLine &
                             "    WITH (" & Environment.NewLine &
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                             ")" & Environment.NewLine &
                             "ON [PRIMARY]")

      ' HISTORY_idx and HISTORY_idx2 cover the two id columns besides the key, HisActId and
      ' HisObjectId, so queries filtered on either can use an index. Both pass the same PRIMARY
      ' name that the table's ON clause uses, and both must come after the CREATE TABLE.
      MyBase.EnqueueCreateIndex("octave.HISTORY", "HISTORY_idx", "HisActId", "PRIMARY")
      ' HisObjectId is varchar(16) while HisActId is char(16), so ids stored in HisActId are
      ' space-padded and those in HisObjectId are not. Equality filters in SQL Server ignore
      ' trailing spaces, so the same id string matches in either column.
      MyBase.EnqueueCreateIndex("octave.HISTORY", "HISTORY_idx2", "HisObjectId", "PRIMARY")

      ' Unlike the ENTERPRISE script, this one uses CREATE, so it fails if sp_Sync_HISTORY already
      ' exists. None of the ten parameters has a default, so every one must be passed. Because
      ' HisId is the primary key, the COUNT(*) check sees either 0 or 1 rows. A call with an
      ' existing id overwrites every other column, HisCrDt and HisCreId included. Example: a
      ' second call with the same HisId but a new HisName updates the row instead of adding a new
      ' one.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_HISTORY" & Environment.NewLine &
                             "  	@hisid char(16)," & Environment.NewLine &
                             "  	@histype int," & Environment.NewLine &
                             "  	@hisdate datetime," & Environment.NewLine &
                             "  	@hisactid varchar(16)," & Environment.NewLine &
                             "  	@hisname varchar(250)," & Environment.NewLine &
                             "  	@hisobjectid varchar(16)," & Environment.NewLine &
                             "    @hiscrdt datetime," & Environment.NewLine &
                             "    @hiscreid varchar(16)," & Environment.NewLine &
                             "    @hisupd datetime," & Environment.NewLine &
                             "    @hismodid varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "	IF ((SELECT COUNT(*) FROM octave.HISTORY WHERE HisId=@hisid) = 0)" & Environment.NewLine &
                             "    	INSERT INTO octave.HISTORY" & Environment.NewLine &
                             "    	(HisId," & Environment.NewLine &
                             "  		 HisType," & Environment.NewLine &
                             "  		 HisDate," & Environment.NewLine &
                             "  	 	 HisActId," & Environment.NewLine &
                             "  		 HisName," & Environment.NewLine &
                             "  		 HisObjectId," & Environment.NewLine &
                             "    	 HisCrDt," & Environment.NewLine &
                             "    	 HisCreId," & Environment.NewLine &
                             "    	 HisUpD," & Environment.NewLine &
                             "    	 HisModId)" & Environment.NewLine &
                             "    	VALUES" & Environment.NewLine &
                             "    	(@hisid," & Environment.NewLine &
                             "  		 @histype," & Environment.NewLine &
                             "  		 @hisdate," & Environment.NewLine &
                             "   		 @hisactid," & Environment.NewLine &
                             "  		 @hisname," & Environment.NewLine &
                             "  		 @hisobjectid," & Environment.NewLine &
                             "    	 @hiscrdt," & Environment.NewLine &
                             "    	 @hiscreid," & Environment.NewLine &
                             "   	 	 @hisupd," & Environment.NewLine &
                             "    	 @hismodid);" & Environment.NewLine &
                             "    ELSE" & Environment.NewLine &
                             "    	UPDATE octave.HISTORY" & Environment.NewLine &
                             "    	SET HisType=@histype," & Environment.NewLine &
                             "    	    HisDate=@hisdate," & Environment.NewLine &
                             "    	    HisActId=@hisactid," & Environment.NewLine &
                             "    	    HisName=@hisname," & Environment.NewLine &
                             "            HisObjectId=@hisobjectid," & Environment.NewLine &
                             "            HisCrDt=@hiscrdt," & Environment.NewLine &
                             "            HisCreId=@hiscreid," & Environment.NewLine &
                             "            HisUpD=@hisupd," & Environment.NewLine &
                             "            HisModId=@hismodid" & Environment.NewLine &
                             "        WHERE HisId=@hisid;" & Environment.NewLine &
                             Environment.NewLine &
                             "END")

    End Sub

#End Region

  End Class

End Namespace
