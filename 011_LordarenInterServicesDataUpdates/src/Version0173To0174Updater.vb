Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 173 to 174 by replacing the bodies of the three octave sync
    ''' procedures for geographic places, sites and companies. Every statement is ALTER PROCEDURE,
    ''' so all three procedures must already exist; on a database where one is missing, that
    ''' statement fails.
    ''' </summary>
    Friend NotInheritable Class Version0173To0174Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Every instance is built the same way: the base updater receives the worker returned by
        ''' InterServicesDataWorker.NewInstance, a new InterServicesDataChecker and the from/to
        ''' version pair, so no caller can set up this step differently. ALTER PROCEDURE replaces
        ''' each whole body, so an edit to any statement in FillSqlCommands must restate its full
        ''' parameter list and logic, and callers of the procedures must keep passing the listed
        ''' parameters.
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the versions before and after this step and must stay in
            ' line with the class name, since the next step starts from 174.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 173, 174)
        End Sub

        ''' <summary>
        ''' Queues three ALTER PROCEDURE texts in order: geographic places, sites, companies. Each
        ''' procedure upserts by key: a zero row count inserts every column, otherwise every non-key
        ''' column is overwritten. Actif is 1 for label 'Actif', 0 for 'Archivé', NULL for any other
        ''' label or NULL. The company flags work the same with 'Oui' and 'Non', except that NULL
        ''' gives 0. DateCessation takes the later of the economic and legal dates, treating NULL as
        ''' 1800-01-01 and preferring the economic one on ties: eco 2020-03-01 and legal 2021-06-15
        ''' give the legal date; both NULL give NULL.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            'Modifier la procédure stockée sp_Sync_LIEUGEOGRAPHIQUE
            EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_LIEUGEOGRAPHIQUE" & Environment.NewLine &
                            "  	@lg_id varchar(16)," & Environment.NewLine &
                            "  	@lg_entid varchar(16)," & Environment.NewLine &
                            "  	@lg_etaid varchar(16)," & Environment.NewLine &
                            "  	@lg_numid varchar(50)," & Environment.NewLine &
                            "  	@lg_codeidentification varchar(16)," & Environment.NewLine &
                            "  	@lg_clerdo varchar(50)," & Environment.NewLine &
                            "  	@lg_codeinterne varchar(50)," & Environment.NewLine &
                            "  	@lg_datecreatlg datetime," & Environment.NewLine &
                            "  	@lg_datecess datetime," & Environment.NewLine &
                            "  	@lg_motcess varchar(16)," & Environment.NewLine &
                            "  	@LgMotCessLibelle varchar(250)," & Environment.NewLine &
                            "  	@lg_note varchar(max)," & Environment.NewLine &
                            "  	@lg_notesval_ varchar(max)," & Environment.NewLine &
                            "    @lg_typact varchar(16)," & Environment.NewLine &
                            "    @LgTypeActLibelle varchar(250)," & Environment.NewLine &
                            "  	@lg_statfiche_ varchar(16)," & Environment.NewLine &
                            "  	@LgStatutLibelle varchar(250)," & Environment.NewLine &
                            "    @lg_crdt datetime," & Environment.NewLine &
                            "    @lg_creid varchar(16)," & Environment.NewLine &
                            "    @lg_upd datetime," & Environment.NewLine &
                            "    @lg_modid varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "	DECLARE @Actif bit;" & Environment.NewLine &
                            "    IF (@LgStatutLibelle='Actif') SET @Actif=1;" & Environment.NewLine &
                            "    IF (@LgStatutLibelle='Archivé') SET @Actif=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.LIEUGEOGRAPHIQUE WHERE LgId=@lg_id) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                            "    	(LgId," & Environment.NewLine &
                            "         LgEntId," & Environment.NewLine &
                            "         LgEtaId," & Environment.NewLine &
                            "         LgNumId," & Environment.NewLine &
                            "         LgCodeIdentification," & Environment.NewLine &
                            "         LgCleRDO," & Environment.NewLine &
                            "         LgCodeInterne," & Environment.NewLine &
                            "         LgDateCreat," & Environment.NewLine &
                            "         LgDateCess," & Environment.NewLine &
                            "         LgMotCess," & Environment.NewLine &
                            "         MotCessLibelle," & Environment.NewLine &
                            "         LgNote," & Environment.NewLine &
                            "         LgNotesVal," & Environment.NewLine &
                            "         LgTypAct," & Environment.NewLine &
                            "         TypActLibelle," & Environment.NewLine &
                            "         LgStatut," & Environment.NewLine &
                            "         StatutLibelle," & Environment.NewLine &
                            "         Actif," & Environment.NewLine &
                            "         LgCrDt," & Environment.NewLine &
                            "         LgCreId," & Environment.NewLine &
                            "         LgUpD," & Environment.NewLine &
                            "         LgModId)" & Environment.NewLine &
                            "    	VALUES" & Environment.NewLine &
                            "    	(@lg_id," & Environment.NewLine &
                            "  		 @lg_entid," & Environment.NewLine &
                            "  		 @lg_etaid," & Environment.NewLine &
                            "   		 @lg_numid," & Environment.NewLine &
                            "  		 @lg_codeidentification," & Environment.NewLine &
                            "  		 @lg_clerdo," & Environment.NewLine &
                            "  		 @lg_codeinterne," & Environment.NewLine &
                            "  		 @lg_datecreatlg," & Environment.NewLine &
                            "  		 @lg_datecess," & Environment.NewLine &
                            "  		 @lg_motcess," & Environment.NewLine &
                            "  		 @LgMotCessLibelle," & Environment.NewLine &
                            "  		 @lg_note," & Environment.NewLine &
                            "  		 @lg_notesval_," & Environment.NewLine &
                            "    	 @lg_typact," & Environment.NewLine &
                            "    	 @LgTypeActLibelle," & Environment.NewLine &
                            "  		 @lg_statfiche_," & Environment.NewLine &
                            "  		 @LgStatutLibelle," & Environment.NewLine &
                            "    	 @Actif," & Environment.NewLine &
                            "    	 @lg_crdt," & Environment.NewLine &
                            "    	 @lg_creid," & Environment.NewLine &
                            "   	 	 @lg_upd," & Environment.NewLine &
                            "    	 @lg_modid);" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                            "    	SET LgEntId=@lg_entid," & Environment.NewLine &
                            "            LgEtaId=@lg_etaid," & Environment.NewLine &
                            "            LgNumId=@lg_numid," & Environment.NewLine &
                            "            LgCodeIdentification=@lg_codeidentification," & Environment.NewLine &
                            "            LgCleRDO=@lg_clerdo," & Environment.NewLine &
                            "            LgCodeInterne=@lg_codeinterne," & Environment.NewLine &
                            "            LgDateCreat=@lg_datecreatlg," & Environment.NewLine &
                            "            LgDateCess=@lg_datecess," & Environment.NewLine &
                            "            LgMotCess=@lg_motcess," & Environment.NewLine &
                            "            MotCessLibelle=@LgMotCessLibelle," & Environment.NewLine &
                            "            LgNote=@lg_note," & Environment.NewLine &
                            "            LgNotesVal=@lg_notesval_," & Environment.NewLine &
                            "            LgTypAct=@lg_typact," & Environment.NewLine &
                            "            TypActLibelle=@LgTypeActLibelle," & Environment.NewLine &
                            "            LgStatut=@lg_statfiche_," & Environment.NewLine &
                            "            StatutLibelle=@LgStatutLibelle," & Environment.NewLine &
                            "            Actif=@Actif," & Environment.NewLine &
                            "            LgCrDt=@lg_crdt," & Environment.NewLine &
                            "            LgCreId=@lg_creid," & Environment.NewLine &
                            "            LgUpD=@lg_upd," & Environment.NewLine &
                            "            LgModId=@lg_modid" & Environment.NewLine &
                            "        WHERE LgId=@lg_id;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'Modifier la procédure stockée sp_Sync_LOCATION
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
                            "    IF (@StatutLibelle='Archivé') SET @Actif=0;" & Environment.NewLine &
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

            'Modifier la procédure stockée sp_Sync_ENTERPRISE
            EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_ENTERPRISE" & Environment.NewLine &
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
                            "    @entmodid varchar(16)," & Environment.NewLine &
                            "    @entprelevementauto_r44 varchar(16)," & Environment.NewLine &
                            "    @EntPrelAutoR44Libelle varchar(250)," & Environment.NewLine &
                            "    @entprelevementautocara_r44 varchar(16)," & Environment.NewLine &
                            "    @EntPrelAutoCaraR44Libelle varchar(250)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    DECLARE @DateCessation datetime;" & Environment.NewLine &
                            "    IF (ISNULL(@entdatecesseco_,'01/01/1800')>=ISNULL(@entdatecessjur_,'01/01/1800')) SET @DateCessation = @entdatecesseco_;" & Environment.NewLine &
                            "    IF (ISNULL(@entdatecessjur_,'01/01/1800')>ISNULL(@entdatecesseco_,'01/01/1800')) SET @DateCessation = @entdatecessjur_;" & Environment.NewLine &
                            Environment.NewLine &
                            "	DECLARE @Actif bit;" & Environment.NewLine &
                            "    IF (@EntStatFicheLibelle='Actif') SET @Actif=1;" & Environment.NewLine &
                            "    IF (@EntStatFicheLibelle='Archivé') SET @Actif=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "	DECLARE @PrelAutoR44 bit;" & Environment.NewLine &
                            "    IF (@EntPrelAutoR44Libelle='Oui') SET @PrelAutoR44=1;" & Environment.NewLine &
                            "    IF ((@EntPrelAutoR44Libelle='Non') OR (@EntPrelAutoR44Libelle IS NULL)) SET @PrelAutoR44=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "	DECLARE @PrelAutoCaraR44 bit;" & Environment.NewLine &
                            "    IF (@EntPrelAutoCaraR44Libelle='Oui') SET @PrelAutoCaraR44=1;" & Environment.NewLine &
                            "    IF ((@EntPrelAutoCaraR44Libelle='Non') OR (@EntPrelAutoCaraR44Libelle IS NULL)) SET @PrelAutoCaraR44=0;" & Environment.NewLine &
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
                            "    	 EntModId," & Environment.NewLine &
                            "    	 EntPrelAutoR44," & Environment.NewLine &
                            "    	 EntPrelAutoR44Libelle," & Environment.NewLine &
                            "    	 PrelAutoR44," & Environment.NewLine &
                            "    	 EntPrelAutoCaraR44," & Environment.NewLine &
                            "    	 EntPrelAutoCaraR44Libelle," & Environment.NewLine &
                            "    	 PrelAutoCaraR44)" & Environment.NewLine &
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
                            "    	 @entmodid," & Environment.NewLine &
                            "    	 @entprelevementauto_r44," & Environment.NewLine &
                            "    	 @EntPrelAutoR44Libelle," & Environment.NewLine &
                            "    	 @PrelAutoR44," & Environment.NewLine &
                            "    	 @entprelevementautocara_r44," & Environment.NewLine &
                            "    	 @EntPrelAutoCaraR44Libelle," & Environment.NewLine &
                            "    	 @PrelAutoCaraR44);" & Environment.NewLine &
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
                            "            EntModId=@entmodid," & Environment.NewLine &
                            "            EntPrelAutoR44=@entprelevementauto_r44," & Environment.NewLine &
                            "            EntPrelAutoR44Libelle=@EntPrelAutoR44Libelle," & Environment.NewLine &
                            "            PrelAutoR44=@PrelAutoR44," & Environment.NewLine &
                            "            EntPrelAutoCaraR44=@entprelevementautocara_r44," & Environment.NewLine &
                            "            EntPrelAutoCaraR44Libelle=@EntPrelAutoCaraR44Libelle," & Environment.NewLine &
                            "            PrelAutoCaraR44=@PrelAutoCaraR44" & Environment.NewLine &
                            "        WHERE EntId=@entid;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
