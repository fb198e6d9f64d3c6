' Rebuilds the octave.LOCATION and octave.LOCATION_ADRESSE tables, along with their lookup and
' sync stored procedures, by passing an ordered series of SQL statements to the Enqueue helpers of
' BaseSqlServerUpdater. FillSqlCommands drives all of it: it first adds the LOCATION statements,
' then the LOCATION_ADRESSE statements, and last a delete from octave.SUIVI_MAJ. Each table
' follows the same order: drop its procedures, drop the table, create the table and its indexes,
' then create the procedures again. Both tables are dropped and recreated rather than altered, so
' they hold no rows once these statements have run.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Sealed and visible only inside its assembly, the class keeps no state of its own; its whole
  ''' behaviour is the statement list it builds in FillSqlCommands.
  ''' </summary>
  Friend NotInheritable Class Version0137To0138Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Passes the base constructor a worker from InterServicesDataWorker.NewInstance, a new
    ''' InterServicesDataChecker, and the numbers 137 and 138, which match the pair in the class
    ''' name.
    ''' </summary>
    Public Sub New()
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 137, 138)
    End Sub

    ''' <summary>
    ''' The order of calls here sets the order of the statements. Every LOCATION statement comes
    ''' before any LOCATION_ADRESSE statement, and the SUIVI_MAJ delete comes after both.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' LOCATION_ADRESSE uses the same LocId values, but no constraint ties it to LOCATION, so
      ' neither table's DDL needs the other to exist first.
      Create_LOCATION()
      Create_LOCATION_ADRESSE()

      ' This statement comes after both tables have been recreated. It removes every
      ' octave.SUIVI_MAJ row whose TableName is 'LOCATION' and leaves rows for 'LOCATION_ADRESSE',
      ' or any other name, untouched.
      Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='LOCATION';")
    End Sub

    ''' <summary>
    ''' Rebuilds LOCATION in four steps: drop the six procedures, drop the table, create the table
    ''' with ten indexes, then recreate the six procedures. Adding a column means changing the
    ''' CREATE TABLE text, the sync procedure's parameter list, its INSERT column and value lists,
    ''' and its UPDATE list together, or the procedure and table drift apart.
    ''' </summary>
    Private Sub Create_LOCATION()
      ' Each of these procedures is recreated further down, so it is dropped first; otherwise
      ' CREATE PROCEDURE would fail on an existing object with the same name.
      EnqueueDropProcedure("octave.sp_Sync_LOCATION", True)
      EnqueueDropProcedure("octave.sp_get_LOCATION_Id", True)
      EnqueueDropProcedure("octave.sp_get_LOCATION_Siret", True)
      EnqueueDropProcedure("octave.sp_get_LOCATION_Numagrit", True)
      EnqueueDropProcedure("octave.sp_get_LOCATION_EtabId", True)
      EnqueueDropProcedure("octave.sp_getcol_LOCATION_EntId", True)
      ' Dropping the table discards every existing LOCATION row, and nothing in this updater
      ' copies old data forward.
      EnqueueDropTable("octave.[LOCATION]", True)

      ' LocId is the clustered primary key, so no two rows share a LocId. LocStatut,
      ' StatutLibelle, Actif, LocCrDt, LocCreId, LocUpd and LocModId are NOT NULL, so a sync call
      ' that leaves any of them NULL fails; every other column accepts NULL. The text columns use
      ' French_CI_AS, a case-insensitive collation, so comparing them against a parameter ignores
      ' letter case.
      EnqueueWithInfo(
        "CREATE TABLE octave.LOCATION (" & Environment.NewLine &
        "  LocId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  LocEntId varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocEtabId varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocSiret varchar(14) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocNumagrit varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCodeInterne varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCleRDO varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocTypeEtablissement varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  TypeEtablissementLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCateg varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  CategLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocApet varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  ApetLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocDateCreationEtab datetime NULL," & Environment.NewLine &
        "  LocDateCessation datetime NULL," & Environment.NewLine &
        "  LocMotifCessation varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  MotifCessationLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocStatut varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  StatutLibelle varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  Actif bit NOT NULL," & Environment.NewLine &
        "  LocNotes varchar(max) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocNotesVal varchar(max) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocName varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocPhone varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocMobile varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocFax varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocEmail varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCrDt datetime NOT NULL," & Environment.NewLine &
        "  LocCreId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  LocUpd datetime NOT NULL," & Environment.NewLine &
        "  LocModId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  CONSTRAINT LOCATION_pk PRIMARY KEY CLUSTERED (LocId)" & Environment.NewLine &
        "    WITH (" & Environment.NewLine &
        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
        ")" & Environment.NewLine &
        "ON [PRIMARY]")
      ' These nine single-column indexes sit on the PRIMARY filegroup, the same one the table
      ' uses. They cover the columns the lookup procedures filter on, plus several code and
      ' creator/modifier columns; LocEtabId is indexed separately below.
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx", "LocEntId", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx2", "LocCodeInterne", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx3", "LocSiret", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx4", "LocNumagrit", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx5", "LocCleRDO", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx6", "LocTypeEtablissement", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx7", "LocCateg", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx8", "LocCreId", "PRIMARY")
      EnqueueCreateIndex("octave.LOCATION", "LOCATION_idx9", "LocModId", "PRIMARY")
      ' LocEtabId is the only uniquely indexed lookup column. A sync that gives one LocId the
      ' LocEtabId already held by another row fails on this index. The index leaves out NULLs, so
      ' any number of rentals may have no LocEtabId.
      Enqueue("CREATE UNIQUE NONCLUSTERED INDEX LOCATION_uq ON octave.LOCATION (LocEtabId) WHERE LocEtabId IS NOT NULL ON [PRIMARY];")

      ' Looks up a row by primary key and returns zero or one row with every column. T-SQL accepts
      ' CREATE PROCEDURE only at the start of a batch, so each procedure is kept as its own string
      ' with nothing before CREATE.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_get_LOCATION_Id" & Environment.NewLine &
        "       @LocId varchar(16)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.[LOCATION]" & Environment.NewLine &
        "     WHERE LocId=@LocId;" & Environment.NewLine &
        "END")
      ' The table definition puts no unique constraint on LocSiret, so this lookup can return
      ' several rows for one value, and callers cannot count on a single match.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_get_LOCATION_Siret" & Environment.NewLine &
        "       @LocSiret varchar(14)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.[LOCATION]" & Environment.NewLine &
        "     WHERE LocSiret=@LocSiret;" & Environment.NewLine &
        "END")
      ' Has the same shape as the LocSiret lookup but filters on LocNumagrit, which LOCATION_idx4
      ' covers and which is likewise not unique in the table definition.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_get_LOCATION_Numagrit" & Environment.NewLine &
        "       @LocNumagrit varchar(50)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.[LOCATION]" & Environment.NewLine &
        "     WHERE LocNumagrit=@LocNumagrit;" & Environment.NewLine &
        "END")
      ' The filtered unique index limits this lookup to zero or one row for a non-NULL value. A
      ' NULL @LocEtabId matches no row under the default ANSI_NULLS ON, because = never treats
      ' NULL as equal.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_get_LOCATION_EtabId" & Environment.NewLine &
        "       @LocEtabId varchar(16)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.[LOCATION]" & Environment.NewLine &
        "     WHERE LocEtabId=@LocEtabId;" & Environment.NewLine &
        "END")
      ' Returns every row that shares one LocEntId. That column is indexed but not unique, so the
      ' result can be any size, including empty.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_getcol_LOCATION_EntId" & Environment.NewLine &
        "       @LocEntId varchar(16)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.[LOCATION]" & Environment.NewLine &
        "     WHERE LocEntId=@LocEntId;" & Environment.NewLine &
        "END")

      ' Upserts one LOCATION row keyed on @locid. Actif is never passed in: it is 1 when
      ' @StatutLibelle is 'Actif' and 0 when it is 'Inactif'; any other value, NULL included,
      ' leaves @Actif NULL, which the NOT NULL Actif column rejects. With no row for @locid, a
      ' full INSERT runs; otherwise an UPDATE rewrites every column except LocId, including
      ' LocCrDt and LocCreId, so a NULL argument clears a nullable column. Some parameters feed
      ' differently named columns: @locsiren fills LocSiret and @locstatfiche_ fills LocStatut.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_Sync_LOCATION" & Environment.NewLine &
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
        "BEGIN" & Environment.NewLine & Environment.NewLine &
        "	DECLARE @Actif bit;" & Environment.NewLine &
        "    IF (@StatutLibelle='Actif') SET @Actif=1;" & Environment.NewLine &
        "    IF (@StatutLibelle='Inactif') SET @Actif=0;" & Environment.NewLine & Environment.NewLine &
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
        "        WHERE LocId=@locid;" & Environment.NewLine & Environment.NewLine &
        "END")

    End Sub

    ''' <summary>
    ''' Rebuilds LOCATION_ADRESSE the same way: drop its two procedures and the table, create the
    ''' table, then recreate the lookup and the sync procedure. The sync UPDATE also sets LocId and
    ''' TypeAdresse, but to the same values its WHERE matched, so a row's key never changes.
    ''' </summary>
    Private Sub Create_LOCATION_ADRESSE()
      ' Both procedures are recreated below, so they are dropped before the table they read, just
      ' as for LOCATION.
      EnqueueDropProcedure("octave.sp_Sync_LOCATION_ADRESSE", True)
      EnqueueDropProcedure("octave.sp_get_LOCATION_ADRESSE_IdType", True)
      ' As with LOCATION, dropping the table discards every stored address.
      EnqueueDropTable("octave.LOCATION_ADRESSE", True)

      ' The key is the pair (LocId, TypeAdresse), so one LocId can hold one address per
      ' TypeAdresse value: LocId 'A' with types 1 and 2 makes two rows, but two rows of the same
      ' type cannot exist. Callers never supply Adresse and Commune; sp_Sync_LOCATION_ADRESSE
      ' computes them from the other parameters on every write.
      EnqueueWithInfo(
        "CREATE TABLE octave.LOCATION_ADRESSE (" & Environment.NewLine &
        "  LocId varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
        "  TypeAdresse int NOT NULL," & Environment.NewLine &
        "  LocDestinataire1 varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocDestinataire2 varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCpltAdr varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocNumVoie varchar(25) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocRep varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocRepLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocTypeVoie varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocTypeVoieLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocIntituleVoie varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocDistSpec varchar(80) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCodeDepartement varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCP varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCommuneEtrangere varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCommune varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCommuneLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocInsee varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocPays varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocPaysLibelle varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCedex varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCodeCedex varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  LocCodeCedexLibelle varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  Adresse varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  Commune varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
        "  CONSTRAINT LOCATION_ADRESSE_pk PRIMARY KEY CLUSTERED (LocId, TypeAdresse)" & Environment.NewLine &
        "    WITH (" & Environment.NewLine &
        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
        ")" & Environment.NewLine &
        "ON [PRIMARY]")

      ' Reads one address by the full composite key through the clustered primary key and returns
      ' zero or one row.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_get_LOCATION_ADRESSE_IdType" & Environment.NewLine &
        "       @LocId varchar(16)," & Environment.NewLine &
        "       @TypeAdresse int" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     SELECT * FROM octave.LOCATION_ADRESSE" & Environment.NewLine &
        "     WHERE ((LocId=@LocId) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine &
        "END")

      ' Upserts one address keyed on (@LocId, @TypeAdresse), building Adresse and Commune first.
      ' Adresse joins number, LocRepLibelle, street-type label and street name with spaces,
      ' turning each NULL into '' and left-trimming after every join. For '12', NULL, 'rue', 'des
      ' Lilas' this gives '12 ', then '12  rue', then '12  rue des Lilas', keeping a double space.
      ' Assigning to varchar(100) silently truncates longer text. Commune takes
      ' LocCommuneEtrangere when @LocCommune is NULL, otherwise LocCommuneLibelle, plus the Cedex
      ' label.
      EnqueueWithInfo(
        "CREATE PROCEDURE octave.sp_Sync_LOCATION_ADRESSE" & Environment.NewLine &
        "  	@LocId varchar(16)," & Environment.NewLine &
        "  	@TypeAdresse int," & Environment.NewLine &
        "  	@LocDestinataire1 varchar(38)," & Environment.NewLine &
        "  	@LocDestinataire2 varchar(38)," & Environment.NewLine &
        "  	@LocCpltAdr varchar(38)," & Environment.NewLine &
        "  	@LocNumVoie varchar(25)," & Environment.NewLine &
        "  	@LocRep varchar(16)," & Environment.NewLine &
        "  	@LocRepLibelle varchar(250)," & Environment.NewLine &
        "  	@LocTypeVoie varchar(16)," & Environment.NewLine &
        "  	@LocTypeVoieLibelle varchar(250)," & Environment.NewLine &
        "  	@LocIntituleVoie varchar(38)," & Environment.NewLine &
        "  	@LocDistSpec varchar(38)," & Environment.NewLine &
        "  	@LocCodeDepartement varchar(3)," & Environment.NewLine &
        "  	@LocCP varchar(10)," & Environment.NewLine &
        "  	@LocCommuneEtrangere varchar(255)," & Environment.NewLine &
        "  	@LocCommune varchar(16)," & Environment.NewLine &
        "  	@LocCommuneLibelle varchar(250)," & Environment.NewLine &
        "  	@LocInsee varchar(5)," & Environment.NewLine &
        "  	@LocPays varchar(16)," & Environment.NewLine &
        "  	@LocPaysLibelle varchar(38)," & Environment.NewLine &
        "  	@LocCedex varchar(20)," & Environment.NewLine &
        "  	@LocCodeCedex varchar(16)," & Environment.NewLine &
        "  	@LocCodeCedexLibelle varchar(250)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine & Environment.NewLine &
        "	DECLARE @Adresse varchar(100);" & Environment.NewLine &
        "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@LocNumVoie,'') + ' ' + ISNULL(@LocRepLibelle,'')) + ' ' + ISNULL(@LocTypeVoieLibelle,'')) + ' ' + ISNULL(@LocIntituleVoie,'')));" & Environment.NewLine & Environment.NewLine &
        "    DECLARE @Commune varchar(100);" & Environment.NewLine &
        "	IF (@LocCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LocCommuneEtrangere,'') + ' ' + ISNULL(@LocCodeCedexLibelle,'')));" & Environment.NewLine &
        "	IF (@LocCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LocCommuneLibelle,'') + ' ' + ISNULL(@LocCodeCedexLibelle,'')));" & Environment.NewLine & Environment.NewLine &
        "	IF ((SELECT COUNT(*) FROM octave.LOCATION_ADRESSE WHERE ((LocId=@LocId) AND (TypeAdresse=@TypeAdresse))) = 0)" & Environment.NewLine &
        "    	INSERT INTO octave.LOCATION_ADRESSE" & Environment.NewLine &
        "    	(LocId," & Environment.NewLine &
        "    	 TypeAdresse," & Environment.NewLine &
        "    	 LocDestinataire1," & Environment.NewLine &
        "    	 LocDestinataire2," & Environment.NewLine &
        "    	 LocCpltAdr," & Environment.NewLine &
        "    	 LocNumVoie," & Environment.NewLine &
        "    	 LocRep," & Environment.NewLine &
        "    	 LocRepLibelle," & Environment.NewLine &
        "    	 LocTypeVoie," & Environment.NewLine &
        "    	 LocTypeVoieLibelle," & Environment.NewLine &
        "    	 LocIntituleVoie," & Environment.NewLine &
        "    	 LocDistSpec," & Environment.NewLine &
        "    	 LocCodeDepartement," & Environment.NewLine &
        "    	 LocCP," & Environment.NewLine &
        "    	 LocCommuneEtrangere," & Environment.NewLine &
        "    	 LocCommune," & Environment.NewLine &
        "    	 LocCommuneLibelle," & Environment.NewLine &
        "    	 LocInsee," & Environment.NewLine &
        "    	 LocPays," & Environment.NewLine &
        "    	 LocPaysLibelle," & Environment.NewLine &
        "    	 LocCedex," & Environment.NewLine &
        "    	 LocCodeCedex," & Environment.NewLine &
        "    	 LocCodeCedexLibelle," & Environment.NewLine &
        "    	 Adresse," & Environment.NewLine &
        "    	 Commune)" & Environment.NewLine &
        "    	VALUES" & Environment.NewLine &
        "    	(@LocId," & Environment.NewLine &
        "    	 @TypeAdresse," & Environment.NewLine &
        "    	 @LocDestinataire1," & Environment.NewLine &
        "    	 @LocDestinataire2," & Environment.NewLine &
        "    	 @LocCpltAdr," & Environment.NewLine &
        "    	 @LocNumVoie," & Environment.NewLine &
        "    	 @LocRep," & Environment.NewLine &
        "    	 @LocRepLibelle," & Environment.NewLine &
        "    	 @LocTypeVoie," & Environment.NewLine &
        "    	 @LocTypeVoieLibelle," & Environment.NewLine &
        "    	 @LocIntituleVoie," & Environment.NewLine &
        "    	 @LocDistSpec," & Environment.NewLine &
        "    	 @LocCodeDepartement," & Environment.NewLine &
        "    	 @LocCP," & Environment.NewLine &
        "    	 @LocCommuneEtrangere," & Environment.NewLine &
        "    	 @LocCommune," & Environment.NewLine &
        "    	 @LocCommuneLibelle," & Environment.NewLine &
        "    	 @LocInsee," & Environment.NewLine &
        "    	 @LocPays," & Environment.NewLine &
        "    	 @LocPaysLibelle," & Environment.NewLine &
        "    	 @LocCedex," & Environment.NewLine &
        "    	 @LocCodeCedex," & Environment.NewLine &
        "    	 @LocCodeCedexLibelle," & Environment.NewLine &
        "    	 @Adresse," & Environment.NewLine &
        "    	 @Commune);" & Environment.NewLine &
        "    ELSE" & Environment.NewLine &
        "    	UPDATE octave.LOCATION_ADRESSE" & Environment.NewLine &
        "        SET LocId=@LocId," & Environment.NewLine &
        "    	 	TypeAdresse=@TypeAdresse," & Environment.NewLine &
        "    	 	LocDestinataire1=@LocDestinataire1," & Environment.NewLine &
        "    	 	LocDestinataire2=@LocDestinataire2," & Environment.NewLine &
        "    	 	LocCpltAdr=@LocCpltAdr," & Environment.NewLine &
        "    	 	LocNumVoie=@LocNumVoie," & Environment.NewLine &
        "    	 	LocRep=@LocRep," & Environment.NewLine &
        "    	 	LocRepLibelle=@LocRepLibelle," & Environment.NewLine &
        "    	 	LocTypeVoie=@LocTypeVoie," & Environment.NewLine &
        "    	 	LocTypeVoieLibelle=@LocTypeVoieLibelle," & Environment.NewLine &
        "    	 	LocIntituleVoie=@LocIntituleVoie," & Environment.NewLine &
        "    	 	LocDistSpec=@LocDistSpec," & Environment.NewLine &
        "    	 	LocCodeDepartement=@LocCodeDepartement," & Environment.NewLine &
        "    	 	LocCP=@LocCP," & Environment.NewLine &
        "    	 	LocCommuneEtrangere=@LocCommuneEtrangere," & Environment.NewLine &
        "    	 	LocCommune=@LocCommune," & Environment.NewLine &
        "    		LocCommuneLibelle=@LocCommuneLibelle," & Environment.NewLine &
        "    	 	LocInsee=@LocInsee," & Environment.NewLine &
        "    	 	LocPays=@LocPays," & Environment.NewLine &
        "    	 	LocPaysLibelle=@LocPaysLibelle," & Environment.NewLine &
        "    	 	LocCedex=@LocCedex," & Environment.NewLine &
        "    	 	LocCodeCedex=@LocCodeCedex," & Environment.NewLine &
        "    	 	LocCodeCedexLibelle=@LocCodeCedexLibelle," & Environment.NewLine &
        "    	 	Adresse=@Adresse," & Environment.NewLine &
        "    	 	Commune=@Commune" & Environment.NewLine &
        "        WHERE ((LocId=@LocId) AND (TypeAdresse=@TypeAdresse));" & Environment.NewLine & Environment.NewLine &
        "END")
    End Sub

  End Class

End Namespace
