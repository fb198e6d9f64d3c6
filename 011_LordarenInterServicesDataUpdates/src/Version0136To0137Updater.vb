Imports GallaTor
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Mise à jour de la version 136 à la version 137 de la structure de la base de données.
    ''' </summary>
    Friend NotInheritable Class Version0136To0137Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ' ***************************************************************************************************************
        ' ***************************************************************************************************************
        ' ***************************************************************************************************************
        Public sub New()
            ' The two numbers are the structure version this step starts from and the one it
            ' produces, in that order.
            MyBase.New( InterServicesDataWorker.NewInstance(),  ' Worker
                        New InterServicesDataChecker(), ' Checker
                        136,
                        137
                      )
        End Sub

        ' ***************************************************************************************************************
        ' ***************************************************************************************************************
        ' ***************************************************************************************************************
        Protected Overrides Sub FillSqlCommands()
            ' Migration des lieux géographiques
            Create_LIEUGEOGRAPHIQUE() 
            ' The places table is rebuilt before its addresses. No constraint links the two
            ' tables, so this order is not enforced by the database.
            Create_LIEUGEOGRAPHIQUE_ADRESSE() 

            ' Suppression des instructions de mise à jour de la table LIEUGEOGRAPHIQUE
            Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='LIEUGEOGRAPHIQUE';")
            
            ' By this point the queue holds three groups in this order. First the places work: six
            ' procedure drops, the table drop, the table, nine indexes and six procedures. Then
            ' the address work: two procedure drops, the table drop, the table and two procedures.
            ' Last comes the SUIVI_MAJ delete, after both tables are rebuilt. Nothing in this step
            ' creates octave.SUIVI_MAJ, so the delete expects that table to be present already.
            ' Neither table's statements name the other table, so the two Create calls could trade
            ' places without breaking a statement.
            Return
            

        End Sub

        ' ******************************************************************************************
        ' ******************************************************************************************
        ' ******************************************************************************************
        Private Sub Create_LIEUGEOGRAPHIQUE()

            ' Each procedure is dropped before it is created again further down, because CREATE
            ' PROCEDURE fails when a procedure of that name already exists. They are dropped
            ' before the table, so none is left pointing at a table being rebuilt.
            EnqueueDropProcedure( "octave.sp_Sync_LIEUGEOGRAPHIQUE",
                                  True )

            ' The procedures dropped here only read octave.LIEUGEOGRAPHIQUE, and none calls
            ' another, so their drops may come in any order among themselves. Each drop call in
            ' this file, for procedures and tables alike, passes True as its second argument. The
            ' recreated sp_get_LIEUGEOGRAPHIQUE_Id uses SELECT *, so callers receive the new
            ' table's full column list in its declared order, including the label columns and
            ' Actif.
            EnqueueDropProcedure( "octave.sp_get_LIEUGEOGRAPHIQUE_Id",
                                  True )

            ' The recreated NumId lookup takes a varchar(50) parameter, the same width as LgNumId.
            ' If the column is widened, the parameter must be widened with it. Otherwise longer
            ' values passed in are cut to 50 characters before the comparison and can match the
            ' wrong rows.
            EnqueueDropProcedure( "octave.sp_get_LIEUGEOGRAPHIQUE_NumId",
                                  True )

            ' The recreated EntId lookup declares @LgEntId as varchar(16), matching the column.
            ' LgEntId is nullable and the comparison uses =, so with ANSI_NULLS on, places whose
            ' LgEntId is NULL are never returned, whatever argument is passed.
            EnqueueDropProcedure( "octave.sp_getcol_LIEUGEOGRAPHIQUE_EntId",
                                  True )

            ' As with the EntId lookup, places with a NULL LgEtaId cannot be reached through
            ' sp_getcol_LIEUGEOGRAPHIQUE_EtaId. Among the procedures created here, such places are
            ' found only through their LgId, LgNumId or LgCodeIdentification.
            EnqueueDropProcedure( "octave.sp_getcol_LIEUGEOGRAPHIQUE_EtaId",
                                  True )

            ' LgCodeIdentification uses the French_CI_AS collation, so comparisons ignore case but
            ' not accents. The lookup therefore finds a row stored as 'ab12' when asked for
            ' 'AB12'. The unique index LIEUGEOGRAPHIQUE_uq treats those two codes as the same
            ' value in the same way, so they cannot sit on two different places.
            EnqueueDropProcedure( "octave.sp_get_LIEUGEOGRAPHIQUE_CodeIdentification",
                                  True )

            ' The table is dropped and rebuilt empty, so every place row held in version 136 is
            ' lost. The rows are not copied, and the SUIVI_MAJ delete queued afterwards removes
            ' the pending records for this table.
            EnqueueDropTable( "octave.LIEUGEOGRAPHIQUE",
                              True )

            ' LgStatut, StatutLibelle, Actif and the four audit columns are NOT NULL. Any insert,
            ' including one from the sync procedure, must supply them.
            EnqueueWithInfo( "CREATE TABLE octave.LIEUGEOGRAPHIQUE (" & Environment.NewLine &
                             "  LgId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  LgEntId varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgEtaId varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgNumId varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCodeIdentification varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCleRDO varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCodeInterne varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgDateCreat datetime NULL," & Environment.NewLine &
                             "  LgDateCess datetime NULL," & Environment.NewLine &
                             "  LgMotCess varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  MotCessLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgNote varchar(max) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgNotesVal varchar(max) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgTypAct varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  TypActLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgStatut varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  StatutLibelle varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  Actif bit NOT NULL," & Environment.NewLine &
                             "  LgCrDt datetime NOT NULL," & Environment.NewLine &
                             "  LgCreId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  LgUpD datetime NOT NULL," & Environment.NewLine &
                             "  LgModId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  CONSTRAINT LIEUGEOGRAPHIQUE_pk PRIMARY KEY CLUSTERED (LgId)" & Environment.NewLine &
                             "    WITH (" & Environment.NewLine &
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                             ")" & Environment.NewLine &
                             "ON [PRIMARY]"
                           )

            ' These non-unique indexes back the column lookups. idx, idx2 and idx3 serve the
            ' LgEntId, LgEtaId and LgNumId procedures below. The other indexes have no procedure
            ' in this step.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx",
                                "LgEntId",
                                "PRIMARY" )

            ' Every index in this step goes to the PRIMARY filegroup, the same one the table uses
            ' through ON [PRIMARY]. Index names must be unique within a table, and the numeric
            ' suffixes keep the eight names apart. A new index added here needs a suffix that is
            ' not yet used.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx2",
                                "LgEtaId",
                                "PRIMARY" )

            ' LgNumId is nullable, and this index has no filter. Rows with a NULL LgNumId still
            ' get an entry here, unlike the filtered LIEUGEOGRAPHIQUE_uq created below.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx3",
                                "LgNumId",
                                "PRIMARY" )

            ' LgCleRDO has an index but no lookup procedure in this step, so the index helps only
            ' queries that filter or join on this column directly. The sync procedure writes this
            ' column from @lg_clerdo on both the insert and the update.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx4",
                                "LgCleRDO",
                                "PRIMARY" )

            ' LgCodeInterne, like LgCleRDO, is a nullable varchar(50) with no uniqueness rule, so
            ' several places may share one internal code. Among the identifying columns, only
            ' LgCodeIdentification is kept unique.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx5",
                                "LgCodeInterne",
                                "PRIMARY" )

            ' LgTypAct holds a code and TypActLibelle holds its label. Only the code column is
            ' indexed. The sync procedure stores both values as passed and does not check that
            ' they agree.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx6",
                                "LgTypAct",
                                "PRIMARY" )

            ' LgCreId and LgModId are NOT NULL, so idx7 and idx8 carry an entry for every row. The
            ' sync procedure's UPDATE also assigns LgCreId and LgCrDt from its parameters. An
            ' update call must therefore send the original creator and creation date, or those
            ' values are replaced.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx7",
                                "LgCreId",
                                "PRIMARY" )

            ' This is the last of the eight non-unique indexes. All of them are built on the
            ' freshly created, empty table, so no existing rows need indexing. Each later insert
            ' or update through the sync procedure then maintains them.
            EnqueueCreateIndex( "octave.LIEUGEOGRAPHIQUE",
                                "LIEUGEOGRAPHIQUE_idx8",
                                "LgModId",
                                "PRIMARY" )

            ' The index leaves out NULLs, so any number of places may have no
            ' LgCodeIdentification. A sync call that gives a second row an existing code fails on
            ' this index even though LgId is new.
            Enqueue( "CREATE UNIQUE NONCLUSTERED INDEX LIEUGEOGRAPHIQUE_uq ON octave.LIEUGEOGRAPHIQUE (LgCodeIdentification) WHERE LgCodeIdentification IS NOT NULL ON [PRIMARY];" )

            ' LgId is the primary key, so this returns at most one row.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_get_LIEUGEOGRAPHIQUE_Id" & Environment.NewLine &
                             "       @LgId varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                             "     WHERE LgId=@LgId;" & Environment.NewLine &
                             "END" )

            ' LIEUGEOGRAPHIQUE_idx3 on LgNumId is not unique, so this lookup can return several
            ' rows, or none for a NULL argument.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_get_LIEUGEOGRAPHIQUE_NumId" & Environment.NewLine &
                             "       @LgNumId varchar(50)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                             "     WHERE LgNumId=@LgNumId;" & Environment.NewLine &
                             "END" )

           ' This returns every place with the given LgEntId and relies on LIEUGEOGRAPHIQUE_idx.
           ' Zero or many rows are both normal results.
           EnqueueWithInfo( "CREATE PROCEDURE octave.sp_getcol_LIEUGEOGRAPHIQUE_EntId" & Environment.NewLine &
                             "       @LgEntId varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                             "     WHERE LgEntId=@LgEntId;" & Environment.NewLine &
                             "END" )

           ' This returns every place with the given LgEtaId and relies on LIEUGEOGRAPHIQUE_idx2.
           EnqueueWithInfo( "CREATE PROCEDURE octave.sp_getcol_LIEUGEOGRAPHIQUE_EtaId" & Environment.NewLine &
                             "       @LgEtaId varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                             "     WHERE LgEtaId=@LgEtaId;" & Environment.NewLine &
                             "END" )

            ' The unique index LIEUGEOGRAPHIQUE_uq limits this to one row. With ANSI_NULLS on, a
            ' NULL argument matches no row because = NULL is never true.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_get_LIEUGEOGRAPHIQUE_CodeIdentification" & Environment.NewLine &
                             "       @LgCodeIdentification varchar(16)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE" & Environment.NewLine &
                             "     WHERE LgCodeIdentification=@LgCodeIdentification;" & Environment.NewLine &
                             "END" )

            ' A caller must pass 'Actif' or 'Inactif' in @LgStatutLibelle, because Actif is worked
            ' out from the label and not from @lg_statfiche_. 'Actif' gives 1 and 'Inactif' gives
            ' 0. Any other value, NULL included, leaves @Actif NULL, and the NOT NULL column Actif
            ' then refuses both the insert and the update.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_Sync_LIEUGEOGRAPHIQUE" & Environment.NewLine &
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
                             "    IF (@LgStatutLibelle='Inactif') SET @Actif=0;" & Environment.NewLine &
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
                             "END" )

            ' With a NULL @lg_id, the sync procedure's COUNT finds no row, because LgId=NULL is
            ' never true. The INSERT branch then runs, and the NOT NULL LgId column refuses it. A
            ' NULL sent for any other NOT NULL column is refused the same way on either branch.
            ' The INSERT and UPDATE name their columns explicitly, so a column added to the table
            ' needs a matching parameter and an entry in both lists, unless it is nullable or has
            ' a default.
            Return

        End Sub

        ' ******************************************************************************************
        ' ******************************************************************************************
        ' ******************************************************************************************
        Private Sub Create_LIEUGEOGRAPHIQUE_ADRESSE()

            ' As for the places table, both procedures are dropped ahead of the table so that
            ' their CREATE statements below do not meet an existing name.
            EnqueueDropProcedure( "octave.sp_Sync_LIEUGEOGRAPHIQUE_ADRESSE",
                                  True )

            ' The recreated sp_get_LIEUGEOGRAPHIQUE_ADRESSE_IdType takes @TypeAdresse as int,
            ' matching the key column. Nothing in this step limits which integers stand for which
            ' kind of address. Any int value, negative ones included, is accepted as a type by
            ' both the lookup and the sync procedure.
            EnqueueDropProcedure( "octave.sp_get_LIEUGEOGRAPHIQUE_ADRESSE_IdType",
                                  True )

            ' As with the places table, every existing address row is discarded. The SUIVI_MAJ
            ' delete in FillSqlCommands only matches TableName 'LIEUGEOGRAPHIQUE', so records for
            ' 'LIEUGEOGRAPHIQUE_ADRESSE' stay in place.
            EnqueueDropTable( "octave.LIEUGEOGRAPHIQUE_ADRESSE",
                              True )

            ' The key (LgId, TypeAdresse) allows one address per type for each place. No foreign
            ' key ties LgId to octave.LIEUGEOGRAPHIQUE, so an address can exist for a place that
            ' is absent. Adresse and Commune are not sync parameters;
            ' sp_Sync_LIEUGEOGRAPHIQUE_ADRESSE computes them on every call.
            EnqueueWithInfo( "CREATE TABLE octave.LIEUGEOGRAPHIQUE_ADRESSE (" & Environment.NewLine &
                             "  LgId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                             "  TypeAdresse int NOT NULL," & Environment.NewLine &
                             "  LgDestinataire1 varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgDestinataire2 varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCpltAdr varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgNumVoie varchar(25) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgRep varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgRepLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgTypeVoie varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgTypeVoieLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgIntituleVoie varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgDistSpec varchar(80) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCodeDepartement varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCP varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCommuneEtrangere varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCommune varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCommuneLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgInsee varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgPays varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgPaysLibelle varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCedex varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCodeCedex varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  LgCodeCedexLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  Adresse varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  Commune varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                             "  CONSTRAINT LIEUGEOGRAPHIQUE_ADRESSE_pk PRIMARY KEY CLUSTERED (LgId, TypeAdresse)" & Environment.NewLine &
                             "    WITH (" & Environment.NewLine &
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                             ")" & Environment.NewLine &
                             "ON [PRIMARY]"
                           )

            ' Both key columns are required, so at most one address comes back. There is no lookup
            ' by LgId alone here.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_get_LIEUGEOGRAPHIQUE_ADRESSE_IdType" & Environment.NewLine &
                             "       @LgId varchar(16)," & Environment.NewLine &
                             "       @TypeAdresse int" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             "     SELECT * FROM octave.LIEUGEOGRAPHIQUE_ADRESSE" & Environment.NewLine &
                             "     WHERE ((LgId=@LgId) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine &
                             "END" )

            ' Adresse is built from the street parts, each NULL becoming an empty string, with the
            ' join trimmed after each step. With NumVoie and RepLibelle NULL, TypeVoieLibelle
            ' 'rue' and IntituleVoie 'des Lilas', the result is 'rue des Lilas'. The leading trims
            ' only remove spaces at the start, so a missing part after a present one leaves two
            ' spaces. With NumVoie '12' and RepLibelle NULL, the result is '12  rue des Lilas'.
            ' The result goes into a varchar(100) variable, so a longer text is cut at 100
            ' characters on assignment. Commune takes its first word from LgCommuneEtrangere when
            ' the code @LgCommune is NULL, and from LgCommuneLibelle otherwise, with the cedex
            ' label appended. For example, 'Lyon' and 'CEDEX 03' give 'Lyon CEDEX 03'. With both
            ' parts NULL, Adresse and Commune are stored as empty strings, never as NULL.
            EnqueueWithInfo( "CREATE PROCEDURE octave.sp_Sync_LIEUGEOGRAPHIQUE_ADRESSE" & Environment.NewLine &
                             "  	@LgId varchar(16)," & Environment.NewLine &
                             "  	@TypeAdresse int," & Environment.NewLine &
                             "  	@LgDestinataire1 varchar(38)," & Environment.NewLine &
                             "  	@LgDestinataire2 varchar(38)," & Environment.NewLine &
                             "  	@LgCpltAdr varchar(38)," & Environment.NewLine &
                             "  	@LgNumVoie varchar(25)," & Environment.NewLine &
                             "  	@LgRep varchar(16)," & Environment.NewLine &
                             "  	@LgRepLibelle varchar(250)," & Environment.NewLine &
                             "  	@LgTypeVoie varchar(16)," & Environment.NewLine &
                             "  	@LgTypeVoieLibelle varchar(250)," & Environment.NewLine &
                             "  	@LgIntituleVoie varchar(38)," & Environment.NewLine &
                             "  	@LgDistSpec varchar(38)," & Environment.NewLine &
                             "  	@LgCodeDepartement varchar(3)," & Environment.NewLine &
                             "  	@LgCP varchar(10)," & Environment.NewLine &
                             "  	@LgCommuneEtrangere varchar(255)," & Environment.NewLine &
                             "  	@LgCommune varchar(16)," & Environment.NewLine &
                             "  	@LgCommuneLibelle varchar(250)," & Environment.NewLine &
                             "  	@LgInsee varchar(5)," & Environment.NewLine &
                             "  	@LgPays varchar(16)," & Environment.NewLine &
                             "  	@LgPaysLibelle varchar(38)," & Environment.NewLine &
                             "  	@LgCedex varchar(20)," & Environment.NewLine &
                             "  	@LgCodeCedex varchar(16)," & Environment.NewLine &
                             "  	@LgCodeCedexLibelle varchar(250)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "	DECLARE @Adresse varchar(100);" & Environment.NewLine &
                             "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@LgNumVoie,'') + ' ' + ISNULL(@LgRepLibelle,'')) + ' ' + ISNULL(@LgTypeVoieLibelle,'')) + ' ' + ISNULL(@LgIntituleVoie,'')));" & Environment.NewLine &
                             Environment.NewLine &
                             "    DECLARE @Commune varchar(100);" & Environment.NewLine &
                             "	IF (@LgCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LgCommuneEtrangere,'') + ' ' + ISNULL(@LgCodeCedexLibelle,'')));" & Environment.NewLine &
                             "	IF (@LgCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LgCommuneLibelle,'') + ' ' + ISNULL(@LgCodeCedexLibelle,'')));" & Environment.NewLine &
                             Environment.NewLine &
                             "	IF ((SELECT COUNT(*) FROM octave.LIEUGEOGRAPHIQUE_ADRESSE WHERE ((LgId=@LgId) AND (TypeAdresse=@TypeAdresse))) = 0)" & Environment.NewLine &
                             "    	INSERT INTO octave.LIEUGEOGRAPHIQUE_ADRESSE" & Environment.NewLine &
                             "    	(LgId," & Environment.NewLine &
                             "    	 TypeAdresse," & Environment.NewLine &
                             "    	 LgDestinataire1," & Environment.NewLine &
                             "    	 LgDestinataire2," & Environment.NewLine &
                             "    	 LgCpltAdr," & Environment.NewLine &
                             "    	 LgNumVoie," & Environment.NewLine &
                             "    	 LgRep," & Environment.NewLine &
                             "    	 LgRepLibelle," & Environment.NewLine &
                             "    	 LgTypeVoie," & Environment.NewLine &
                             "    	 LgTypeVoieLibelle," & Environment.NewLine &
                             "    	 LgIntituleVoie," & Environment.NewLine &
                             "    	 LgDistSpec," & Environment.NewLine &
                             "    	 LgCodeDepartement," & Environment.NewLine &
                             "    	 LgCP," & Environment.NewLine &
                             "    	 LgCommuneEtrangere," & Environment.NewLine &
                             "    	 LgCommune," & Environment.NewLine &
                             "    	 LgCommuneLibelle," & Environment.NewLine &
                             "    	 LgInsee," & Environment.NewLine &
                             "    	 LgPays," & Environment.NewLine &
                             "    	 LgPaysLibelle," & Environment.NewLine &
                             "    	 LgCedex," & Environment.NewLine &
                             "    	 LgCodeCedex," & Environment.NewLine &
                             "    	 LgCodeCedexLibelle," & Environment.NewLine &
                             "    	 Adresse," & Environment.NewLine &
                             "    	 Commune)" & Environment.NewLine &
                             "    	VALUES" & Environment.NewLine &
                             "    	(@LgId," & Environment.NewLine &
                             "    	 @TypeAdresse," & Environment.NewLine &
                             "    	 @LgDestinataire1," & Environment.NewLine &
                             "    	 @LgDestinataire2," & Environment.NewLine &
                             "    	 @LgCpltAdr," & Environment.NewLine &
                             "    	 @LgNumVoie," & Environment.NewLine &
                             "    	 @LgRep," & Environment.NewLine &
                             "    	 @LgRepLibelle," & Environment.NewLine &
                             "    	 @LgTypeVoie," & Environment.NewLine &
                             "    	 @LgTypeVoieLibelle," & Environment.NewLine &
                             "    	 @LgIntituleVoie," & Environment.NewLine &
                             "    	 @LgDistSpec," & Environment.NewLine &
                             "    	 @LgCodeDepartement," & Environment.NewLine &
                             "    	 @LgCP," & Environment.NewLine &
                             "    	 @LgCommuneEtrangere," & Environment.NewLine &
                             "    	 @LgCommune," & Environment.NewLine &
                             "    	 @LgCommuneLibelle," & Environment.NewLine &
                             "    	 @LgInsee," & Environment.NewLine &
                             "    	 @LgPays," & Environment.NewLine &
                             "    	 @LgPaysLibelle," & Environment.NewLine &
                             "    	 @LgCedex," & Environment.NewLine &
                             "    	 @LgCodeCedex," & Environment.NewLine &
                             "    	 @LgCodeCedexLibelle," & Environment.NewLine &
                             "    	 @Adresse," & Environment.NewLine &
                             "    	 @Commune);" & Environment.NewLine &
                             "    ELSE" & Environment.NewLine &
                             "    	UPDATE octave.LIEUGEOGRAPHIQUE_ADRESSE" & Environment.NewLine &
                             "        SET LgId=@LgId," & Environment.NewLine &
                             "    	 	TypeAdresse=@TypeAdresse," & Environment.NewLine &
                             "    	 	LgDestinataire1=@LgDestinataire1," & Environment.NewLine &
                             "    	 	LgDestinataire2=@LgDestinataire2," & Environment.NewLine &
                             "    	 	LgCpltAdr=@LgCpltAdr," & Environment.NewLine &
                             "    	 	LgNumVoie=@LgNumVoie," & Environment.NewLine &
                             "    	 	LgRep=@LgRep," & Environment.NewLine &
                             "    	 	LgRepLibelle=@LgRepLibelle," & Environment.NewLine &
                             "    	 	LgTypeVoie=@LgTypeVoie," & Environment.NewLine &
                             "    	 	LgTypeVoieLibelle=@LgTypeVoieLibelle," & Environment.NewLine &
                             "    	 	LgIntituleVoie=@LgIntituleVoie," & Environment.NewLine &
                             "    	 	LgDistSpec=@LgDistSpec," & Environment.NewLine &
                             "    	 	LgCodeDepartement=@LgCodeDepartement," & Environment.NewLine &
                             "    	 	LgCP=@LgCP," & Environment.NewLine &
                             "    	 	LgCommuneEtrangere=@LgCommuneEtrangere," & Environment.NewLine &
                             "    	 	LgCommune=@LgCommune," & Environment.NewLine &
                             "    		LgCommuneLibelle=@LgCommuneLibelle," & Environment.NewLine &
                             "    	 	LgInsee=@LgInsee," & Environment.NewLine &
                             "    	 	LgPays=@LgPays," & Environment.NewLine &
                             "    	 	LgPaysLibelle=@LgPaysLibelle," & Environment.NewLine &
                             "    	 	LgCedex=@LgCedex," & Environment.NewLine &
                             "    	 	LgCodeCedex=@LgCodeCedex," & Environment.NewLine &
                             "    	 	LgCodeCedexLibelle=@LgCodeCedexLibelle," & Environment.NewLine &
                             "    	 	Adresse=@Adresse," & Environment.NewLine &
                             "    	 	Commune=@Commune" & Environment.NewLine &
                             "        WHERE ((LgId=@LgId) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine &
                             Environment.NewLine &
                             "END" )

            ' The sync UPDATE also sets LgId and TypeAdresse, but to the same values its WHERE
            ' clause matches, so an existing row's key never changes. A NULL @LgId or @TypeAdresse
            ' makes the COUNT zero, and the INSERT then fails on the NOT NULL key. Rows written by
            ' the sync procedure hold at most 38 characters in LgDistSpec and 16 in LgPays, the
            ' parameter widths, though the columns allow 80 and 38. With @LgCommune set and
            ' @LgCommuneLibelle NULL, a cedex label 'CEDEX 03' gives Commune 'CEDEX 03', since
            ' LTRIM drops the leading space.
            Return

        End Sub

    End Class
End Namespace
