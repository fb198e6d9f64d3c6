' Moves an InterServices SQL Server database one schema step forward by passing a fixed series of
' SQL statements to the base updater. FillSqlCommands is the only entry point. It creates the muse
' schema, then builds two tables, each with an upsert procedure and a lookup procedure. Last, it
' widens REF_COMPTABILITE and redefines that table's maintenance procedure. The statements depend
' on each other, so the order of calls matters: objects in muse need the schema first, and the
' REF_COMPTABILITE data and procedure changes need the new columns first.
Option Explicit On

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer



Namespace Lordaren.InterServices.Data.Updates

	''' <summary>
	''' Holds no fields of its own; its whole output is the statement sequence built in
	''' FillSqlCommands.
	''' </summary>
	Friend NotInheritable Class Version0087To0088Updater
		Inherits BaseSqlServerUpdater


		''' <summary>
		''' Gives the base class a fresh worker from InterServicesDataWorker.NewInstance, a new
		''' checker and the pair 87, 88, the same numbers as in the class name. The next updater
		''' passes 88, 89, so each pair starts where the previous one ends.
		''' </summary>
		Public Sub New()
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 87, 88)
		End Sub


		''' <summary>
		''' Order matters here: SQL Server rejects CREATE TABLE muse.X while the muse schema is
		''' missing. The foreign key on SUIVI_MAJ_MUSE also needs dbo.REF_COMPTABILITE to exist
		''' already, and this step does not create that table.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			' CREATE SCHEMA has no existence check, so running this step again on a database that
			' already has muse fails at this first statement.
			Enqueue("CREATE SCHEMA [muse] AUTHORIZATION [dbo];")

			' Maj_REF_COMPTABILITE can come last because nothing created in muse depends on its
			' new columns; only its own internal order matters.
			Create_SUIVI_MAJ()
			Create_MS_PRD()
			Maj_REF_COMPTABILITE()
		End Sub

		''' <summary>
		''' Creates a tracking record kept per accounting code and per table name, along with an
		''' upsert procedure and a primary-key lookup procedure for it.
		''' </summary>
		Private Sub Create_SUIVI_MAJ()
			' The composite key allows one row per pair, e.g. ('CAR', 'MS_PRD'). The foreign key
			' means a row can only be written for a code already in REF_COMPTABILITE. Because the
			' delete rule is NO ACTION, deleting such a code fails while tracking rows still point
			' to it, including a delete through Action_REF_COMPTABILITE in mode 'D'. French_CI_AS
			' compares case-insensitively, so 'car' and 'CAR' count as the same key.
			EnqueueWithInfo("CREATE TABLE muse.SUIVI_MAJ_MUSE (" & Environment.NewLine & _
				"  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [TableName] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DateDernierTraitement] datetime NOT NULL," & Environment.NewLine & _
				"  [DernierTraitementType] int NOT NULL," & Environment.NewLine & _
				"  [NbEnrTraites] int NOT NULL," & Environment.NewLine & _
				"  CONSTRAINT [SUIVI_MAJ_MUSE_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [TableName])" & Environment.NewLine & _
				"    WITH (" & Environment.NewLine & _
				"      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
				"      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine & _
				"  CONSTRAINT [SUIVI_MAJ_MUSE_fk] FOREIGN KEY ([CdComptabilite])" & Environment.NewLine & _
				"  REFERENCES [dbo].[REF_COMPTABILITE] ([IdComptabilite])" & Environment.NewLine & _
				"  ON UPDATE NO ACTION" & Environment.NewLine & _
				"  ON DELETE NO ACTION" & Environment.NewLine & _
				")" & Environment.NewLine & _
				"ON [PRIMARY]")

			' Upsert on the primary key: when COUNT(*) finds no row, it inserts all five values;
			' otherwise it overwrites the three non-key columns and leaves the key as it was.
			' Calling it twice for the same key with NbEnrTraites 10 and then 25 leaves one row
			' holding 25. The parameters have the same widths as the columns, and SQL Server
			' silently truncates longer varchar arguments, so 'CARX' would be matched and stored
			' as 'CAR'.
			EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_SUIVI_MAJ_MUSE" & Environment.NewLine & _
				"    @CdComptabilite varchar(3)," & Environment.NewLine & _
				"	@TableName varchar(30)," & Environment.NewLine & _
				"	@DateDernierTraitement datetime," & Environment.NewLine & _
				"    @DernierTraitementType int," & Environment.NewLine & _
				"    @NbEnrTraites int" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & Environment.NewLine & _
				"	IF ((SELECT COUNT(*) FROM muse.SUIVI_MAJ_MUSE WHERE ((CdComptabilite=@CdComptabilite) AND (TableName=@TableName))) = 0)" & Environment.NewLine & _
				"    	INSERT INTO muse.SUIVI_MAJ_MUSE" & Environment.NewLine & _
				"    	(CdComptabilite," & Environment.NewLine & _
				"         TableName," & Environment.NewLine & _
				"    	 DateDernierTraitement," & Environment.NewLine & _
				"    	 DernierTraitementType," & Environment.NewLine & _
				"         NbEnrTraites)" & Environment.NewLine & _
				"   		 VALUES" & Environment.NewLine & _
				"    	(@CdComptabilite," & Environment.NewLine & _
				"         @TableName," & Environment.NewLine & _
				"    	 @DateDernierTraitement," & Environment.NewLine & _
				"    	 @DernierTraitementType," & Environment.NewLine & _
				"         @NbEnrTraites);" & Environment.NewLine & _
				"    ELSE" & Environment.NewLine & _
				"    	UPDATE muse.SUIVI_MAJ_MUSE" & Environment.NewLine & _
				"    	SET DateDernierTraitement=@DateDernierTraitement," & Environment.NewLine & _
				"    	    DernierTraitementType=@DernierTraitementType," & Environment.NewLine & _
				"            NbEnrTraites=@NbEnrTraites" & Environment.NewLine & _
				"        WHERE ((CdComptabilite=@CdComptabilite) AND (TableName=@TableName));" & Environment.NewLine & Environment.NewLine & _
				"END")

			' Both parameters together form the whole primary key, so the result holds zero or one
			' row; an empty result means that pair has never been synced.
			EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_SUIVI_MAJ_MUSE_ComptaTableName" & Environment.NewLine & _
				"       @CdComptabilite varchar(3)," & Environment.NewLine & _
				"       @TableName varchar(30)" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & _
				"     SELECT * FROM muse.SUIVI_MAJ_MUSE" & Environment.NewLine & _
				"     WHERE ((CdComptabilite=@CdComptabilite) AND (TableName=@TableName));" & Environment.NewLine & _
				"END")
		End Sub

		''' <summary>
		''' Follows the same pattern as the tracking table: a table, an upsert procedure and a
		''' primary-key lookup, this time for product rows keyed by accounting code, COETAB and
		''' COPROD.
		''' </summary>
		Private Sub Create_MS_PRD()
			' Unlike SUIVI_MAJ_MUSE, this table has no foreign key, so a row may carry any
			' accounting code. Every column is NOT NULL, so every insert must supply every value.
			' decimal(12, 3) keeps 9 digits before the point and 3 after, so the largest storable
			' amount is 999999999.999. The int columns such as DADEVE hold whole numbers only.
			' Case-insensitive collation makes product codes 'ab1' and 'AB1' collide on the key.
			EnqueueWithInfo("CREATE TABLE muse.MS_PRD (" & Environment.NewLine & _
				"  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [COETAB] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [COPROD] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DECOUR] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DELON1] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DELON2] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DELON3] varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [TYPROD] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [FASTAT] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [FATARI] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [COIMP] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [GESTOC] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [REMISA] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [UNVENT] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [DADEVE] int NOT NULL," & Environment.NewLine & _
				"  [PUDEVE] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [DALIUT] int NOT NULL," & Environment.NewLine & _
				"  [TA1MHT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA1MTT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA1DAD] int NOT NULL," & Environment.NewLine & _
				"  [TA2MHT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA2MTT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA2DAD] int NOT NULL," & Environment.NewLine & _
				"  [TA3MHT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA3MTT] decimal(12, 3) NOT NULL," & Environment.NewLine & _
				"  [TA3DAD] int NOT NULL," & Environment.NewLine & _
				"  [NOIMPU] int NOT NULL," & Environment.NewLine & _
				"  [EXDEVA] int NOT NULL," & Environment.NewLine & _
				"  [EXFIVA] int NOT NULL," & Environment.NewLine & _
				"  [IMPLGA] int NOT NULL," & Environment.NewLine & _
				"  [COVALG] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [PRPECU] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [COSETV] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  [ANCOPM] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
				"  CONSTRAINT [MS_PRD_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [COETAB], [COPROD])" & Environment.NewLine & _
				"    WITH (" & Environment.NewLine & _
				"      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
				"      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
				")" & Environment.NewLine & _
				"ON [PRIMARY]")

			' Each column of MS_PRD appears here once as a parameter, once in the INSERT column
			' list and once in VALUES, and each non-key column appears once more in the UPDATE.
			' Adding a column to the table therefore means editing all four places, and also the
			' CREATE TABLE above. The key columns CdComptabilite, COETAB and COPROD are only
			' matched in the WHERE clause and never updated, so this procedure cannot re-key a
			' product. Calling it with an existing key overwrites all 31 non-key columns at once;
			' there is no partial update.
			EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_PRD" & Environment.NewLine & _
				"    @CdComptabilite varchar(3)," & Environment.NewLine & _
				"    @COETAB varchar(5)," & Environment.NewLine & _
				"    @COPROD varchar(15)," & Environment.NewLine & _
				"    @DECOUR varchar(30)," & Environment.NewLine & _
				"    @DELON1 varchar(50)," & Environment.NewLine & _
				"    @DELON2 varchar(50)," & Environment.NewLine & _
				"    @DELON3 varchar(50)," & Environment.NewLine & _
				"    @TYPROD varchar(1)," & Environment.NewLine & _
				"    @FASTAT varchar(4)," & Environment.NewLine & _
				"    @FATARI varchar(4)," & Environment.NewLine & _
				"    @COIMP varchar(2)," & Environment.NewLine & _
				"    @GESTOC varchar(1)," & Environment.NewLine & _
				"    @REMISA varchar(1)," & Environment.NewLine & _
				"    @UNVENT varchar(4)," & Environment.NewLine & _
				"    @DADEVE int," & Environment.NewLine & _
				"    @PUDEVE decimal(12, 3)," & Environment.NewLine & _
				"    @DALIUT int," & Environment.NewLine & _
				"    @TA1MHT decimal(12, 3)," & Environment.NewLine & _
				"    @TA1MTT decimal(12, 3)," & Environment.NewLine & _
				"    @TA1DAD int," & Environment.NewLine & _
				"    @TA2MHT decimal(12, 3)," & Environment.NewLine & _
				"    @TA2MTT decimal(12, 3)," & Environment.NewLine & _
				"    @TA2DAD int," & Environment.NewLine & _
				"    @TA3MHT decimal(12, 3)," & Environment.NewLine & _
				"    @TA3MTT decimal(12, 3)," & Environment.NewLine & _
				"    @TA3DAD int," & Environment.NewLine & _
				"    @NOIMPU int," & Environment.NewLine & _
				"    @EXDEVA int," & Environment.NewLine & _
				"    @EXFIVA int," & Environment.NewLine & _
				"    @IMPLGA int," & Environment.NewLine & _
				"    @COVALG varchar(1)," & Environment.NewLine & _
				"    @PRPECU varchar(1)," & Environment.NewLine & _
				"    @COSETV varchar(2)," & Environment.NewLine & _
				"    @ANCOPM varchar(15)" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & Environment.NewLine & Environment.NewLine & _
				"	IF ((SELECT COUNT(*) FROM muse.MS_PRD WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD))) = 0)" & Environment.NewLine & _
				"    	INSERT INTO muse.MS_PRD" & Environment.NewLine & _
				"    	(CdComptabilite," & Environment.NewLine & _
				"         COETAB," & Environment.NewLine & _
				"         COPROD," & Environment.NewLine & _
				"         DECOUR," & Environment.NewLine & _
				"         DELON1," & Environment.NewLine & _
				"         DELON2," & Environment.NewLine & _
				"         DELON3," & Environment.NewLine & _
				"         TYPROD," & Environment.NewLine & _
				"         FASTAT," & Environment.NewLine & _
				"         FATARI," & Environment.NewLine & _
				"         COIMP," & Environment.NewLine & _
				"         GESTOC," & Environment.NewLine & _
				"         REMISA," & Environment.NewLine & _
				"         UNVENT," & Environment.NewLine & _
				"         DADEVE," & Environment.NewLine & _
				"         PUDEVE," & Environment.NewLine & _
				"         DALIUT," & Environment.NewLine & _
				"         TA1MHT," & Environment.NewLine & _
				"         TA1MTT," & Environment.NewLine & _
				"         TA1DAD," & Environment.NewLine & _
				"         TA2MHT," & Environment.NewLine & _
				"         TA2MTT," & Environment.NewLine & _
				"         TA2DAD," & Environment.NewLine & _
				"         TA3MHT," & Environment.NewLine & _
				"         TA3MTT," & Environment.NewLine & _
				"         TA3DAD," & Environment.NewLine & _
				"         NOIMPU," & Environment.NewLine & _
				"         EXDEVA," & Environment.NewLine & _
				"         EXFIVA," & Environment.NewLine & _
				"         IMPLGA," & Environment.NewLine & _
				"         COVALG," & Environment.NewLine & _
				"         PRPECU," & Environment.NewLine & _
				"         COSETV," & Environment.NewLine & _
				"         ANCOPM)" & Environment.NewLine & _
				"   		 VALUES" & Environment.NewLine & _
				"    	(@CdComptabilite," & Environment.NewLine & _
				"         @COETAB," & Environment.NewLine & _
				"         @COPROD," & Environment.NewLine & _
				"         @DECOUR," & Environment.NewLine & _
				"         @DELON1," & Environment.NewLine & _
				"         @DELON2," & Environment.NewLine & _
				"         @DELON3," & Environment.NewLine & _
				"         @TYPROD," & Environment.NewLine & _
				"         @FASTAT," & Environment.NewLine & _
				"         @FATARI," & Environment.NewLine & _
				"         @COIMP," & Environment.NewLine & _
				"         @GESTOC," & Environment.NewLine & _
				"         @REMISA," & Environment.NewLine & _
				"         @UNVENT," & Environment.NewLine & _
				"         @DADEVE," & Environment.NewLine & _
				"         @PUDEVE," & Environment.NewLine & _
				"         @DALIUT," & Environment.NewLine & _
				"         @TA1MHT," & Environment.NewLine & _
				"         @TA1MTT," & Environment.NewLine & _
				"         @TA1DAD," & Environment.NewLine & _
				"         @TA2MHT," & Environment.NewLine & _
				"         @TA2MTT," & Environment.NewLine & _
				"         @TA2DAD," & Environment.NewLine & _
				"         @TA3MHT," & Environment.NewLine & _
				"         @TA3MTT," & Environment.NewLine & _
				"         @TA3DAD," & Environment.NewLine & _
				"         @NOIMPU," & Environment.NewLine & _
				"         @EXDEVA," & Environment.NewLine & _
				"         @EXFIVA," & Environment.NewLine & _
				"         @IMPLGA," & Environment.NewLine & _
				"         @COVALG," & Environment.NewLine & _
				"         @PRPECU," & Environment.NewLine & _
				"         @COSETV," & Environment.NewLine & _
				"         @ANCOPM);" & Environment.NewLine & _
				"    ELSE" & Environment.NewLine & _
				"    	UPDATE muse.MS_PRD" & Environment.NewLine & _
				"    	SET DECOUR=@DECOUR," & Environment.NewLine & _
				"            DELON1=@DELON1," & Environment.NewLine & _
				"            DELON2=@DELON2," & Environment.NewLine & _
				"            DELON3=@DELON3," & Environment.NewLine & _
				"            TYPROD=@TYPROD," & Environment.NewLine & _
				"            FASTAT=@FASTAT," & Environment.NewLine & _
				"            FATARI=@FATARI," & Environment.NewLine & _
				"            COIMP=@COIMP," & Environment.NewLine & _
				"            GESTOC=@GESTOC," & Environment.NewLine & _
				"            REMISA=@REMISA," & Environment.NewLine & _
				"            UNVENT=@UNVENT," & Environment.NewLine & _
				"            DADEVE=@DADEVE," & Environment.NewLine & _
				"            PUDEVE=@PUDEVE," & Environment.NewLine & _
				"            DALIUT=@DALIUT," & Environment.NewLine & _
				"            TA1MHT=@TA1MHT," & Environment.NewLine & _
				"            TA1MTT=@TA1MTT," & Environment.NewLine & _
				"            TA1DAD=@TA1DAD," & Environment.NewLine & _
				"            TA2MHT=@TA2MHT," & Environment.NewLine & _
				"            TA2MTT=@TA2MTT," & Environment.NewLine & _
				"            TA2DAD=@TA2DAD," & Environment.NewLine & _
				"            TA3MHT=@TA3MHT," & Environment.NewLine & _
				"            TA3MTT=@TA3MTT," & Environment.NewLine & _
				"            TA3DAD=@TA3DAD," & Environment.NewLine & _
				"            NOIMPU=@NOIMPU," & Environment.NewLine & _
				"            EXDEVA=@EXDEVA," & Environment.NewLine & _
				"            EXFIVA=@EXFIVA," & Environment.NewLine & _
				"            IMPLGA=@IMPLGA," & Environment.NewLine & _
				"            COVALG=@COVALG," & Environment.NewLine & _
				"            PRPECU=@PRPECU," & Environment.NewLine & _
				"            COSETV=@COSETV," & Environment.NewLine & _
				"            ANCOPM=@ANCOPM" & Environment.NewLine & _
				"        WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD));" & Environment.NewLine & Environment.NewLine & _
				"END")

			' Filters on all three primary-key columns, so it returns zero or one product row.
			EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_PRD_Pk" & Environment.NewLine & _
				"       @CdComptabilite varchar(3)," & Environment.NewLine & _
				"       @COETAB varchar(5)," & Environment.NewLine & _
				"       @COPROD varchar(15)" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & _
				"     SELECT * FROM muse.MS_PRD" & Environment.NewLine & _
				"     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD));" & Environment.NewLine & _
				"END")
		End Sub

		''' <summary>
		''' Adds two columns to dbo.REF_COMPTABILITE, fills one of them for three known codes, then
		''' redefines the table's maintenance procedure so it reads and writes both new columns.
		''' </summary>
		Private Sub Maj_REF_COMPTABILITE()
			' The columns must exist before the UPDATEs and the ALTER PROCEDURE below, because
			' both name them and SQL Server rejects references to missing columns of an existing
			' table.
			EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "NumEmetteurSepa", "varchar(20)", False)
			EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "MuseCodeEtablissement", "varchar(5)", False)

			' Each UPDATE touches only the row with that exact code. A code that is absent matches
			' nothing and succeeds with no rows changed. Rows with any other code keep the new
			' column as it was when created.
			Enqueue("UPDATE dbo.REF_COMPTABILITE SET MuseCodeEtablissement='00001' WHERE IdComptabilite='CAR';")
			Enqueue("UPDATE dbo.REF_COMPTABILITE SET MuseCodeEtablissement='00001' WHERE IdComptabilite='CRA';")
			Enqueue("UPDATE dbo.REF_COMPTABILITE SET MuseCodeEtablissement='00001' WHERE IdComptabilite='CAB';")

			' ALTER needs the procedure to exist already. Neither new parameter has a default, so
			' every caller must pass all fourteen arguments. @MODE chooses the action: 'I'
			' inserts, 'U' rewrites every column except IdComptabilite, and 'D' deletes. The three
			' IF blocks are independent, so any other value, e.g. 'X', does nothing and raises no
			' error. A 'U' or 'D' for a code that does not exist changes no row and also raises no
			' error.
			EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_COMPTABILITE" & Environment.NewLine & _
				"       @MODE char(1)," & Environment.NewLine & _
				"       @IdComptabilite varchar(3)," & Environment.NewLine & _
				"       @Libelle varchar(100)," & Environment.NewLine & _
				"       @CodeLogiciel varchar(4)," & Environment.NewLine & _
				"       @NumEmetteurPrelAuto varchar(6)," & Environment.NewLine & _
				"       @Rib varchar(100)," & Environment.NewLine & _
				"       @Iban varchar(100)," & Environment.NewLine & _
				"       @Bic varchar(100)," & Environment.NewLine & _
				"       @DomiciliationRib varchar(100)," & Environment.NewLine & _
				"       @OrdreCheque varchar(100)," & Environment.NewLine & _
				"       @DtMajEtatRestes datetime," & Environment.NewLine & _
				"       @UserMajEtatRestes varchar(50)," & Environment.NewLine & _
				"       @NumEmetteurSepa varchar(20)," & Environment.NewLine & _
				"       @MuseCodeEtablissement varchar(5)" & Environment.NewLine & _
				"AS" & Environment.NewLine & _
				"BEGIN" & Environment.NewLine & Environment.NewLine & _
				"     IF (@MODE='I')" & Environment.NewLine & _
				"     BEGIN" & Environment.NewLine & _
				"            INSERT INTO dbo.REF_COMPTABILITE" & Environment.NewLine & _
				"                   (IdComptabilite," & Environment.NewLine & _
				"                    Libelle," & Environment.NewLine & _
				"                    CodeLogiciel," & Environment.NewLine & _
				"                    NumEmetteurPrelAuto," & Environment.NewLine & _
				"                    Rib," & Environment.NewLine & _
				"                    Iban," & Environment.NewLine & _
				"                    Bic," & Environment.NewLine & _
				"                    DomiciliationRib," & Environment.NewLine & _
				"                    OrdreCheque," & Environment.NewLine & _
				"                    DtMajEtatRestes," & Environment.NewLine & _
				"                    UserMajEtatRestes," & Environment.NewLine & _
				"                    NumEmetteurSepa," & Environment.NewLine & _
				"                    MuseCodeEtablissement)" & Environment.NewLine & _
				"            VALUES" & Environment.NewLine & _
				"                   (@IdComptabilite," & Environment.NewLine & _
				"                    @Libelle," & Environment.NewLine & _
				"                    @CodeLogiciel," & Environment.NewLine & _
				"                    @NumEmetteurPrelAuto," & Environment.NewLine & _
				"                    @Rib," & Environment.NewLine & _
				"                    @Iban," & Environment.NewLine & _
				"                    @Bic," & Environment.NewLine & _
				"                    @DomiciliationRib," & Environment.NewLine & _
				"                    @OrdreCheque," & Environment.NewLine & _
				"                    @DtMajEtatRestes," & Environment.NewLine & _
				"                    @UserMajEtatRestes," & Environment.NewLine & _
				"                    @NumEmetteurSepa," & Environment.NewLine & _
				"                    @MuseCodeEtablissement);" & Environment.NewLine & _
				"     END" & Environment.NewLine & Environment.NewLine & _
				"     IF (@MODE='U')" & Environment.NewLine & _
				"            UPDATE dbo.REF_COMPTABILITE" & Environment.NewLine & _
				"            SET CodeLogiciel=@CodeLogiciel," & Environment.NewLine & _
				"                Libelle=@Libelle," & Environment.NewLine & _
				"                NumEmetteurPrelAuto=@NumEmetteurPrelAuto," & Environment.NewLine & _
				"                Rib=@Rib," & Environment.NewLine & _
				"                Iban=@Iban," & Environment.NewLine & _
				"                Bic=@Bic," & Environment.NewLine & _
				"                DomiciliationRib=@DomiciliationRib," & Environment.NewLine & _
				"                OrdreCheque=@OrdreCheque," & Environment.NewLine & _
				"                DtMajEtatRestes=@DtMajEtatRestes," & Environment.NewLine & _
				"                UserMajEtatRestes=@UserMajEtatRestes," & Environment.NewLine & _
				"                NumEmetteurSepa=@NumEmetteurSepa," & Environment.NewLine & _
				"                MuseCodeEtablissement=@MuseCodeEtablissement" & Environment.NewLine & _
				"            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine & Environment.NewLine & _
				"     IF (@MODE='D')" & Environment.NewLine & _
				"            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine & _
				"            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine & Environment.NewLine & _
				"END")
		End Sub

	End Class

End Namespace
