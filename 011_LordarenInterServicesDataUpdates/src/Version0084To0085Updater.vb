' Builds the SQL Server statements of the 84-to-85 updater step. FillSqlCommands runs one private
' builder per object group, and each builder passes DDL text to the inherited Enqueue,
' EnqueueWithInfo and EnqueueCreateIndex helpers. Nettoyage first removes the old ENTERPRISE table
' with its view and four procedures. The later builders rebuild ENTERPRISE beside a new
' ENTERPRISE_ADRESSE table and a schema-bound view over both, then add ACTOR, SUIVI_MAJ, PRODUCT
' and TARIF_PRODUIT. Each of the six tables gets a sp_Sync_ procedure that inserts when its key is
' absent and updates otherwise, plus read procedures. The builders share no state; they are tied
' together only by call order, which follows the dependencies between the SQL objects.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' The class is NotInheritable and Friend, so it is never subclassed and is visible only inside
    ''' its assembly. It declares no fields of its own. All it adds to the base updater are the
    ''' constructor arguments and the statements that FillSqlCommands produces.
    ''' </summary>
    Friend NotInheritable Class Version0084To0085Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments. Every dependency is built here and passed up. Each construction
        ''' calls InterServicesDataWorker.NewInstance and creates a new InterServicesDataChecker.
        ''' </summary>
        Public Sub New()
            ' The integers 84 and 85 go to the base constructor in that order, matching the digits
            ' of the class name. The DROP statements in Nettoyage need the old ENTERPRISE objects
            ' to exist, so the script as a whole succeeds only on a database that still has them.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       84, 85)
        End Sub


        ''' <summary>
        ''' Builds the whole script by calling the builders in an order the SQL depends on. The
        ''' drops come first because CREATE TABLE, CREATE VIEW and CREATE PROCEDURE fail on a name
        ''' that is already taken, and three of the dropped procedure names are created again later.
        ''' Both tables that the view reads must exist before CREATE VIEW, and the procedures that
        ''' read the view must come after it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Must run before Create_ENTERPRISE and Create_V_ENTERPRISE_AS_TIERS. Those builders
            ' reuse the names ENTERPRISE, V_ENTERPRISE_As_Tiers, sp_get_ENTERPRISE_CodeOctave,
            ' sp_get_ENTERPRISE_Id and sp_get_ENTERPRISE_NumDet.
            Nettoyage()
            ' ACTOR stands alone: no other statement in this script names it. Moving this call
            ' elsewhere in the sequence would not change whether the other statements succeed.
            Create_ACTOR()
            ' Recreates ENTERPRISE under the name Nettoyage freed, with its indexes and
            ' sp_Sync_ENTERPRISE. It must come before the view, which selects from this table.
            Create_ENTERPRISE()
            ' ENTERPRISE_ADRESSE declares no foreign key to ENTERPRISE, so either table could be
            ' created first. Both must exist before the view that joins them.
            Create_ENTERPRISE_ADRESSE()
            ' The view and the three procedures that read it come after both tables, because
            ' CREATE VIEW resolves the tables it names when it runs. A lookup procedure created
            ' before the view would have nothing to read.
            Create_V_ENTERPRISE_AS_TIERS()
            ' SUIVI_MAJ is a standalone table keyed by a table name. No other object in this
            ' script reads or writes it.
            Create_SUIVI_MAJ()
            ' PRODUCT does not have to precede TARIF_PRODUIT. The price table refers to products
            ' only through its TpProduit column, and no foreign key is declared between them.
            Create_PRODUCT()
            ' TARIF_PRODUIT is created last. Its table, indexes and procedures refer only to its
            ' own columns, so they would succeed at any point in the sequence.
            Create_TARIF_PRODUIT()
        End Sub


        ''' <summary>
        ''' Drops the previous ENTERPRISE objects so the later builders can create replacements
        ''' under the same names. None of the DROP statements uses IF EXISTS, so each named object
        ''' must be present or that statement fails. The view and the four procedures go before the
        ''' table, so nothing created here is left referring to a table that no longer exists.
        ''' </summary>
        Private Sub Nettoyage()
            ' Empties ENTERPRISE before the table is dropped. No row is copied anywhere, so the
            ' rebuilt ENTERPRISE table starts empty.
            Enqueue("TRUNCATE TABLE octave.ENTERPRISE;")
            ' The view is dropped before the table. If the old view were schema-bound like its
            ' replacement, DROP TABLE would refuse to run while it existed. Dropping it also frees
            ' the name for the CREATE VIEW in Create_V_ENTERPRISE_AS_TIERS.
            Enqueue("DROP VIEW [octave].[V_ENTERPRISE_As_Tiers];")
            ' Frees this name so Create_V_ENTERPRISE_AS_TIERS can create a procedure of the same
            ' name that searches the new view by CodeOctave.
            Enqueue("DROP PROCEDURE [octave].[sp_get_ENTERPRISE_CodeOctave];")
            ' Also recreated later, reading the new view by ExternalTableId. Leaving it in place
            ' would make that CREATE PROCEDURE fail.
            Enqueue("DROP PROCEDURE [octave].[sp_get_ENTERPRISE_Id];")
            ' Its replacement searches the new view by NumDetenteur and is created in the same
            ' builder as the view.
            Enqueue("DROP PROCEDURE [octave].[sp_get_ENTERPRISE_NumDet];")
            ' Unlike the three lookups, this name is not created again by any builder in this
            ' script. sp_Sync_ENTERPRISE is the only ENTERPRISE write procedure the script
            ' creates.
            Enqueue("DROP PROCEDURE [octave].[sp_Insert_ENTERPRISE];")
            ' Runs last in the cleanup, after every dependent object named above is gone.
            ' Create_ENTERPRISE then creates the table again.
            Enqueue("DROP TABLE [octave].[ENTERPRISE];")
        End Sub

#Region " Table ACTOR "

        ''' <summary>
        ''' Creates the ACTOR table, two indexes on its creator and modifier ids, an
        ''' insert-or-update procedure and two readers. ActId is the only key, and French_CI_AS
        ''' makes comparisons case-insensitive. So 'ab12' and 'AB12' collide on ACTOR_pk, and every
        ''' procedure here treats them as the same actor.
        ''' </summary>
        Private Sub Create_ACTOR()
            ' NomPrenom is NOT NULL and has no default; sp_Sync_ACTOR computes it, so any other
            ' insert path must supply it. Its varchar(100) holds the longest possible result: 50
            ' characters of name, one space and 30 of first name make 81. All four audit columns,
            ' ActCreId, ActCrDt, ActModId and ActUpD, are mandatory.
            EnqueueWithInfo("CREATE TABLE octave.ACTOR (" & Environment.NewLine &
                            "  [ActId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [ActName] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [ActFstName] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ActCode] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ActFunction] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ActMail] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ActWinLogin] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NomPrenom] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [ActCreId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [ActCrDt] datetime NOT NULL," & Environment.NewLine &
                            "  [ActModId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [ActUpD] datetime NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [ACTOR_pk] PRIMARY KEY CLUSTERED ([ActId])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Non-unique index on ActCreId. The last argument matches the ON [PRIMARY] filegroup
            ' that the CREATE TABLE above uses.
            EnqueueCreateIndex("octave.ACTOR", "ACTOR_idx1", "ActCreId", "PRIMARY")
            ' Companion index on ActModId. ENTERPRISE, PRODUCT and TARIF_PRODUIT each get the same
            ' creator and modifier pair.
            EnqueueCreateIndex("octave.ACTOR", "ACTOR_idx2", "ActModId", "PRIMARY")
            ' Upsert keyed on ActId: a COUNT of zero inserts, anything else updates. The UPDATE
            ' rewrites every other column, ActCreId and ActCrDt included, with the values passed
            ' in. NomPrenom is computed: name, a space and first name, trimmed at both ends. With
            ' ActName 'AA' and ActFstName NULL the text is 'AA ', which is trimmed to 'AA'. With
            ' ActFstName 'BB' it is 'AA BB'. A NULL ActName still gives a non-NULL NomPrenom, but
            ' the NOT NULL ActName column rejects the row.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_ACTOR" & Environment.NewLine &
                            "	@actid varchar(16)," & Environment.NewLine &
                            "    @actname varchar(50)," & Environment.NewLine &
                            "	@actfstname varchar(30)," & Environment.NewLine &
                            "    @actcode varchar(20)," & Environment.NewLine &
                            "    @actfunction varchar(30)," & Environment.NewLine &
                            "    @actmail varchar(100)," & Environment.NewLine &
                            "    @actwinlogin varchar(250)," & Environment.NewLine &
                            "    @actcreid varchar(16)," & Environment.NewLine &
                            "    @actcrdt datetime," & Environment.NewLine &
                            "    @actmodid varchar(16)," & Environment.NewLine &
                            "    @actupd datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    DECLARE @NomPrenom varchar(100);" & Environment.NewLine &
                            "	SET @NomPrenom = RTRIM(LTRIM(ISNULL(@actname,'') + ' ' + ISNULL(@actfstname,'')));" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.ACTOR WHERE ActId=@actid) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.ACTOR" & Environment.NewLine &
                            "    	(ActId," & Environment.NewLine &
                            "    	 ActName," & Environment.NewLine &
                            "    	 ActFstName," & Environment.NewLine &
                            "    	 ActCode," & Environment.NewLine &
                            "    	 ActFunction," & Environment.NewLine &
                            "    	 ActMail," & Environment.NewLine &
                            "    	 ActWinLogin," & Environment.NewLine &
                            "    	 NomPrenom," & Environment.NewLine &
                            "         ActCreId," & Environment.NewLine &
                            "         ActCrDt," & Environment.NewLine &
                            "         ActModId," & Environment.NewLine &
                            "         ActUpD)" & Environment.NewLine &
                            "   		 VALUES" & Environment.NewLine &
                            "    	(@actid," & Environment.NewLine &
                            "    	 @actname," & Environment.NewLine &
                            "    	 @actfstname," & Environment.NewLine &
                            "    	 @actcode," & Environment.NewLine &
                            "    	 @actfunction," & Environment.NewLine &
                            "    	 @actmail," & Environment.NewLine &
                            "    	 @actwinlogin," & Environment.NewLine &
                            "    	 @NomPrenom," & Environment.NewLine &
                            "         @actcreid," & Environment.NewLine &
                            "         @actcrdt," & Environment.NewLine &
                            "         @actmodid," & Environment.NewLine &
                            "         @actupd);" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.ACTOR" & Environment.NewLine &
                            "    	SET ActName=@actname," & Environment.NewLine &
                            "    	    ActFstName=@actfstname," & Environment.NewLine &
                            "    	    ActCode=@actcode," & Environment.NewLine &
                            "    	    ActFunction=@actfunction," & Environment.NewLine &
                            "    	    ActMail=@actmail," & Environment.NewLine &
                            "    	    ActWinLogin=@actwinlogin," & Environment.NewLine &
                            "    	    NomPrenom=@NomPrenom," & Environment.NewLine &
                            "            ActCreId=@actcreid," & Environment.NewLine &
                            "            ActCrDt=@actcrdt," & Environment.NewLine &
                            "            ActModId=@actmodid," & Environment.NewLine &
                            "            ActUpD=@actupd" & Environment.NewLine &
                            "        WHERE ActId=@actid;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Returns the ACTOR row with a matching key, or an empty result. ActId is the primary
            ' key, so at most one row comes back, matched case-insensitively. SELECT * returns the
            ' columns in table order, so changing ACTOR's columns changes what readers receive.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ACTOR_Id" & Environment.NewLine &
                            "       @ActId varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.ACTOR" & Environment.NewLine &
                            "     WHERE ActId=@ActId;" & Environment.NewLine &
                            "END")
            ' Returns every ACTOR row with no filter and no ORDER BY. Row order is whatever SQL
            ' Server produces, so callers must not depend on it. An empty table gives an empty
            ' result.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_getcol_ACTOR_All" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.ACTOR;" & Environment.NewLine &
                            "END")
        End Sub

#End Region


#Region " Table ENTERPRISE "

        ''' <summary>
        ''' Rebuilds ENTERPRISE with eight secondary indexes and sp_Sync_ENTERPRISE. The view over
        ''' this table and its lookup procedures are created separately, in
        ''' Create_V_ENTERPRISE_AS_TIERS, once ENTERPRISE_ADRESSE exists.
        ''' </summary>
        Private Sub Create_ENTERPRISE()
            ' EntId is the clustered primary key, used by the sync and by sp_get_ENTERPRISE_Id.
            ' EntCodeId carries the UNIQUE constraint ENTERPRISE_uq, whose index also serves
            ' sp_get_ENTERPRISE_CodeOctave through the view. DateCessation and Actif have no
            ' defaults, and sp_Sync_ENTERPRISE derives both. Any writer that does not go through
            ' it must compute them itself, and the NOT NULL on Actif makes that mandatory.
            EnqueueWithInfo("CREATE TABLE octave.ENTERPRISE (" & Environment.NewLine &
                            "  [EntId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntCodeId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntSiren] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntNumagrin] varchar(9) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntNumDet] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCleRDO] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCodeInt] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntPhone] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntFax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntMobPrinc] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntAdrMailPrinc] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCorpName] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntShortCorpName] varchar(38) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntFormeJur] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntFormeJurLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntDateCreaEnt] datetime NULL," & Environment.NewLine &
                            "  [EntDateCessJur] datetime NULL," & Environment.NewLine &
                            "  [EntDateCessEco] datetime NULL," & Environment.NewLine &
                            "  [DateCessation] datetime NULL," & Environment.NewLine &
                            "  [EntStatFiche] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntStatFicheLibelle] varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [Actif] bit NOT NULL," & Environment.NewLine &
                            "  [EntCrDt] datetime NOT NULL," & Environment.NewLine &
                            "  [EntCreId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntUpD] datetime NOT NULL," & Environment.NewLine &
                            "  [EntModId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [ENTERPRISE_pk] PRIMARY KEY CLUSTERED ([EntId])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                            "  CONSTRAINT [ENTERPRISE_uq] UNIQUE ([EntCodeId])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Plain index on EntNumDet, which sp_get_ENTERPRISE_NumDet filters on through the
            ' view's NumDetenteur column. It is not unique, so several enterprises can share a
            ' value, and NULLs are allowed.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx1", "[EntNumDet]", "PRIMARY")
            ' EntSiren is indexed without uniqueness, so two enterprises may carry the same value.
            ' The column is nullable, and NULL rows are indexed too.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx2", "[EntSiren]", "PRIMARY")
            ' EntNumagrin is a nullable varchar(9). A non-unique index like this one accepts any
            ' number of NULL rows.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx3", "[EntNumagrin]", "PRIMARY")
            ' EntCleRDO here and EntCodeInt on the next line are varchar(50) and indexed without
            ' uniqueness. Duplicate values across enterprises are stored as given.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx4", "[EntCleRDO]", "PRIMARY")
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx5", "[EntCodeInt]", "PRIMARY")
            ' Creator and modifier id indexes, the same pair that ACTOR, PRODUCT and TARIF_PRODUIT
            ' receive.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx6", "[EntCreId]", "PRIMARY")
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx7", "[EntModId]", "PRIMARY")
            ' Index on the bit column Actif. Written through sp_Sync_ENTERPRISE, it can hold only
            ' 0 or 1.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx8", "[Actif]", "PRIMARY")
            ' Insert-or-update keyed on EntId: a count of zero inserts, anything else updates. The
            ' UPDATE branch rewrites every column except EntId, including EntCrDt and EntCreId, so
            ' the stored creation values are replaced by whatever the caller passes. EntCodeId is
            ' unique, so a code already held by another EntId makes either branch fail on
            ' ENTERPRISE_uq. DateCessation takes the later of the legal and economic cessation
            ' dates, with a NULL date counting as 01/01/1800. That literal reads as the same day
            ' under either day-month or month-day DATEFORMAT, and it lies inside the datetime
            ' range, which starts in 1753. With both dates NULL, DateCessation stays
            ' NULL. With the legal date NULL and the economic date set, it
            ' takes the economic date. Actif is 1 only for the label 'Actif' and 0 only for
            ' 'Inactif'. Any other label, NULL included, leaves @Actif NULL, and the NOT NULL
            ' Actif column then rejects the INSERT or UPDATE.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_ENTERPRISE" & Environment.NewLine &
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
                            "    @entcrdt datetime," & Environment.NewLine &
                            "    @entcreid varchar(16)," & Environment.NewLine &
                            "    @entupd datetime," & Environment.NewLine &
                            "    @entmodid varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    DECLARE @DateCessation datetime;" & Environment.NewLine &
                            "    IF (ISNULL(@entdatecesseco_,'01/01/1800')>ISNULL(@entdatecessjur_,'01/01/1800')) SET @DateCessation = @entdatecesseco_;" & Environment.NewLine &
                            "    IF (ISNULL(@entdatecessjur_,'01/01/1800')>=ISNULL(@entdatecesseco_,'01/01/1800')) SET @DateCessation = @entdatecessjur_;" & Environment.NewLine &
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
                            "            EntCrDt=@entcrdt," & Environment.NewLine &
                            "            EntCreId=@entcreid," & Environment.NewLine &
                            "            EntUpD=@entupd," & Environment.NewLine &
                            "            EntModId=@entmodid" & Environment.NewLine &
                            "        WHERE EntId=@entid;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

#End Region


#Region " Table ENTERPRISE_ADRESSE "

        ''' <summary>
        ''' Creates the address table keyed by enterprise and address type, plus its upsert and a
        ''' single-row reader. An enterprise may have several addresses, one per TypeAdresse value.
        ''' Only rows with TypeAdresse 1 feed V_ENTERPRISE_As_Tiers.
        ''' </summary>
        Private Sub Create_ENTERPRISE_ADRESSE()
            ' The composite key (EntId, TypeAdresse) allows at most one row per type per
            ' enterprise, which keeps the view's join to one row per enterprise. EntId is not a
            ' foreign key, so an address can exist for an EntId that is absent from ENTERPRISE;
            ' such a row never shows in the view. EntDestinataire1, EntPays and EntPaysLibelle are
            ' required. Adresse and Commune are derived by sp_Sync_ENTERPRISE_ADRESSE.
            EnqueueWithInfo("CREATE TABLE [octave].[ENTERPRISE_ADRESSE] (" & Environment.NewLine &
                            "  [EntId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [TypeAdresse] int NOT NULL," & Environment.NewLine &
                            "  [EntDestinataire1] varchar(38) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntDestinataire2] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCpltAdr] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntNumVoie] varchar(25) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntRep] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntRepLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntTypeVoie] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntTypeVoieLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntIntituleVoie] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntDistSpec] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCodeDepartement] varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCP] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCommuneEtrangere] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCommune] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCommuneLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntInsee] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntPays] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntPaysLibelle] varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [EntCedex] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCodeCedex] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [EntCodeCedexLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [Adresse] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [Commune] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  CONSTRAINT [ENTERPRISE_ADRESSE_pk] PRIMARY KEY CLUSTERED ([EntId], [TypeAdresse])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Upsert keyed on (EntId, TypeAdresse) that also derives two display columns. Adresse
            ' joins number, repetition label, street-type label and street name with single
            ' spaces, trimming only the left side after each join. So '12', NULL, 'rue', 'des
            ' Lilas' gives '12  rue des Lilas', with two spaces where the NULL part was. Commune
            ' uses EntCommuneEtrangere when EntCommune is NULL and EntCommuneLibelle otherwise,
            ' then appends the cedex label: 'Lyon' and 'CEDEX 03' give 'Lyon CEDEX 03'. Both
            ' results go into varchar(100) variables, which cut longer text to 100 characters.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_ENTERPRISE_ADRESSE" & Environment.NewLine &
                            "  	@EntId varchar(16)," & Environment.NewLine &
                            "  	@TypeAdresse int," & Environment.NewLine &
                            "  	@EntDestinataire1 varchar(38)," & Environment.NewLine &
                            "  	@EntDestinataire2 varchar(38)," & Environment.NewLine &
                            "  	@EntCpltAdr varchar(38)," & Environment.NewLine &
                            "  	@EntNumVoie varchar(25)," & Environment.NewLine &
                            "  	@EntRep varchar(16)," & Environment.NewLine &
                            "  	@EntRepLibelle varchar(250)," & Environment.NewLine &
                            "  	@EntTypeVoie varchar(16)," & Environment.NewLine &
                            "  	@EntTypeVoieLibelle varchar(250)," & Environment.NewLine &
                            "  	@EntIntituleVoie varchar(38)," & Environment.NewLine &
                            "  	@EntDistSpec varchar(38)," & Environment.NewLine &
                            "  	@EntCodeDepartement varchar(3)," & Environment.NewLine &
                            "  	@EntCP varchar(10)," & Environment.NewLine &
                            "  	@EntCommuneEtrangere varchar(255)," & Environment.NewLine &
                            "  	@EntCommune varchar(16)," & Environment.NewLine &
                            "  	@EntCommuneLibelle varchar(250)," & Environment.NewLine &
                            "  	@EntInsee varchar(5)," & Environment.NewLine &
                            "  	@EntPays varchar(16)," & Environment.NewLine &
                            "  	@EntPaysLibelle varchar(250)," & Environment.NewLine &
                            "  	@EntCedex varchar(20)," & Environment.NewLine &
                            "  	@EntCodeCedex varchar(16)," & Environment.NewLine &
                            "  	@EntCodeCedexLibelle varchar(250)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "	DECLARE @Adresse varchar(100);" & Environment.NewLine &
                            "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@EntNumVoie,'') + ' ' + ISNULL(@EntRepLibelle,'')) + ' ' + ISNULL(@EntTypeVoieLibelle,'')) + ' ' + ISNULL(@EntIntituleVoie,'')));" & Environment.NewLine &
                            Environment.NewLine &
                            "    DECLARE @Commune varchar(100);" & Environment.NewLine &
                            "	IF (@EntCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneEtrangere,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" & Environment.NewLine &
                            "	IF (@EntCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneLibelle,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.ENTERPRISE_ADRESSE WHERE ((EntId=@entid) AND (TypeAdresse=@TypeAdresse))) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.ENTERPRISE_ADRESSE" & Environment.NewLine &
                            "    	(EntId," & Environment.NewLine &
                            "    	 TypeAdresse," & Environment.NewLine &
                            "    	 EntDestinataire1," & Environment.NewLine &
                            "    	 EntDestinataire2," & Environment.NewLine &
                            "    	 EntCpltAdr," & Environment.NewLine &
                            "    	 EntNumVoie," & Environment.NewLine &
                            "    	 EntRep," & Environment.NewLine &
                            "    	 EntRepLibelle," & Environment.NewLine &
                            "    	 EntTypeVoie," & Environment.NewLine &
                            "    	 EntTypeVoieLibelle," & Environment.NewLine &
                            "    	 EntIntituleVoie," & Environment.NewLine &
                            "    	 EntDistSpec," & Environment.NewLine &
                            "    	 EntCodeDepartement," & Environment.NewLine &
                            "    	 EntCP," & Environment.NewLine &
                            "    	 EntCommuneEtrangere," & Environment.NewLine &
                            "    	 EntCommune," & Environment.NewLine &
                            "    	 EntCommuneLibelle," & Environment.NewLine &
                            "    	 EntInsee," & Environment.NewLine &
                            "    	 EntPays," & Environment.NewLine &
                            "    	 EntPaysLibelle," & Environment.NewLine &
                            "    	 EntCedex," & Environment.NewLine &
                            "    	 EntCodeCedex," & Environment.NewLine &
                            "    	 EntCodeCedexLibelle," & Environment.NewLine &
                            "    	 Adresse," & Environment.NewLine &
                            "    	 Commune)" & Environment.NewLine &
                            "    	VALUES" & Environment.NewLine &
                            "    	(@EntId," & Environment.NewLine &
                            "    	 @TypeAdresse," & Environment.NewLine &
                            "    	 @EntDestinataire1," & Environment.NewLine &
                            "    	 @EntDestinataire2," & Environment.NewLine &
                            "    	 @EntCpltAdr," & Environment.NewLine &
                            "    	 @EntNumVoie," & Environment.NewLine &
                            "    	 @EntRep," & Environment.NewLine &
                            "    	 @EntRepLibelle," & Environment.NewLine &
                            "    	 @EntTypeVoie," & Environment.NewLine &
                            "    	 @EntTypeVoieLibelle," & Environment.NewLine &
                            "    	 @EntIntituleVoie," & Environment.NewLine &
                            "    	 @EntDistSpec," & Environment.NewLine &
                            "    	 @EntCodeDepartement," & Environment.NewLine &
                            "    	 @EntCP," & Environment.NewLine &
                            "    	 @EntCommuneEtrangere," & Environment.NewLine &
                            "    	 @EntCommune," & Environment.NewLine &
                            "    	 @EntCommuneLibelle," & Environment.NewLine &
                            "    	 @EntInsee," & Environment.NewLine &
                            "    	 @EntPays," & Environment.NewLine &
                            "    	 @EntPaysLibelle," & Environment.NewLine &
                            "    	 @EntCedex," & Environment.NewLine &
                            "    	 @EntCodeCedex," & Environment.NewLine &
                            "    	 @EntCodeCedexLibelle," & Environment.NewLine &
                            "    	 @Adresse," & Environment.NewLine &
                            "    	 @Commune);" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.ENTERPRISE_ADRESSE" & Environment.NewLine &
                            "        SET EntId=@EntId," & Environment.NewLine &
                            "    	 	TypeAdresse=@TypeAdresse," & Environment.NewLine &
                            "    	 	EntDestinataire1=@EntDestinataire1," & Environment.NewLine &
                            "    	 	EntDestinataire2=@EntDestinataire2," & Environment.NewLine &
                            "    	 	EntCpltAdr=@EntCpltAdr," & Environment.NewLine &
                            "    	 	EntNumVoie=@EntNumVoie," & Environment.NewLine &
                            "    	 	EntRep=@EntRep," & Environment.NewLine &
                            "    	 	EntRepLibelle=@EntRepLibelle," & Environment.NewLine &
                            "    	 	EntTypeVoie=@EntTypeVoie," & Environment.NewLine &
                            "    	 	EntTypeVoieLibelle=@EntTypeVoieLibelle," & Environment.NewLine &
                            "    	 	EntIntituleVoie=@EntIntituleVoie," & Environment.NewLine &
                            "    	 	EntDistSpec=@EntDistSpec," & Environment.NewLine &
                            "    	 	EntCodeDepartement=@EntCodeDepartement," & Environment.NewLine &
                            "    	 	EntCP=@EntCP," & Environment.NewLine &
                            "    	 	EntCommuneEtrangere=@EntCommuneEtrangere," & Environment.NewLine &
                            "    	 	EntCommune=@EntCommune," & Environment.NewLine &
                            "    		EntCommuneLibelle=@EntCommuneLibelle," & Environment.NewLine &
                            "    	 	EntInsee=@EntInsee," & Environment.NewLine &
                            "    	 	EntPays=@EntPays," & Environment.NewLine &
                            "    	 	EntPaysLibelle=@EntPaysLibelle," & Environment.NewLine &
                            "    	 	EntCedex=@EntCedex," & Environment.NewLine &
                            "    	 	EntCodeCedex=@EntCodeCedex," & Environment.NewLine &
                            "    	 	EntCodeCedexLibelle=@EntCodeCedexLibelle," & Environment.NewLine &
                            "    	 	Adresse=@Adresse," & Environment.NewLine &
                            "    	 	Commune=@Commune" & Environment.NewLine &
                            "        WHERE ((EntId=@entid) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Returns the one address of the given type for the given enterprise, or nothing; the
            ' composite key allows at most one row. A NULL TypeAdresse matches no row, because a
            ' comparison with NULL is never true.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_ADRESSE_IdType" & Environment.NewLine &
                            "       @EntId varchar(16)," & Environment.NewLine &
                            "       @TypeAdresse int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.ENTERPRISE_ADRESSE" & Environment.NewLine &
                            "     WHERE ((EntId=@EntId) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine &
                            "END")
        End Sub

#End Region


#Region " V_ENTERPRISE_AS_TIERS "
        ''' <summary>
        ''' Creates a view that shows each enterprise with its own column names (NumeroTiers,
        ''' Denomination, CPostal and so on), plus three lookups over that view. Because all three
        ''' lookups go through the view, none of them can see an enterprise that lacks a TypeAdresse
        ''' 1 address.
        ''' </summary>
        Private Sub Create_V_ENTERPRISE_AS_TIERS()
            ' WITH SCHEMABINDING requires the two-part names octave.ENTERPRISE and
            ' octave.ENTERPRISE_ADRESSE and an explicit column list. After creation it blocks
            ' dropping those tables, or altering the columns it uses, until the view is removed.
            ' The INNER JOIN on TypeAdresse 1 leaves out enterprises without that address.
            ' EntCodeId appears twice, as NumeroTiers and as CodeOctave. TypeTiers is the constant
            ' 2 on every row, and CategorieCheptelBovin is always NULL.
            EnqueueWithInfo("CREATE VIEW octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT 2 AS TypeTiers," & Environment.NewLine &
                            "     	 e.EntId AS ExternalTableId," & Environment.NewLine &
                            "         e.EntCodeId AS NumeroTiers," & Environment.NewLine &
                            "         e.EntCodeId AS CodeOctave," & Environment.NewLine &
                            "         e.EntSiren AS Siren," & Environment.NewLine &
                            "         e.EntNumagrin AS Numagrin," & Environment.NewLine &
                            "         e.EntNumDet AS NumDetenteur," & Environment.NewLine &
                            "         e.EntCleRDO," & Environment.NewLine &
                            "         e.EntCodeInt," & Environment.NewLine &
                            "         e.EntPhone AS Tel1," & Environment.NewLine &
                            "         e.EntFax AS Fax," & Environment.NewLine &
                            "         e.EntMobPrinc AS Tel2," & Environment.NewLine &
                            "         e.EntAdrMailPrinc AS Mail," & Environment.NewLine &
                            "         e.EntCorpName AS Denomination," & Environment.NewLine &
                            "         e.EntShortCorpName AS DenominationCourte," & Environment.NewLine &
                            "         adr.EntDestinataire1 AS Destinataire1," & Environment.NewLine &
                            "         adr.EntDestinataire2 AS Destinataire2," & Environment.NewLine &
                            "         adr.EntCpltAdr AS ComplAdresse," & Environment.NewLine &
                            "         adr.Adresse AS AdresseVoie," & Environment.NewLine &
                            "         adr.EntDistSpec AS DistribSpeciale," & Environment.NewLine &
                            "         adr.EntCP AS CPostal," & Environment.NewLine &
                            "         adr.Commune AS Commune," & Environment.NewLine &
                            "         adr.EntPaysLibelle AS Pays," & Environment.NewLine &
                            "         e.EntFormeJur," & Environment.NewLine &
                            "         e.EntFormeJurLibelle," & Environment.NewLine &
                            "         e.EntDateCreaEnt AS DtDebActivite," & Environment.NewLine &
                            "         e.EntDateCessJur," & Environment.NewLine &
                            "         e.EntDateCessEco," & Environment.NewLine &
                            "         e.DateCessation AS DtFinActivite," & Environment.NewLine &
                            "         NULL AS CategorieCheptelBovin," & Environment.NewLine &
                            "         e.EntStatFiche," & Environment.NewLine &
                            "         e.EntStatFicheLibelle," & Environment.NewLine &
                            "         e.Actif," & Environment.NewLine &
                            "         e.EntCrDt," & Environment.NewLine &
                            "         e.EntCreId," & Environment.NewLine &
                            "         e.EntUpD," & Environment.NewLine &
                            "         e.EntModId" & Environment.NewLine &
                            "  FROM octave.ENTERPRISE e" & Environment.NewLine &
                            "  INNER JOIN octave.ENTERPRISE_ADRESSE adr" & Environment.NewLine &
                            "  ON ((e.EntId=adr.EntId) AND (adr.TypeAdresse=1)) --On prend l'adresse juridique")

            ' TOP(1) has no ORDER BY, but at most one row can match anyway. CodeOctave is
            ' EntCodeId, which is unique in ENTERPRISE, and the join yields at most one row per
            ' enterprise. The match is case-insensitive under French_CI_AS.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_CodeOctave" & Environment.NewLine &
                            "       @CodeOctave varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT TOP(1) * FROM octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "     WHERE CodeOctave=@CodeOctave;" & Environment.NewLine &
                            "END")

            ' Looks up by EntId through ExternalTableId, with at most one row. It returns nothing
            ' for an enterprise that sp_Sync_ENTERPRISE has stored but that has no TypeAdresse 1
            ' address yet.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_Id" & Environment.NewLine &
                            "       @EntId varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "     WHERE ExternalTableId=@EntId;" & Environment.NewLine &
                            "END")

            ' EntNumDet is not unique, so several enterprises may match. TOP(1) without ORDER BY
            ' returns one of them with no defined choice, and repeated calls need not return the
            ' same one.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ENTERPRISE_NumDet" & Environment.NewLine &
                            "       @NumDetenteur varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT TOP(1) * FROM octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "     WHERE NumDetenteur=@NumDetenteur;" & Environment.NewLine &
                            "END")
        End Sub

#End Region


#Region " Table SUIVI_MAJ "

        ''' <summary>
        ''' Creates a tracking table with one row per name, plus its upsert and a reader. No other
        ''' object in this script refers to it.
        ''' </summary>
        Private Sub Create_SUIVI_MAJ()
            ' TableName is the whole primary key: varchar(30) and case-insensitive. The other
            ' three columns are mandatory, so a sync call with any of them NULL fails on either
            ' the INSERT or the UPDATE.
            EnqueueWithInfo("CREATE TABLE octave.SUIVI_MAJ (" & Environment.NewLine &
                            "  [TableName] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DateDernierTraitement] datetime NOT NULL," & Environment.NewLine &
                            "  [DernierTraitementType] int NOT NULL," & Environment.NewLine &
                            "  [NbEnrTraites] int NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [SUIVI_MAJ_pk] PRIMARY KEY CLUSTERED ([TableName])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Insert-or-update on TableName. Each call overwrites all three values, so the table
            ' keeps only the latest processing date, type and count for each name, never a
            ' history. Names that differ only in case, such as 'PRODUCT' and 'product', update the
            ' same row.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_SUIVI_MAJ" & Environment.NewLine &
                            "	@TableName varchar(30)," & Environment.NewLine &
                            "	@DateDernierTraitement datetime," & Environment.NewLine &
                            "    @DernierTraitementType int," & Environment.NewLine &
                            "    @NbEnrTraites int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.SUIVI_MAJ WHERE TableName=@TableName) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.SUIVI_MAJ" & Environment.NewLine &
                            "    	(TableName," & Environment.NewLine &
                            "    	 DateDernierTraitement," & Environment.NewLine &
                            "    	 DernierTraitementType," & Environment.NewLine &
                            "         NbEnrTraites)" & Environment.NewLine &
                            "   		 VALUES" & Environment.NewLine &
                            "    	(@TableName," & Environment.NewLine &
                            "    	 @DateDernierTraitement," & Environment.NewLine &
                            "    	 @DernierTraitementType," & Environment.NewLine &
                            "         @NbEnrTraites);" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.SUIVI_MAJ" & Environment.NewLine &
                            "    	SET DateDernierTraitement=@DateDernierTraitement," & Environment.NewLine &
                            "    	    DernierTraitementType=@DernierTraitementType," & Environment.NewLine &
                            "            NbEnrTraites=@NbEnrTraites" & Environment.NewLine &
                            "        WHERE TableName=@TableName;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Returns the row for one name, or an empty result if that name has never been synced.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_SUIVI_MAJ_TableName" & Environment.NewLine &
                            "       @TableName varchar(30)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.SUIVI_MAJ" & Environment.NewLine &
                            "     WHERE TableName=@TableName;" & Environment.NewLine &
                            "END")
        End Sub

#End Region

#Region " Table PRODUCT "
        ''' <summary>
        ''' Creates PRODUCT with one primary key and two unique codes, two audit indexes, an upsert,
        ''' and one reader for each of the three keys.
        ''' </summary>
        Private Sub Create_PRODUCT()
            ' PrdId is the primary key. PrdIdentifiantTechnique and PrdCodeProduit each have a
            ' UNIQUE constraint, so no two products share either value, and the constraint indexes
            ' serve the two lookups on those columns. PrdPrice, decimal(10,4), keeps four decimals
            ' and six integer digits: 12.34567 is stored as 12.3457, and any value from 1000000 up
            ' raises an overflow error. Only the id, the two codes and the four audit columns are
            ' required.
            EnqueueWithInfo("CREATE TABLE [octave].[PRODUCT] (" & Environment.NewLine &
                            "  [PrdId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [PrdName] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdIdentifiantTechnique] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [PrdCodeProduit] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [PrdPrice] decimal(10, 4) NULL," & Environment.NewLine &
                            "  [PrdInactif] int NULL," & Environment.NewLine &
                            "  [PrdDesignationCourte] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdDescriptif] varchar(1000) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdDateDebutValidite] datetime NULL," & Environment.NewLine &
                            "  [PrdDateFinValidite] datetime NULL," & Environment.NewLine &
                            "  [PrdDateLimite] datetime NULL," & Environment.NewLine &
                            "  [PrdCodeTvaId] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [CodeTvaLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdChampTva] int NULL," & Environment.NewLine &
                            "  [PrdChampTvaExonere] int NULL," & Environment.NewLine &
                            "  [PrdTypologieId] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [TypologieLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdStatut] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [StatutLibelle] varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PrdSynchroBus] int NULL," & Environment.NewLine &
                            "  [PrdCreId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [PrdModId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [PrdCrDt] datetime NOT NULL," & Environment.NewLine &
                            "  [PrdUpD] datetime NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [PRODUCT_pk] PRIMARY KEY CLUSTERED ([PrdId])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                            "  CONSTRAINT [PRODUCT_uq1] UNIQUE ([PrdIdentifiantTechnique])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                            "  CONSTRAINT [PRODUCT_uq2] UNIQUE ([PrdCodeProduit])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Creator index, paired with the modifier index on the next line, as on ACTOR,
            ' ENTERPRISE and TARIF_PRODUIT.
            EnqueueCreateIndex("octave.PRODUCT", "PRODUCT_idx1", "[PrdCreId]", "PRIMARY")
            EnqueueCreateIndex("octave.PRODUCT", "PRODUCT_idx2", "[PrdModId]", "PRIMARY")
            ' Upsert keyed on PrdId. Unlike the ACTOR, ENTERPRISE and ENTERPRISE_ADRESSE syncs, it
            ' derives nothing: every column comes straight from a parameter. The UPDATE can change
            ' both unique codes. Giving a PrdCodeProduit or PrdIdentifiantTechnique that another
            ' PrdId already holds fails on PRODUCT_uq2 or PRODUCT_uq1; the rows are not merged. An
            ' INSERT fails the same way. PrdCreId and PrdCrDt are overwritten on update like every
            ' other column.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_PRODUCT" & Environment.NewLine &
                            "    @prdid varchar(16)," & Environment.NewLine &
                            "  	@prdname varchar(250)," & Environment.NewLine &
                            "  	@prdidentifianttechnique_ varchar(15)," & Environment.NewLine &
                            "  	@prdcodeproduit_ varchar(50)," & Environment.NewLine &
                            "    @prdprice decimal(10,4)," & Environment.NewLine &
                            "    @prdinactif_ int," & Environment.NewLine &
                            "  	@prddesignationcourte_ varchar(30)," & Environment.NewLine &
                            "  	@prddescriptif_ varchar(1000)," & Environment.NewLine &
                            "  	@prddatedebutvalidite_ datetime," & Environment.NewLine &
                            "  	@prddatefinvalidite_ datetime," & Environment.NewLine &
                            "    @prddatelimite_ datetime," & Environment.NewLine &
                            "    @prdcodetvaid_ varchar(16)," & Environment.NewLine &
                            "  	@CodeTvaLibelle varchar(250)," & Environment.NewLine &
                            "  	@prdchamptva_ int," & Environment.NewLine &
                            "  	@prdchamptvaexonere_ int," & Environment.NewLine &
                            "    @prdtypologieid_ varchar(16)," & Environment.NewLine &
                            "    @TypologieLibelle varchar(250)," & Environment.NewLine &
                            "    @prdstatut_ varchar(16)," & Environment.NewLine &
                            "    @StatutLibelle varchar(250)," & Environment.NewLine &
                            "    @prdsynchrobus_ int," & Environment.NewLine &
                            "    @prdcreid varchar(16)," & Environment.NewLine &
                            "  	@prdmodid varchar(16)," & Environment.NewLine &
                            "    @prdcrdt datetime," & Environment.NewLine &
                            "  	@prdupd datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.PRODUCT WHERE PrdId=@prdid) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.PRODUCT" & Environment.NewLine &
                            "    	(PrdId," & Environment.NewLine &
                            "         PrdName," & Environment.NewLine &
                            "         PrdIdentifiantTechnique," & Environment.NewLine &
                            "         PrdCodeProduit," & Environment.NewLine &
                            "         PrdPrice," & Environment.NewLine &
                            "         PrdInactif," & Environment.NewLine &
                            "         PrdDesignationCourte," & Environment.NewLine &
                            "         PrdDescriptif," & Environment.NewLine &
                            "         PrdDateDebutValidite," & Environment.NewLine &
                            "         PrdDateFinValidite," & Environment.NewLine &
                            "         PrdDateLimite," & Environment.NewLine &
                            "         PrdCodeTvaId," & Environment.NewLine &
                            "         CodeTvaLibelle," & Environment.NewLine &
                            "         PrdChampTva," & Environment.NewLine &
                            "         PrdChampTvaExonere," & Environment.NewLine &
                            "         PrdTypologieId," & Environment.NewLine &
                            "         TypologieLibelle," & Environment.NewLine &
                            "         PrdStatut," & Environment.NewLine &
                            "         StatutLibelle," & Environment.NewLine &
                            "         PrdSynchroBus," & Environment.NewLine &
                            "         PrdCreId," & Environment.NewLine &
                            "         PrdModId," & Environment.NewLine &
                            "         PrdCrDt," & Environment.NewLine &
                            "         PrdUpD)" & Environment.NewLine &
                            "    	VALUES" & Environment.NewLine &
                            "    	(@prdid," & Environment.NewLine &
                            "         @prdname," & Environment.NewLine &
                            "         @prdidentifianttechnique_," & Environment.NewLine &
                            "         @prdcodeproduit_," & Environment.NewLine &
                            "         @prdprice," & Environment.NewLine &
                            "         @prdinactif_," & Environment.NewLine &
                            "         @prddesignationcourte_," & Environment.NewLine &
                            "         @prddescriptif_," & Environment.NewLine &
                            "         @prddatedebutvalidite_," & Environment.NewLine &
                            "         @prddatefinvalidite_," & Environment.NewLine &
                            "         @prddatelimite_," & Environment.NewLine &
                            "         @prdcodetvaid_," & Environment.NewLine &
                            "         @CodeTvaLibelle," & Environment.NewLine &
                            "         @prdchamptva_," & Environment.NewLine &
                            "         @prdchamptvaexonere_," & Environment.NewLine &
                            "         @prdtypologieid_," & Environment.NewLine &
                            "         @TypologieLibelle," & Environment.NewLine &
                            "         @prdstatut_," & Environment.NewLine &
                            "         @StatutLibelle," & Environment.NewLine &
                            "         @prdsynchrobus_," & Environment.NewLine &
                            "         @prdcreid," & Environment.NewLine &
                            "         @prdmodid," & Environment.NewLine &
                            "         @prdcrdt," & Environment.NewLine &
                            "         @prdupd)" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.PRODUCT" & Environment.NewLine &
                            "    	SET PrdName=@prdname," & Environment.NewLine &
                            "    	    PrdIdentifiantTechnique=@prdidentifianttechnique_," & Environment.NewLine &
                            "    	    PrdCodeProduit=@prdcodeproduit_," & Environment.NewLine &
                            "            PrdPrice=@prdprice," & Environment.NewLine &
                            "            PrdInactif=@prdinactif_," & Environment.NewLine &
                            "            PrdDesignationCourte=@prddesignationcourte_," & Environment.NewLine &
                            "            PrdDescriptif=@prddescriptif_," & Environment.NewLine &
                            "            PrdDateDebutValidite=@prddatedebutvalidite_," & Environment.NewLine &
                            "            PrdDateFinValidite=@prddatefinvalidite_," & Environment.NewLine &
                            "            PrdDateLimite=@prddatelimite_," & Environment.NewLine &
                            "            PrdCodeTvaId=@prdcodetvaid_," & Environment.NewLine &
                            "            CodeTvaLibelle=@CodeTvaLibelle," & Environment.NewLine &
                            "            PrdChampTva=@prdchamptva_," & Environment.NewLine &
                            "            PrdChampTvaExonere=@prdchamptvaexonere_," & Environment.NewLine &
                            "            PrdTypologieId=@prdtypologieid_," & Environment.NewLine &
                            "            TypologieLibelle=@TypologieLibelle," & Environment.NewLine &
                            "            PrdStatut=@prdstatut_," & Environment.NewLine &
                            "    	    StatutLibelle=@StatutLibelle," & Environment.NewLine &
                            "    	    PrdSynchroBus=@prdsynchrobus_," & Environment.NewLine &
                            "    	    PrdCreId=@prdcreid," & Environment.NewLine &
                            "            PrdModId=@prdmodid," & Environment.NewLine &
                            "            PrdCrDt=@prdcrdt," & Environment.NewLine &
                            "            PrdUpD=@prdupd" & Environment.NewLine &
                            "        WHERE PrdId=@prdid;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Reads by primary key, so zero or one row.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_PRODUCT_Id" & Environment.NewLine &
                            "       @PrdId varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.PRODUCT" & Environment.NewLine &
                            "     WHERE PrdId=@PrdId;" & Environment.NewLine &
                            "END")
            ' PRODUCT_uq2 makes PrdCodeProduit unique, so this returns zero or one row, compared
            ' case-insensitively.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_PRODUCT_CodeProduit" & Environment.NewLine &
                            "       @PrdCodeProduit varchar(50)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.PRODUCT" & Environment.NewLine &
                            "     WHERE PrdCodeProduit=@PrdCodeProduit;" & Environment.NewLine &
                            "END")
            ' The same pattern over PRODUCT_uq1. The parameter is varchar(15), the column's own
            ' type.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_PRODUCT_IdentifiantTechnique" & Environment.NewLine &
                            "       @PrdIdentifiantTechnique varchar(15)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.PRODUCT" & Environment.NewLine &
                            "     WHERE PrdIdentifiantTechnique=@PrdIdentifiantTechnique;" & Environment.NewLine &
                            "END")
        End Sub

#End Region

#Region " Table TARIF_PRODUIT "
        ''' <summary>
        ''' Creates the price table with its upsert and three readers: one by id, one for all prices
        ''' of a product newest first, and one for the price rows valid at a given moment.
        ''' </summary>
        Private Sub Create_TARIF_PRODUIT()
            ' TpId identifies a price row. The UNIQUE pair (TpProduit, TpDateDebutValidite)
            ' forbids two prices for one product that start at the same instant. No constraint
            ' rejects overlapping validity periods for one product, and TpProduit has no foreign
            ' key to PRODUCT. A NULL TpDateFinValidite marks an open-ended price, which the
            ' active-price lookup depends on.
            EnqueueWithInfo("CREATE TABLE octave.TARIF_PRODUIT (" & Environment.NewLine &
                            "  [TpId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [TpProduit] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [TpPuHt] decimal(10, 4) NOT NULL," & Environment.NewLine &
                            "  [TpDateDebutValidite] datetime NOT NULL," & Environment.NewLine &
                            "  [TpDateFinValidite] datetime NULL," & Environment.NewLine &
                            "  [TpCreId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [TpCrDt] datetime NOT NULL," & Environment.NewLine &
                            "  [TpModId] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [TpUpD] datetime NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [TARIF_PRODUIT_pk] PRIMARY KEY CLUSTERED ([TpId])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                            "  CONSTRAINT [TARIF_PRODUIT_uq] UNIQUE ([TpProduit], [TpDateDebutValidite])" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")
            ' Creator and modifier indexes as on the other tables. Lookups by product can use the
            ' TARIF_PRODUIT_uq index, whose first column is TpProduit.
            EnqueueCreateIndex("octave.TARIF_PRODUIT", "TARIF_PRODUIT_idx1", "[TpCreId]", "PRIMARY")
            EnqueueCreateIndex("octave.TARIF_PRODUIT", "TARIF_PRODUIT_idx2", "[TpModId]", "PRIMARY")
            ' Upsert keyed on TpId, with every column taken from the parameters. The UPDATE may
            ' move a row to another product or start date. If that pair already belongs to a
            ' different TpId, TARIF_PRODUIT_uq rejects it. Sending an existing product and start
            ' date under a new TpId takes the INSERT branch and fails on the same constraint. So a
            ' product's price for a given start date can only be changed by reusing its TpId.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_TARIF_PRODUIT" & Environment.NewLine &
                            "	@tp_id varchar(16)," & Environment.NewLine &
                            "    @tp_produit varchar(16)," & Environment.NewLine &
                            "	@tp_pu_ht decimal(10,4)," & Environment.NewLine &
                            "    @tp_datedebutvalidite datetime," & Environment.NewLine &
                            "    @tp_datefinvalidite datetime," & Environment.NewLine &
                            "    @tp_creid varchar(16)," & Environment.NewLine &
                            "    @tp_crdt datetime," & Environment.NewLine &
                            "    @tp_modid varchar(16)," & Environment.NewLine &
                            "    @tp_upd datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.TARIF_PRODUIT WHERE TpId=@tp_id) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.TARIF_PRODUIT" & Environment.NewLine &
                            "        (TpId," & Environment.NewLine &
                            "    	 TpProduit," & Environment.NewLine &
                            "    	 TpPuHt," & Environment.NewLine &
                            "    	 TpDateDebutValidite," & Environment.NewLine &
                            "    	 TpDateFinValidite," & Environment.NewLine &
                            "         TpCreId," & Environment.NewLine &
                            "         TpCrDt," & Environment.NewLine &
                            "         TpModId," & Environment.NewLine &
                            "         TpUpD)" & Environment.NewLine &
                            "   		 VALUES" & Environment.NewLine &
                            "    	(@tp_id," & Environment.NewLine &
                            "    	 @tp_produit," & Environment.NewLine &
                            "    	 @tp_pu_ht," & Environment.NewLine &
                            "    	 @tp_datedebutvalidite," & Environment.NewLine &
                            "    	 @tp_datefinvalidite," & Environment.NewLine &
                            "    	 @tp_creid," & Environment.NewLine &
                            "    	 @tp_crdt," & Environment.NewLine &
                            "    	 @tp_modid," & Environment.NewLine &
                            "         @tp_upd);" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.TARIF_PRODUIT" & Environment.NewLine &
                            "    	SET TpProduit=@tp_produit," & Environment.NewLine &
                            "    	    TpPuHt=@tp_pu_ht," & Environment.NewLine &
                            "    	    TpDateDebutValidite=@tp_datedebutvalidite," & Environment.NewLine &
                            "    	    TpDateFinValidite=@tp_datefinvalidite," & Environment.NewLine &
                            "            TpCreId=@tp_creid," & Environment.NewLine &
                            "            TpCrDt=@tp_crdt," & Environment.NewLine &
                            "            TpModId=@tp_modid," & Environment.NewLine &
                            "            TpUpD=@tp_upd" & Environment.NewLine &
                            "        WHERE TpId=@tp_id;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Zero or one row, by primary key.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_TARIF_PRODUIT_Id" & Environment.NewLine &
                            "       @TpId varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.TARIF_PRODUIT" & Environment.NewLine &
                            "     WHERE TpId=@TpId;" & Environment.NewLine &
                            "END")
            ' Every price row of one product, latest start first. The first row therefore has the
            ' latest start date, even if that date is in the future or the price has already
            ' ended.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_getcol_TARIF_PRODUIT_Produit" & Environment.NewLine &
                            "       @TpProduit varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT * FROM octave.TARIF_PRODUIT" & Environment.NewLine &
                            "     WHERE TpProduit=@TpProduit" & Environment.NewLine &
                            "     ORDER BY TpDateDebutValidite DESC;" & Environment.NewLine &
                            "END")
            ' Returns rows of the product whose start is at or before @Dt and whose end is NULL or
            ' at or after @Dt, so both bounds are inclusive. A row starting at S with no end
            ' matches any @Dt from S on. A row ending at E matches when @Dt equals E exactly but
            ' not a minute later, since datetime carries the time of day. Overlapping periods
            ' return several rows, in no defined order, and a NULL @Dt matches nothing.
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_TARIF_PRODUIT_ActifCodeProduit" & Environment.NewLine &
                            "       @Dt datetime," & Environment.NewLine &
                            "       @TpProduit varchar(16)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM octave.TARIF_PRODUIT" & Environment.NewLine &
                            "     WHERE ((((TpDateDebutValidite<=@Dt) AND (TpDateFinValidite IS NULL)) OR ((TpDateDebutValidite<=@Dt) AND (TpDateFinValidite>=@Dt))) AND TpProduit=@TpProduit)" & Environment.NewLine &
                            "END")
        End Sub

#End Region

    End Class

End Namespace
