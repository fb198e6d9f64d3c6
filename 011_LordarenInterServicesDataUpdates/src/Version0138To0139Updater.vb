' Queues SQL for the base SQL Server updater, which is built with a fresh InterServices data
' worker and checker and the version numbers 138 and 139. The only override, FillSqlCommands, adds
' its statements in a fixed order. First comes the LOCATION work: ApetLibelle is widened and
' octave.sp_Sync_LOCATION is redefined. Then cleanup follows: the LOCATION entry in SUIVI_MAJ is
' deleted and the LOCATION table is truncated. The class keeps no fields of its own, so everything
' it produces goes through the inherited Enqueue and EnqueueWithInfo calls.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Data

Namespace Lordaren.InterServices.Data.Updates

	Friend NotInheritable Class Version0138To0139Updater
		Inherits BaseSqlServerUpdater

#Region " Constructor "

		Public Sub New()
			' Each instance asks InterServicesDataWorker.NewInstance() for its own worker and
			' creates a new InterServicesDataChecker. The numbers 138 and 139 are handed to the
			' base constructor as the pair of versions this step is tied to.
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 138, 139)
		End Sub

#End Region

#Region " BaseSqlServerUpdater Methods "

		''' <summary>
		''' The column and procedure changes are added before the cleanup statements, so LOCATION is
		''' emptied only after its schema and sync procedure are already in their new form.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			Correct_LOCATION()
			' Only SUIVI_MAJ rows whose TableName is exactly 'LOCATION' are deleted, and rows for
			' other tables stay. Together with the truncate below, LOCATION is left with no rows
			' and no SUIVI_MAJ entry.
			Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='LOCATION';")
			' TRUNCATE TABLE removes every row in one statement rather than row by row. SQL Server
			' refuses it when another table references LOCATION through a foreign key, and this
			' step then fails.
			Enqueue("TRUNCATE TABLE octave.LOCATION;")
		End Sub

		''' <summary>
		''' Applies the LOCATION changes in two parts: the column width first, then the procedure.
		''' The procedure text is built as one string with Environment.NewLine between its lines,
		''' and it is queued through EnqueueWithInfo rather than Enqueue.
		''' </summary>
		Private Sub Correct_LOCATION()
			' Widens ApetLibelle to varchar(250), the same width as the @ApetLibelle parameter of
			' the procedure redefined next. Values of up to 250 characters passed to the upsert
			' can then be stored in the column.
			Enqueue("ALTER TABLE octave.LOCATION ALTER COLUMN ApetLibelle varchar(250);")
			' ALTER PROCEDURE replaces an existing sp_Sync_LOCATION and fails if none exists. The
			' body is an upsert keyed on LocId: when COUNT(*) for @locid is 0 a row is inserted,
			' otherwise every column except LocId is overwritten, LocCrDt and LocCreId included.
			' Actif is derived from @StatutLibelle: 'Actif' gives 1, 'Inactif' gives 0, and any
			' other value, such as NULL or 'Suspendu', leaves @Actif NULL, so that NULL is what
			' gets stored. The @locsiren parameter is written to the LocSiret column.
			EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_LOCATION" & Environment.NewLine &
				"  	@locid varchar(16)," & Environment.NewLine &
				"  	@locentid varchar(16)," & Environment.NewLine &
				"  	@locetabid_ varchar(16)," & Environment.NewLine &
				"  	@locsiren varchar(14)," & Environment.NewLine &
				"  	@locnumagrite_ varchar(12)," & Environment.NewLine &
				"  	@loccodeinterne_ varchar(50)," & Environment.NewLine &
				"  	@locclerdo_ varchar(50)," & Environment.NewLine &
				"    @loctypeetablissement_ varchar(16)," & Environment.NewLine &
				"    @TypeEtablissementLibelle varchar(250)," & Environment.NewLine &
				"    @loccateg_ varchar(16)," & Environment.NewLine &
				"    @CategLibelle varchar(250)," & Environment.NewLine &
				"    @locapet_ varchar(16)," & Environment.NewLine &
				"    @ApetLibelle varchar(250)," & Environment.NewLine &
				"  	@locdatecreationetab_ datetime," & Environment.NewLine &
				"  	@locdatecessation_ datetime," & Environment.NewLine &
				"  	@locmotifcessation_ varchar(16)," & Environment.NewLine &
				"  	@MotifCessationLibelle varchar(250)," & Environment.NewLine &
				"  	@locstatfiche_ varchar(16)," & Environment.NewLine &
				"  	@StatutLibelle varchar(250)," & Environment.NewLine &
				"  	@locnotes_ varchar(max)," & Environment.NewLine &
				"  	@locnotesval_ varchar(max)," & Environment.NewLine &
				"    @locname varchar(100)," & Environment.NewLine &
				"    @locphone varchar(20)," & Environment.NewLine &
				"    @locmobile_ varchar(20)," & Environment.NewLine &
				"    @locfax varchar(20)," & Environment.NewLine &
				"    @locemail_ varchar(100)," & Environment.NewLine &
				"    @loccrdt datetime," & Environment.NewLine &
				"    @loccreid varchar(16)," & Environment.NewLine &
				"    @locupd datetime," & Environment.NewLine &
				"    @locmodid varchar(16)" & Environment.NewLine &
				"AS" & Environment.NewLine &
				"BEGIN" & Environment.NewLine &
				Environment.NewLine &
				"	DECLARE @Actif bit;" & Environment.NewLine &
				"    IF (@StatutLibelle='Actif') SET @Actif=1;" & Environment.NewLine &
				"    IF (@StatutLibelle='Inactif') SET @Actif=0;" & Environment.NewLine &
				Environment.NewLine &
				"	IF ((SELECT COUNT(*) FROM octave.[LOCATION] WHERE LocId=@locid) = 0)" & Environment.NewLine &
				"    	INSERT INTO octave.[LOCATION]" & Environment.NewLine &
				"    	(LocId," & Environment.NewLine &
				"         LocEntId," & Environment.NewLine &
				"         LocEtabId," & Environment.NewLine &
				"         LocSiret," & Environment.NewLine &
				"         LocNumagrit," & Environment.NewLine &
				"         LocCodeInterne," & Environment.NewLine &
				"         LocCleRdo," & Environment.NewLine &
				"         LocTypeEtablissement," & Environment.NewLine &
				"         TypeEtablissementLibelle," & Environment.NewLine &
				"         LocCateg," & Environment.NewLine &
				"         CategLibelle," & Environment.NewLine &
				"         LocApet," & Environment.NewLine &
				"         ApetLibelle," & Environment.NewLine &
				"         LocDateCreationEtab," & Environment.NewLine &
				"         LocDateCessation," & Environment.NewLine &
				"         LocMotifCessation," & Environment.NewLine &
				"         MotifCessationLibelle," & Environment.NewLine &
				"         LocStatut," & Environment.NewLine &
				"         StatutLibelle," & Environment.NewLine &
				"         Actif," & Environment.NewLine &
				"         LocNotes," & Environment.NewLine &
				"         LocNotesVal," & Environment.NewLine &
				"         LocName," & Environment.NewLine &
				"         LocPhone," & Environment.NewLine &
				"         LocMobile," & Environment.NewLine &
				"         LocFax," & Environment.NewLine &
				"         LocEmail," & Environment.NewLine &
				"         LocCrDt," & Environment.NewLine &
				"         LocCreId," & Environment.NewLine &
				"         LocUpd," & Environment.NewLine &
				"         LocModId)" & Environment.NewLine &
				"    	VALUES" & Environment.NewLine &
				"    	(@locid," & Environment.NewLine &
				"  		 @locentid," & Environment.NewLine &
				"  		 @locetabid_," & Environment.NewLine &
				"   		 @locsiren," & Environment.NewLine &
				"  		 @locnumagrite_," & Environment.NewLine &
				"  		 @loccodeinterne_," & Environment.NewLine &
				"  		 @locclerdo_," & Environment.NewLine &
				"  		 @loctypeetablissement_," & Environment.NewLine &
				"  		 @TypeEtablissementLibelle," & Environment.NewLine &
				"  		 @loccateg_," & Environment.NewLine &
				"  		 @CategLibelle," & Environment.NewLine &
				"         @locapet_," & Environment.NewLine &
				"         @ApetLibelle," & Environment.NewLine &
				"  		 @locdatecreationetab_," & Environment.NewLine &
				"  		 @locdatecessation_," & Environment.NewLine &
				"    	 @locmotifcessation_," & Environment.NewLine &
				"    	 @MotifCessationLibelle," & Environment.NewLine &
				"  		 @locstatfiche_," & Environment.NewLine &
				"         @StatutLibelle," & Environment.NewLine &
				"         @Actif," & Environment.NewLine &
				"         @locnotes_," & Environment.NewLine &
				"         @locnotesval_," & Environment.NewLine &
				"         @locname," & Environment.NewLine &
				"  		 @locphone," & Environment.NewLine &
				"         @locmobile_," & Environment.NewLine &
				"         @locfax," & Environment.NewLine &
				"         @locemail_," & Environment.NewLine &
				"    	 @loccrdt," & Environment.NewLine &
				"    	 @loccreid," & Environment.NewLine &
				"   	 	 @locupd," & Environment.NewLine &
				"    	 @locmodid);" & Environment.NewLine &
				"    ELSE" & Environment.NewLine &
				"    	UPDATE octave.[LOCATION]" & Environment.NewLine &
				"    	SET LocEntId=@locentid," & Environment.NewLine &
				"            LocEtabId=@locetabid_," & Environment.NewLine &
				"            LocSiret=@locsiren," & Environment.NewLine &
				"            LocNumagrit=@locnumagrite_," & Environment.NewLine &
				"            LocCodeInterne=@loccodeinterne_," & Environment.NewLine &
				"            LocCleRdo=@locclerdo_," & Environment.NewLine &
				"            LocTypeEtablissement=@loctypeetablissement_," & Environment.NewLine &
				"            TypeEtablissementLibelle=@TypeEtablissementLibelle," & Environment.NewLine &
				"            LocCateg=@loccateg_," & Environment.NewLine &
				"            CategLibelle=@CategLibelle," & Environment.NewLine &
				"            LocApet=@locapet_," & Environment.NewLine &
				"            ApetLibelle=@ApetLibelle," & Environment.NewLine &
				"            LocDateCreationEtab=@locdatecreationetab_," & Environment.NewLine &
				"            LocDateCessation=@locdatecessation_," & Environment.NewLine &
				"            LocMotifCessation=@locmotifcessation_," & Environment.NewLine &
				"            MotifCessationLibelle=@MotifCessationLibelle," & Environment.NewLine &
				"            LocStatut=@locstatfiche_," & Environment.NewLine &
				"            StatutLibelle=@StatutLibelle," & Environment.NewLine &
				"            Actif=@Actif," & Environment.NewLine &
				"            LocNotes=@locnotes_," & Environment.NewLine &
				"            LocNotesVal=@locnotesval_," & Environment.NewLine &
				"            LocName=@locname," & Environment.NewLine &
				"            LocPhone=@locphone," & Environment.NewLine &
				"            LocMobile=@locmobile_," & Environment.NewLine &
				"            LocFax=@locfax," & Environment.NewLine &
				"            LocEmail=@locemail_," & Environment.NewLine &
				"            LocCrDt=@loccrdt," & Environment.NewLine &
				"            LocCreId=@loccreid," & Environment.NewLine &
				"            LocUpd=@locupd," & Environment.NewLine &
				"            LocModId=@locmodid" & Environment.NewLine &
				"        WHERE LocId=@locid;" & Environment.NewLine &
				Environment.NewLine &
				"END")
		End Sub

#End Region

	End Class

End Namespace
