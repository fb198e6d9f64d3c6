Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Upgrade step that adds the person, holding, cattle, movement, contact and lactation tables,
    ''' one insert procedure per table, and the person/commune view.
    ''' </summary>
    Friend NotInheritable Class Version0031To0032Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor takes no arguments, so the step can be built with a plain New. It passes
        ''' four values to BaseSqlServerUpdater: the object returned by
        ''' BelterexDataWorker.NewInstance, a BelterexDataChecker created here for this updater
        ''' alone, and the version pair 31 and 32. FillSqlCommands, further down, is the override
        ''' that queues this step's DDL through EnqueueWithInfo, EnqueueCreatePrimaryKey and
        ''' EnqueueCreateIndex. The queue order there follows the dependencies between objects, so
        ''' any new statement has to be placed after the objects it refers to.
        ''' </summary>
        Public Sub New()
            ' The two numbers are the schema version this step starts from and the one it
            ' produces, matching the class name.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 31, 32)
        End Sub

        ''' <summary>
        ''' Each table is queued before its key, indexes and procedure, and RVG_PERSID before the
        ''' view that reads it. None of the statements checks whether its object already exists, so
        ''' running this again on a database that already has these objects fails at the first
        ''' CREATE TABLE.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Every character column uses French_CI_AS, so keys and joins ignore case but not
            ' accents. 'dupont' and 'DUPONT' are the same NUPERS, while 'é' and 'e' differ. This
            ' table declares its clustered key inline; the later tables get their keys through
            ' EnqueueCreatePrimaryKey after creation.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_PERSID] (" & Environment.NewLine &
                            "  [NUPERS] char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [SICIVI] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPOST] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUDEPA] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUCOMM] char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NORASO] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PRENOM] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ADRES1] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ADRES2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUTELE] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUSIPE] varchar(14) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPRED] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  CONSTRAINT [RVG_PERSID_pk] PRIMARY KEY CLUSTERED ([NUPERS])" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' Covers the three columns the V_RVG_PERSID join compares; column order inside the
            ' join condition does not affect its use.
            EnqueueCreateIndex("belterex.RVG_PERSID", "RVG_PERSID_idx", "COPOST, NUDEPA,NUCOMM", "INDEX")

            ' None of the parameters has a default, so callers must pass all of them, sending
            ' DBNull for nullable columns. A string longer than its parameter's declared size is
            ' cut to that size without error, whereas a direct INSERT of the same value into the
            ' table raises a truncation error.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_PERSID" & Environment.NewLine &
                            "       @NUPERS char(10)," & Environment.NewLine &
                            "       @SICIVI varchar(4)," & Environment.NewLine &
                            "       @COPOST char(5)," & Environment.NewLine &
                            "       @NUDEPA char(2)," & Environment.NewLine &
                            "       @NUCOMM char(3)," & Environment.NewLine &
                            "       @NORASO varchar(30)," & Environment.NewLine &
                            "       @PRENOM varchar(30)," & Environment.NewLine &
                            "       @ADRES1 varchar(30)," & Environment.NewLine &
                            "       @ADRES2 varchar(30)," & Environment.NewLine &
                            "       @NUTELE varchar(30)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @NUSIPE varchar(14)," & Environment.NewLine &
                            "       @COPRED varchar(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.RVG_PERSID" & Environment.NewLine &
                            "           (NUPERS," & Environment.NewLine &
                            "            SICIVI," & Environment.NewLine &
                            "            COPOST," & Environment.NewLine &
                            "            NUDEPA," & Environment.NewLine &
                            "            NUCOMM," & Environment.NewLine &
                            "            NORASO," & Environment.NewLine &
                            "            PRENOM," & Environment.NewLine &
                            "            ADRES1," & Environment.NewLine &
                            "            ADRES2," & Environment.NewLine &
                            "            NUTELE," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            COOC," & Environment.NewLine &
                            "            COSI," & Environment.NewLine &
                            "            COSU," & Environment.NewLine &
                            "            NUSIPE," & Environment.NewLine &
                            "            COPRED)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@NUPERS," & Environment.NewLine &
                            "            RTRIM(@SICIVI)," & Environment.NewLine &
                            "            @COPOST," & Environment.NewLine &
                            "            @NUDEPA," & Environment.NewLine &
                            "            @NUCOMM," & Environment.NewLine &
                            "            @NORASO," & Environment.NewLine &
                            "            @PRENOM," & Environment.NewLine &
                            "            @ADRES1," & Environment.NewLine &
                            "            @ADRES2," & Environment.NewLine &
                            "            @NUTELE," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @COOC," & Environment.NewLine &
                            "            @COSI," & Environment.NewLine &
                            "            @COSU," & Environment.NewLine &
                            "            @NUSIPE," & Environment.NewLine &
                            "            @COPRED)" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' WITH SCHEMABINDING ties this view to RVG_PERSID and RFCOPO. Neither table can be
            ' dropped, and no column the view reads can be altered, until the view is dropped or
            ' changed first. It also requires the two-part belterex names and the explicit column
            ' list used here. RFCOPO is not created in this step, so it must already exist when
            ' this statement runs.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_PERSID" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT d.NUPERS," & Environment.NewLine &
                            "         d.SICIVI," & Environment.NewLine &
                            "         d.NORASO," & Environment.NewLine &
                            "         d.PRENOM," & Environment.NewLine &
                            "         d.ADRES1," & Environment.NewLine &
                            "         d.ADRES2," & Environment.NewLine &
                            "         c.COPOST," & Environment.NewLine &
                            "         c.LIBELO AS Commune," & Environment.NewLine &
                            "         d.NUTELE," & Environment.NewLine &
                            "         d.NUSIPE," & Environment.NewLine &
                            "         d.COPRED" & Environment.NewLine &
                            "  FROM belterex.RVG_PERSID d" & Environment.NewLine &
                            "  INNER JOIN belterex.RFCOPO c" & Environment.NewLine &
                            "  ON (d.NUCOMM = c.NUCOMM)" & Environment.NewLine &
                            "      AND (d.NUDEPA = c.NUDEPA)" & Environment.NewLine &
                            "      AND (d.COPOST = c.COPOST);")

            ' Unlike the other tables, DMAJ and UMAJ are nullable here, so a row can exist without
            ' an update stamp while DCRE and UCRE are always required.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_NUCHEP] (" & Environment.NewLine &
                            "  [COPACH] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUCHEP] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [CODACT] bit NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NULL," & Environment.NewLine &
                            "  [UCRE] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [UMAJ] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [ORIG] varchar(1) COLLATE French_CI_AS NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' The key is added after the table is created. From then on a second row with the same
            ' COPACH and NUCHEP, compared without regard to case, is rejected.
            EnqueueCreatePrimaryKey("belterex.RVG_NUCHEP", "RVG_NUCHEP_pk", "COPACH, NUCHEP", "BELTEREX")

            ' CODACT arrives as char(1) and CONVERT(bit, ...) turns '0' into 0 and '1' into 1. A
            ' letter such as 'N' fails the conversion, so the row is not inserted. A NULL converts
            ' to NULL and is then rejected by the NOT NULL column.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_NUCHEP" & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @NUCHEP char(8)," & Environment.NewLine &
                            "       @CODACT char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @UCRE varchar(10)," & Environment.NewLine &
                            "       @UMAJ varchar(10)," & Environment.NewLine &
                            "       @ORIG varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.RVG_NUCHEP" & Environment.NewLine &
                            "           (COPACH," & Environment.NewLine &
                            "            NUCHEP," & Environment.NewLine &
                            "            CODACT," & Environment.NewLine &
                            "            COSU," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            UCRE," & Environment.NewLine &
                            "            UMAJ," & Environment.NewLine &
                            "            ORIG)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@COPACH," & Environment.NewLine &
                            "            RTRIM(@NUCHEP)," & Environment.NewLine &
                            "            CONVERT(bit,@CODACT)," & Environment.NewLine &
                            "            @COSU," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @UCRE," & Environment.NewLine &
                            "            @UMAJ," & Environment.NewLine &
                            "            @ORIG)" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' All tables are placed on the BELTEREX filegroup, which must already exist in the
            ' database.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_BOLACT] (" & Environment.NewLine &
                            "  [COPAIP] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUNATI] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NULACT] smallint NOT NULL," & Environment.NewLine &
                            "  [DADELA] datetime NULL," & Environment.NewLine &
                            "  [COINHO] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DATADE] datetime NULL," & Environment.NewLine &
                            "  [INTADE] varchar(1) COLLATE French_CI_AS NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' NULACT is smallint, so it ranges from -32768 to 32767. Each COPAIP, NUNATI pair can
            ' hold at most one row per NULACT value.
            EnqueueCreatePrimaryKey("belterex.RVG_BOLACT", "RVG_BOLACT_pk", "COPAIP, NUNATI, NULACT", "BELTEREX")

            ' Trimming NUNATI matters because the column is varchar. Without RTRIM, 'AB123 ' would
            ' be stored with its blank. The key would still treat it as equal to 'AB123' and
            ' reject it as a duplicate, but DATALENGTH and concatenation would see the extra
            ' character.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_BOLACT" & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)," & Environment.NewLine &
                            "       @NULACT smallint," & Environment.NewLine &
                            "       @DADELA datetime," & Environment.NewLine &
                            "       @COINHO varchar(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @DATADE datetime," & Environment.NewLine &
                            "       @INTADE varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.RVG_BOLACT" & Environment.NewLine &
                            "           (COPAIP," & Environment.NewLine &
                            "            NUNATI," & Environment.NewLine &
                            "            NULACT," & Environment.NewLine &
                            "            DADELA," & Environment.NewLine &
                            "            COINHO," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            COOC," & Environment.NewLine &
                            "            COSI," & Environment.NewLine &
                            "            COSU," & Environment.NewLine &
                            "            DATADE," & Environment.NewLine &
                            "            INTADE)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@COPAIP," & Environment.NewLine &
                            "            RTRIM(@NUNATI)," & Environment.NewLine &
                            "            @NULACT," & Environment.NewLine &
                            "            @DADELA," & Environment.NewLine &
                            "            @COINHO," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @COOC," & Environment.NewLine &
                            "            @COSI," & Environment.NewLine &
                            "            @COSU," & Environment.NewLine &
                            "            @DATADE," & Environment.NewLine &
                            "            @INTADE)" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' DAENCH and CHEIPG are NOT NULL while the DASORT and CASORT pair is nullable, so a
            ' row can record an entry with no exit yet.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_IPGMOU] (" & Environment.NewLine &
                            "  [COPAIP] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUNATI] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DAENCH] datetime NOT NULL," & Environment.NewLine &
                            "  [COPACH] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [CHEIPG] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [CAENTR] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DASORT] datetime NULL," & Environment.NewLine &
                            "  [CASORT] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [INNUEN] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [INNUSO] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COSICO] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DAEICV] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DASICV] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COOVEN] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPAVE] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUCHVE] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COOACH] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPAAC] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUCHAC] varchar(12) COLLATE French_CI_AS NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' With this five-column key, one animal can have several rows for the same DAENCH only
            ' if COPACH or CHEIPG differs. DAENCH is a datetime, so two entries on the same day
            ' with different times are distinct keys.
            EnqueueCreatePrimaryKey("belterex.RVG_IPGMOU", "RVG_IPGMOU_pk", "COPAIP, NUNATI, DAENCH, COPACH, CHEIPG", "BELTEREX")
            ' DASORT leads this index, so a search on CASORT alone cannot seek on it. Rows with a
            ' NULL DASORT are indexed as well.
            EnqueueCreateIndex("belterex.RVG_IPGMOU", "RVG_IPGMOU_idx", "DASORT, CASORT", "INDEX")
            ' This is a separate single-column index on CAENTR, the entry counterpart of CASORT.
            ' Searches that filter only on CAENTR can seek here, which RVG_IPGMOU_idx cannot offer
            ' for CASORT because DASORT leads that index. CAENTR is a nullable varchar(1), so rows
            ' without a value are stored under NULL. The procedure passes CAENTR unchanged, with
            ' no RTRIM. The name RVG_IPGMOU_idx2 must stay distinct from RVG_IPGMOU_idx because
            ' both indexes belong to the same table.
            EnqueueCreateIndex("belterex.RVG_IPGMOU", "RVG_IPGMOU_idx2", "CAENTR", "INDEX")

            ' Only NUNATI is trimmed. The other varchar values, such as COOVEN or NUCHVE, are
            ' stored exactly as passed, trailing blanks included.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_IPGMOU" & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)," & Environment.NewLine &
                            "       @DAENCH datetime," & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @CHEIPG char(8)," & Environment.NewLine &
                            "       @CAENTR varchar(1)," & Environment.NewLine &
                            "       @DASORT datetime," & Environment.NewLine &
                            "       @CASORT varchar(1)," & Environment.NewLine &
                            "       @INNUEN varchar(1)," & Environment.NewLine &
                            "       @INNUSO varchar(1)," & Environment.NewLine &
                            "       @COSICO varchar(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @DAEICV varchar(1)," & Environment.NewLine &
                            "       @DASICV varchar(1)," & Environment.NewLine &
                            "       @COOVEN varchar(60)," & Environment.NewLine &
                            "       @COPAVE varchar(2)," & Environment.NewLine &
                            "       @NUCHVE varchar(12)," & Environment.NewLine &
                            "       @COOACH varchar(60)," & Environment.NewLine &
                            "       @COPAAC varchar(2)," & Environment.NewLine &
                            "       @NUCHAC varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.RVG_IPGMOU" & Environment.NewLine &
                            "           (COPAIP," & Environment.NewLine &
                            "            NUNATI," & Environment.NewLine &
                            "            DAENCH," & Environment.NewLine &
                            "            COPACH," & Environment.NewLine &
                            "            CHEIPG," & Environment.NewLine &
                            "            CAENTR," & Environment.NewLine &
                            "            DASORT," & Environment.NewLine &
                            "            CASORT," & Environment.NewLine &
                            "            INNUEN," & Environment.NewLine &
                            "            INNUSO," & Environment.NewLine &
                            "            COSICO," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            COOC," & Environment.NewLine &
                            "            COSI," & Environment.NewLine &
                            "            COSU," & Environment.NewLine &
                            "            DAEICV," & Environment.NewLine &
                            "            DASICV," & Environment.NewLine &
                            "            COOVEN," & Environment.NewLine &
                            "            COPAVE," & Environment.NewLine &
                            "            NUCHVE," & Environment.NewLine &
                            "            COOACH," & Environment.NewLine &
                            "            COPAAC," & Environment.NewLine &
                            "            NUCHAC)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@COPAIP," & Environment.NewLine &
                            "            RTRIM(@NUNATI)," & Environment.NewLine &
                            "            @DAENCH," & Environment.NewLine &
                            "            @COPACH," & Environment.NewLine &
                            "            @CHEIPG," & Environment.NewLine &
                            "            @CAENTR," & Environment.NewLine &
                            "            @DASORT," & Environment.NewLine &
                            "            @CASORT," & Environment.NewLine &
                            "            @INNUEN," & Environment.NewLine &
                            "            @INNUSO," & Environment.NewLine &
                            "            @COSICO," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @COOC," & Environment.NewLine &
                            "            @COSI," & Environment.NewLine &
                            "            @COSU," & Environment.NewLine &
                            "            @DAEICV," & Environment.NewLine &
                            "            @DASICV," & Environment.NewLine &
                            "            @COOVEN," & Environment.NewLine &
                            "            @COPAVE," & Environment.NewLine &
                            "            @NUCHVE," & Environment.NewLine &
                            "            @COOACH," & Environment.NewLine &
                            "            @COPAAC," & Environment.NewLine &
                            "            @NUCHAC)" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' COSICO is NOT NULL char(1) here, whereas RVG_IPGMOU declares a column of the same
            ' name as nullable varchar(1).
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_CHEPCO] (" & Environment.NewLine &
                            "  [COPACH] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUCHEP] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DADECO] datetime NOT NULL," & Environment.NewLine &
                            "  [NUDETE] char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DAFICO] datetime NULL," & Environment.NewLine &
                            "  [COSICO] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' The same holding and NUDETE can be linked more than once only with a different
            ' DADECO.
            EnqueueCreatePrimaryKey("belterex.RVG_CHEPCO", "RVG_CHEPCO_pk", "COPACH, NUCHEP, DADECO, NUDETE", "BELTEREX")
            ' DAFICO is nullable, and rows with no DAFICO are kept in this index under NULL.
            EnqueueCreateIndex("belterex.RVG_CHEPCO", "RVG_CHEPCO_idx", "DAFICO", "INDEX")

            ' NUCHEP is char(8), so the stored value is padded to eight characters whatever the
            ' trimming.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_CHEPCO" & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @NUCHEP char(8)," & Environment.NewLine &
                            "       @DADECO datetime," & Environment.NewLine &
                            "       @NUDETE char(10)," & Environment.NewLine &
                            "       @DAFICO datetime," & Environment.NewLine &
                            "       @COSICO char(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.RVG_CHEPCO" & Environment.NewLine &
                            "           (COPACH," & Environment.NewLine &
                            "            NUCHEP," & Environment.NewLine &
                            "            DADECO," & Environment.NewLine &
                            "            NUDETE," & Environment.NewLine &
                            "            DAFICO," & Environment.NewLine &
                            "            COSICO," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            COOC," & Environment.NewLine &
                            "            COSI," & Environment.NewLine &
                            "            COSU)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@COPACH," & Environment.NewLine &
                            "            RTRIM(@NUCHEP)," & Environment.NewLine &
                            "            @DADECO," & Environment.NewLine &
                            "            @NUDETE," & Environment.NewLine &
                            "            @DAFICO," & Environment.NewLine &
                            "            @COSICO," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @COOC," & Environment.NewLine &
                            "            @COSI," & Environment.NewLine &
                            "            @COSU);" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' The clustered key is COPAIP, NUNATI, so one row exists per animal identifier,
            ' compared without regard to case or trailing blanks.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_BOVIDE] (" & Environment.NewLine &
                            "  [COPAIP] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUNATI] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [CORABO] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DANACV] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [CODEST] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COORPC] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [SEXBOV] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NOBOVI] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DANAIS] datetime NOT NULL," & Environment.NewLine &
                            "  [COPCNA] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUCHNA] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PONAIS] smallint NULL," & Environment.NewLine &
                            "  [DAPCNA] datetime NULL," & Environment.NewLine &
                            "  [PRCHNA] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [TYRAME] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [TYRAPE] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [TYRASU] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [CONAIS] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUTRAV] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [TYPROD] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COPAMI] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUMEIP] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPAPI] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUPEIP] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [INDITE] varchar(1) COLLATE French_CI_AS NULL" & Environment.NewLine &
                            "  CONSTRAINT [RVG_BOVIDE_pk] PRIMARY KEY CLUSTERED ([COPAIP], [NUNATI])" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' COPAMI/NUMEIP and COPAPI/NUPEIP have the same types as the key pair COPAIP/NUNATI.
            ' The procedure trims NUMEIP and NUPEIP the same way it trims NUNATI, so these indexed
            ' pairs hold values in the same form as the key.
            EnqueueCreateIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx", "[COPAMI], [NUMEIP]", "INDEX")
            ' This pair mirrors RVG_BOVIDE_idx for COPAPI and NUPEIP. Both columns are nullable,
            ' so rows with no value are still indexed under NULL. The procedure passes COPAPI
            ' unchanged and trims only NUPEIP. Trailing blanks are ignored when French_CI_AS
            ' values are compared, so a lookup with 'FR' still finds 'FR ', but DATALENGTH of a
            ' stored COPAPI reflects what the caller sent. Renaming either index means changing
            ' its name here, and the new name must stay unique within RVG_BOVIDE.
            EnqueueCreateIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx2", "[COPAPI], [NUPEIP]", "INDEX")
            ' SEXBOV and DANAIS are NOT NULL, so every row has an entry in these two indexes.
            EnqueueCreateIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx3", "[SEXBOV]", "INDEX")
            ' DANAIS is a datetime, so this index serves both exact matches and range searches.
            ' Because stored values can carry a time part, finding every row for one calendar day
            ' needs a range such as DANAIS >= '2001-03-05' AND DANAIS < '2001-03-06', not an
            ' equality test with midnight. A row stored at 2001-03-05 14:30 falls inside that
            ' range but does not equal 2001-03-05 00:00. The index has no time component of its
            ' own and covers the whole datetime value.
            EnqueueCreateIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx4", "[DANAIS]", "INDEX")

            ' NUNATI, NUMEIP and NUPEIP are trimmed and every other varchar is stored as passed.
            ' SEXBOV, DANAIS, CORABO and the audit columns are NOT NULL, so a NULL in any of them
            ' makes the insert fail.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_BOVIDE" & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)," & Environment.NewLine &
                            "       @CORABO char(2)," & Environment.NewLine &
                            "       @DANACV varchar(1)," & Environment.NewLine &
                            "       @CODEST varchar(1)," & Environment.NewLine &
                            "       @COORPC varchar(4)," & Environment.NewLine &
                            "       @SEXBOV char(1)," & Environment.NewLine &
                            "       @NOBOVI varchar(10)," & Environment.NewLine &
                            "       @DANAIS datetime," & Environment.NewLine &
                            "       @COPCNA varchar(2)," & Environment.NewLine &
                            "       @NUCHNA varchar(12)," & Environment.NewLine &
                            "       @PONAIS smallint," & Environment.NewLine &
                            "       @DAPCNA datetime," & Environment.NewLine &
                            "       @PRCHNA varchar(1)," & Environment.NewLine &
                            "       @TYRAME varchar(2)," & Environment.NewLine &
                            "       @TYRAPE varchar(2)," & Environment.NewLine &
                            "       @TYRASU varchar(2)," & Environment.NewLine &
                            "       @CONAIS varchar(1)," & Environment.NewLine &
                            "       @NUTRAV varchar(4)," & Environment.NewLine &
                            "       @TYPROD varchar(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @COPAMI varchar(2)," & Environment.NewLine &
                            "       @NUMEIP varchar(12)," & Environment.NewLine &
                            "       @COPAPI varchar(2)," & Environment.NewLine &
                            "       @NUPEIP varchar(12)," & Environment.NewLine &
                            "       @INDITE varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  INSERT INTO belterex.RVG_BOVIDE" & Environment.NewLine &
                            "         (COPAIP," & Environment.NewLine &
                            "          NUNATI," & Environment.NewLine &
                            "          CORABO," & Environment.NewLine &
                            "          DANACV," & Environment.NewLine &
                            "          CODEST," & Environment.NewLine &
                            "          COORPC," & Environment.NewLine &
                            "          SEXBOV," & Environment.NewLine &
                            "          NOBOVI," & Environment.NewLine &
                            "          DANAIS," & Environment.NewLine &
                            "          COPCNA," & Environment.NewLine &
                            "          NUCHNA," & Environment.NewLine &
                            "          PONAIS," & Environment.NewLine &
                            "          DAPCNA," & Environment.NewLine &
                            "          PRCHNA," & Environment.NewLine &
                            "          TYRAME," & Environment.NewLine &
                            "          TYRAPE," & Environment.NewLine &
                            "          TYRASU," & Environment.NewLine &
                            "          CONAIS," & Environment.NewLine &
                            "          NUTRAV," & Environment.NewLine &
                            "          TYPROD," & Environment.NewLine &
                            "          DCRE," & Environment.NewLine &
                            "          DMAJ," & Environment.NewLine &
                            "          COOC," & Environment.NewLine &
                            "          COSI," & Environment.NewLine &
                            "          COSU," & Environment.NewLine &
                            "          COPAMI," & Environment.NewLine &
                            "          NUMEIP," & Environment.NewLine &
                            "          COPAPI," & Environment.NewLine &
                            "          NUPEIP," & Environment.NewLine &
                            "          INDITE)" & Environment.NewLine &
                            "  VALUES" & Environment.NewLine &
                            "         (@COPAIP," & Environment.NewLine &
                            "          RTRIM(@NUNATI)," & Environment.NewLine &
                            "          @CORABO," & Environment.NewLine &
                            "          @DANACV," & Environment.NewLine &
                            "          @CODEST," & Environment.NewLine &
                            "          @COORPC," & Environment.NewLine &
                            "          @SEXBOV," & Environment.NewLine &
                            "          @NOBOVI," & Environment.NewLine &
                            "          @DANAIS," & Environment.NewLine &
                            "          @COPCNA," & Environment.NewLine &
                            "          @NUCHNA," & Environment.NewLine &
                            "          @PONAIS," & Environment.NewLine &
                            "          @DAPCNA," & Environment.NewLine &
                            "          @PRCHNA," & Environment.NewLine &
                            "          @TYRAME," & Environment.NewLine &
                            "          @TYRAPE," & Environment.NewLine &
                            "          @TYRASU," & Environment.NewLine &
                            "          @CONAIS," & Environment.NewLine &
                            "          @NUTRAV," & Environment.NewLine &
                            "          @TYPROD," & Environment.NewLine &
                            "          @DCRE," & Environment.NewLine &
                            "          @DMAJ," & Environment.NewLine &
                            "          @COOC," & Environment.NewLine &
                            "          @COSI," & Environment.NewLine &
                            "          @COSU," & Environment.NewLine &
                            "          @COPAMI," & Environment.NewLine &
                            "          RTRIM(@NUMEIP)," & Environment.NewLine &
                            "          @COPAPI," & Environment.NewLine &
                            "          RTRIM(@NUPEIP)," & Environment.NewLine &
                            "          @INDITE);" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
