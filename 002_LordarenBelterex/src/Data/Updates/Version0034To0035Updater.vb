' Builds an ordered list of SQL Server statements that rework ABO_INTERNET around a service code
' looked up in a new REF_ABO_INTERNET table. The same list adds insert, purge and lookup
' procedures for it, rebuilds the V_ABO view over ABO and ABO_INTERNET, adds NumMicro to
' CL_ECHANGE, and creates the ANONOT table with its indexes and insert procedure. The order
' carries real dependencies: V_ABO is dropped before ABO_INTERNET changes and recreated after
' them, and the table is emptied before NOT NULL columns are added. REF_ABO_INTERNET is also
' created before the foreign key that points at it. The constructor passes a data worker, a
' checker and the numbers 34 and 35 to BaseSqlServerUpdater, and FillSqlCommands fills the list
' through the base class's Enqueue helpers.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Core
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  Friend NotInheritable Class Version0034To0035Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' The numbers 34 and 35 match the class name; the worker and checker are new objects built
      ' for each updater instance.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 34, 35)
    End Sub

    ''' <summary>
    ''' Has no conditions and reads no data, so each call queues the same statements in the same
    ''' order, with each statement relying on those queued before it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' The recreated V_ABO is schema-bound and reads ABO_INTERNET's Service, TDatDebAbo,
      ' TDatFinAbo and Cheptel. While such a view exists, SQL Server rejects changes to those
      ' columns, such as the ALTER COLUMN on Service below. The view is therefore removed first
      ' and rebuilt only after the table, key and reference table are in place.
      EnqueueDropView("belterex.V_ABO", True)

      ' Empties the table before the column changes. Adding CodeService as NOT NULL with no
      ' default fails on a table that has rows, and making Service NOT NULL fails if any row holds
      ' NULL there.
      Enqueue("TRUNCATE TABLE belterex.ABO_INTERNET;")
      ' Pack allows NULL; sp_SPTBCH_V_ABO_INTERNET_AUTRES relies on this by always passing NULL
      ' for it.
      Enqueue("ALTER TABLE belterex.ABO_INTERNET ADD Pack varchar(50) NULL;")
      ' The insert procedure accepts @Service as varchar(255) and trims it. A trimmed name longer
      ' than 50 characters can still match a reference name, yet it does not fit this column.
      Enqueue("ALTER TABLE belterex.ABO_INTERNET ALTER COLUMN Service varchar(50) NOT NULL;")
      ' Same width as REF_ABO_INTERNET.IdService, which the foreign key added later requires it to
      ' reference.
      Enqueue("ALTER TABLE belterex.ABO_INTERNET ADD CodeService varchar(10) NOT NULL;")
      ' Stored (PERSISTED) so it can join the primary key below. A row with TDatFinAbo NULL gets
      ' 1, and a row with any end date gets 0; the value tracks only the presence of an end date,
      ' not whether that date has passed.
      Enqueue("ALTER TABLE belterex.ABO_INTERNET ADD [EstActif] AS case when [TDatFinAbo] IS NULL then (1) else (0) end PERSISTED")
      ' The four old ABO_INTERNET indexes are dropped and none is recreated; the primary key below
      ' is the only key structure this list puts on the table.
      EnqueueDropIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx", True)
      EnqueueDropIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx2", True)
      EnqueueDropIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx3", True)
      EnqueueDropIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx4", True)
      ' A given Cheptel can hold at most one open row and one closed row for the same service code
      ' and start date. Two closed rows that differ only in end date collide. The procedure
      ' altered next counts rows on exactly these four values, deriving @EstActif with the same
      ' NULL test as the column. It inserts only when the count is zero, so a repeat call is
      ' skipped without a key error, and it never updates an existing row.
      EnqueueCreatePrimaryKey("belterex.ABO_INTERNET", "ABO_INTERNET_pk", "Cheptel, TDatDebAbo, CodeService, EstActif", "BELTEREX")

      ' The service name is trimmed, then matched against NomBelterex1 or NomBelterex2 under the
      ' French_CI_AS collation, so case differences are ignored. If nothing matches, @CodeService
      ' stays NULL and the insert fails on the NOT NULL column. If the name appears in two
      ' reference rows, the subquery returns several values and raises an error.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET" & Environment.NewLine &
                      "       @Cheptel varchar(15)," & Environment.NewLine &
                      "       @Civil varchar(35)," & Environment.NewLine &
                      "       @Adresse varchar(30)," & Environment.NewLine &
                      "       @Adresse2 varchar(30)," & Environment.NewLine &
                      "       @CPostal varchar(5)," & Environment.NewLine &
                      "       @Commune varchar(30)," & Environment.NewLine &
                      "       @Service varchar(255)," & Environment.NewLine &
                      "       @Pack varchar(50)," & Environment.NewLine &
                      "       @TDatDebAbo varchar(10)," & Environment.NewLine &
                      "       @TDatFinAbo varchar(10)," & Environment.NewLine &
                      "       @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "       -- On détermine le CodeService" & Environment.NewLine &
                      "       DECLARE @CodeService varchar(10);" & Environment.NewLine &
                      "       SET @Service = RTRIM(LTRIM(@Service));" & Environment.NewLine &
                      "       SET @CodeService=(SELECT IdService FROM belterex.REF_ABO_INTERNET" & Environment.NewLine &
                      "                         WHERE (((NomBelterex1 IS NOT NULL) AND (NomBelterex1=@Service))" & Environment.NewLine &
                      "                             OR ((NomBelterex2 IS NOT NULL) AND (NomBelterex2=@Service))))" & Environment.NewLine &
                      Environment.NewLine &
                      "       -- On fait un test si la date de fin est avant la date de début" & Environment.NewLine &
                      "       -- On met la date de fin à NULL si c'est le cas" & Environment.NewLine &
                      "       IF (CONVERT(datetime, @TDatDebAbo, 102)>CONVERT(datetime, @TDatFinAbo, 102)) SET @TDatFinAbo=NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "       -- On cherche si l'enregistrement existe déjà (sur les champs clé)" & Environment.NewLine &
                      "       DECLARE @EstActif int;" & Environment.NewLine &
                      "       IF (@TDatFinAbo IS NULL)" & Environment.NewLine &
                      "         BEGIN" & Environment.NewLine &
                      "              SET @EstActif = 1;" & Environment.NewLine &
                      "         END" & Environment.NewLine &
                      "       ELSE" & Environment.NewLine &
                      "         BEGIN" & Environment.NewLine &
                      "              SET @EstActif = 0;" & Environment.NewLine &
                      "         END" & Environment.NewLine &
                      "       DECLARE @NbEnr int;" & Environment.NewLine &
                      "       SET @NbEnr = (SELECT COUNT(*) FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "                     WHERE ((Cheptel=@Cheptel) AND" & Environment.NewLine &
                      "                            (TDatDebAbo=CONVERT(datetime, @TDatDebAbo, 102)) AND" & Environment.NewLine &
                      "                            (CodeService=@CodeService) AND" & Environment.NewLine &
                      "                            (EstActif=@EstActif)))" & Environment.NewLine &
                      Environment.NewLine &
                      "       -- On ajoute l'enregistrement s'il n'exite pas encore" & Environment.NewLine &
                      "       IF (@NbEnr=0)" & Environment.NewLine &
                      "       BEGIN" & Environment.NewLine &
                      "         INSERT INTO belterex.ABO_INTERNET" & Environment.NewLine &
                      "                (Cheptel," & Environment.NewLine &
                      "                 Civil," & Environment.NewLine &
                      "                 Adresse," & Environment.NewLine &
                      "                 Adresse2," & Environment.NewLine &
                      "                 CPostal," & Environment.NewLine &
                      "                 Commune," & Environment.NewLine &
                      "                 Service," & Environment.NewLine &
                      "                 Pack," & Environment.NewLine &
                      "                 TDatDebAbo," & Environment.NewLine &
                      "                 TDatFinAbo," & Environment.NewLine &
                      "                 Departement," & Environment.NewLine &
                      "                 CodeService)" & Environment.NewLine &
                      "         VALUES" & Environment.NewLine &
                      "                (@Cheptel," & Environment.NewLine &
                      "                 @Civil," & Environment.NewLine &
                      "                 @Adresse," & Environment.NewLine &
                      "                 @Adresse2," & Environment.NewLine &
                      "                 @CPostal," & Environment.NewLine &
                      "                 @Commune," & Environment.NewLine &
                      "                 @Service," & Environment.NewLine &
                      "                 @Pack," & Environment.NewLine &
                      "                 CONVERT(datetime, @TDatDebAbo, 102)," & Environment.NewLine &
                      "                 CONVERT(datetime, @TDatFinAbo, 102)," & Environment.NewLine &
                      "                 @Departement," & Environment.NewLine &
                      "                 @CodeService)" & Environment.NewLine &
                      "       END" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' Takes the same inputs as sp_SPTBCH_V_ABO_INTERNET minus @Pack and passes NULL for Pack, so
      ' calls still get the main procedure's trimming, CodeService lookup and duplicate check.
      ' Dates arrive as yyyy.mm.dd strings (style 102). If the end date is earlier than the start,
      ' the main procedure sets it to NULL, making the row active (EstActif 1). A NULL end date
      ' leaves the comparison unknown, so it stays NULL.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET_AUTRES" & Environment.NewLine &
                      "       @Cheptel varchar(15)," & Environment.NewLine &
                      "       @Civil varchar(35)," & Environment.NewLine &
                      "       @Adresse varchar(30)," & Environment.NewLine &
                      "       @Adresse2 varchar(30)," & Environment.NewLine &
                      "       @CPostal varchar(5)," & Environment.NewLine &
                      "       @Commune varchar(30)," & Environment.NewLine &
                      "       @Service varchar(255)," & Environment.NewLine &
                      "       @TDatDebAbo varchar(10)," & Environment.NewLine &
                      "       @TDatFinAbo varchar(10)," & Environment.NewLine &
                      "       @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "       DECLARE @Pack varchar(50);" & Environment.NewLine &
                      "       SET @Pack=NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "       EXEC belterex.SP_SPTBCH_V_ABO_INTERNET @Cheptel, @Civil, @Adresse, @Adresse2, @CPostal, @Commune," & Environment.NewLine &
                      "                                           @Service, @Pack, @TDatDebAbo, @TDatFinAbo, @Departement" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' Of the procedures queued here, this is the only one that removes ABO_INTERNET rows; the
      ' insert procedure never updates or deletes. TRUNCATE is allowed here because ABO_INTERNET
      ' is the referencing side of the foreign key, not the referenced one.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPGLBE_ABO_INTERNET" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     TRUNCATE TABLE belterex.ABO_INTERNET;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' The insert procedure above was altered before this table exists, which T-SQL's deferred
      ' name resolution permits; the table is only needed when the procedure runs. Nothing in this
      ' list inserts rows into it. Until its rows carry matching NomBelterex1 or NomBelterex2
      ' values, every ABO_INTERNET insert finds no CodeService and fails.
      EnqueueWithInfo("CREATE TABLE [belterex].[REF_ABO_INTERNET] (" & Environment.NewLine &
                      "  [IdService] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Nom] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NomBelterex1] varchar(255) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NomBelterex2] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  CONSTRAINT [REF_ABO_INTERNET_pk] PRIMARY KEY CLUSTERED ([IdService])" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [BELTEREX]")

      ' The target table and its IdService primary key must already exist, hence this placement.
      ' ABO_INTERNET was emptied earlier, so no existing row can break the constraint. With both
      ' actions given as NO ACTION, deleting or rekeying a REF_ABO_INTERNET row that is still in
      ' use fails.
      EnqueueCreateForeignKey("belterex.ABO_INTERNET", "ABO_INTERNET_fk", "CodeService", "belterex.REF_ABO_INTERNET", "IdService", "NO ACTION", "NO ACTION")

      ' Returns rows only for a Cheptel found in ABO with an ABO_INTERNET 'EstElevage Bovins' row;
      ' the inner join repeats it once per such row. PIVOT takes the latest start per service for
      ' each distinct set of ABO's other columns, and GROUP BY Cheptel with MAX folds those into
      ' one. Each latest start is joined back to fetch its end date. CONVERT(bit, -1) yields 1, so
      ' an Actif flag is 1 whenever a start exists and the joined end is NULL, including when the
      ' LEFT JOIN matches nothing.
      EnqueueWithInfo("CREATE VIEW belterex.V_ABO" & Environment.NewLine &
                      "WITH SCHEMABINDING" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "  SELECT ServiceDeb.Cheptel," & Environment.NewLine &
                      "         AboFiltreIPG.Departement," & Environment.NewLine &
                      "         AboFiltreIPG.CodActif," & Environment.NewLine &
                      "         WebBovin.DtDebWebBovin," & Environment.NewLine &
                      "         WebBovin.DtFinWebBovin," & Environment.NewLine &
                      "         AboFiltreIPG.MotDePasse," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBIPG is not NULL) AND (AboFiltreIPG.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBIPG," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPOCKET is not NULL) AND (AboFiltrePOCKET.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPOCKET," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPALM is not NULL) AND (AboFiltrePALM.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPALM," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBIPG," & Environment.NewLine &
                      "         AboFiltreIPG.PayantDepuis," & Environment.NewLine &
                      "         AboFiltreIPG.GratuitDepuis," & Environment.NewLine &
                      "         (CASE WHEN (AboFiltreIPG.Payant='Oui') THEN 'Max' ELSE 'Min' END) AS TypeAbonnement," & Environment.NewLine &
                      "         AboFiltreIPG.TDatDerConn," & Environment.NewLine &
                      "         AboFiltreIPG.TDatFinAbo AS DtFinWEBIPG," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBPOCKET," & Environment.NewLine &
                      "         AboFiltrePOCKET.TDatFinAbo AS DtFinWEBPOCKET," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBPALM," & Environment.NewLine &
                      "         AboFiltrePALM.TDatFinAbo AS DtFinWEBPALM" & Environment.NewLine &
                      "  FROM" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Max(TDDebWEBIPG) AS DtDebWEBIPG," & Environment.NewLine &
                      "               Max(TDDebWEBPOCKET) AS DtDebWEBPOCKET," & Environment.NewLine &
                      "               Max(TDDebWEBPALM) AS DtDebWEBPALM" & Environment.NewLine &
                      "        FROM" & Environment.NewLine &
                      "            (SELECT Cheptel," & Environment.NewLine &
                      "                    [WEBIPG] AS TDDebWEBIPG," & Environment.NewLine &
                      "                    [WEBPOCKET] AS TDDebWEBPOCKET," & Environment.NewLine &
                      "                    [WEBPALM] AS TDDebWEBPALM" & Environment.NewLine &
                      "             FROM belterex.ABO" & Environment.NewLine &
                      "             PIVOT (MAX(TDatDebAbo) FOR Service IN ([WEBIPG], [WEBPOCKET], [WEBPALM])) AS PvtDeb" & Environment.NewLine &
                      "            ) AS AboDeb" & Environment.NewLine &
                      "            GROUP BY Cheptel" & Environment.NewLine &
                      "       ) AS ServiceDeb" & Environment.NewLine &
                      "  INNER JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               TDatDebAbo AS DtDebWebBovin," & Environment.NewLine &
                      "               TDatFinAbo AS DtFinWebBovin" & Environment.NewLine &
                      "        FROM [belterex].[ABO_INTERNET]" & Environment.NewLine &
                      "        WHERE Service='EstElevage Bovins'" & Environment.NewLine &
                      "       ) AS WebBovin" & Environment.NewLine &
                      " ON (ServiceDeb.Cheptel = WebBovin.Cheptel)" & Environment.NewLine &
                      " LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Departement," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo," & Environment.NewLine &
                      "               CodActif," & Environment.NewLine &
                      "               MotDePasse," & Environment.NewLine &
                      "               PayantDepuis," & Environment.NewLine &
                      "               GratuitDepuis," & Environment.NewLine &
                      "               Payant," & Environment.NewLine &
                      "               TDatDerConn" & Environment.NewLine &
                      "        FROM belterex.ABO" & Environment.NewLine &
                      "        WHERE Service='WEBIPG'" & Environment.NewLine &
                      "       ) AS AboFiltreIPG" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBIPG = AboFiltreIPG.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltreIPG.Cheptel)" & Environment.NewLine &
                      "  LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo" & Environment.NewLine &
                      "        FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "        WHERE Service='Pocket Bovins'" & Environment.NewLine &
                      "       ) AS AboFiltrePOCKET" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBPOCKET = AboFiltrePOCKET.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePOCKET.Cheptel)" & Environment.NewLine &
                      "  LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo" & Environment.NewLine &
                      "        FROM belterex.ABO" & Environment.NewLine &
                      "        WHERE Service='WEBPALM'" & Environment.NewLine &
                      "       ) AS AboFiltrePALM" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBPALM = AboFiltrePALM.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePALM.Cheptel)")

      ' Returns the rows of one Cheptel that are running on @DtActif: started on or before that
      ' moment, and either open or ending strictly after it. A row ending exactly at @DtActif is
      ' therefore excluded. Unlike EstActif, this test compares against a given date, not just
      ' whether an end date exists.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_CheptelActif" & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @DtActif datetime" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "  WHERE ((Cheptel=@Cheptel) AND" & Environment.NewLine &
                      "         (TDatDebAbo<=@DtActif) AND ((TDatFinAbo IS NULL) OR (TDatFinAbo>@DtActif)))" & Environment.NewLine &
                      "END")

      ' Added as nullable, so existing CL_ECHANGE rows keep their data and simply get NULL; no
      ' truncation is needed, unlike ABO_INTERNET.
      Enqueue("ALTER TABLE belterex.CL_ECHANGE ADD NumMicro varchar(3) NULL;")
      ' A single-column index on the new NumMicro column.
      EnqueueCreateIndex("belterex.CL_ECHANGE", "CL_ECHANGE_idx3", "NumMicro", "INDEX")

      ' Inserts or updates keyed on NUMEUL plus the control date. On insert, Cheptel and
      ' Departement come from the first 8 and first 2 characters of @UL; a 13-character UL such as
      ' 1234567890123 gives 12345678 and 12. On update, the four other dates, NUMERO_CONTROLEUR
      ' and NumMicro are overwritten and Cheptel and Departement are left alone, so passing NULL
      ' for @NumMicro clears a stored value.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_ECHANGE" & Environment.NewLine &
                      "       @UL char(13)," & Environment.NewLine &
                      "       @Date_Controle varchar(10)," & Environment.NewLine &
                      "       @Date_Trait_SIG varchar(10)," & Environment.NewLine &
                      "       @Date_Chgt_List_Pesee varchar(10)," & Environment.NewLine &
                      "       @Date_Chgt_Labo varchar(10)," & Environment.NewLine &
                      "       @Date_Analyse_Labo varchar(10)," & Environment.NewLine &
                      "       @SectCL char(3)," & Environment.NewLine &
                      "       @NumMicro varchar(3)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Recheche si la clé primaire (NUMEUL + DATE_CONTROLE) existe" & Environment.NewLine &
                      "     DECLARE @NbLigne int;" & Environment.NewLine &
                      "     SET @NbLigne = (SELECT Count(*)" & Environment.NewLine &
                      "                    FROM belterex.CL_ECHANGE" & Environment.NewLine &
                      "                    WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @DATE_CONTROLE, 102))));" & Environment.NewLine &
                      Environment.NewLine &
                      Environment.NewLine &
                      "     -- INSERT ou UPDATE en fonction de @NbLigne" & Environment.NewLine &
                      "     IF (@NbLigne=0)" & Environment.NewLine &
                      "       BEGIN" & Environment.NewLine &
                      "            INSERT INTO belterex.CL_ECHANGE" & Environment.NewLine &
                      "                   (NUMEUL," & Environment.NewLine &
                      "                    DATE_CONTROLE," & Environment.NewLine &
                      "                    DATE_TRAIT_SIG," & Environment.NewLine &
                      "                    DATE_CHGT_LIST_PESEE," & Environment.NewLine &
                      "                    DATE_CHGT_LABO," & Environment.NewLine &
                      "                    DATE_ANALYSE_LABO," & Environment.NewLine &
                      "                    NUMERO_CONTROLEUR," & Environment.NewLine &
                      "                    Cheptel," & Environment.NewLine &
                      "                    Departement," & Environment.NewLine &
                      "                    NumMicro)" & Environment.NewLine &
                      "            VALUES" & Environment.NewLine &
                      "                   (@UL," & Environment.NewLine &
                      "                    CONVERT(datetime, @Date_Controle, 102)," & Environment.NewLine &
                      "                    CONVERT(datetime, @Date_Trait_SIG, 102)," & Environment.NewLine &
                      "                    CONVERT(datetime, @Date_Chgt_List_Pesee, 102)," & Environment.NewLine &
                      "                    CONVERT(datetime, @Date_Chgt_Labo, 102)," & Environment.NewLine &
                      "                    CONVERT(datetime, @Date_Analyse_Labo, 102)," & Environment.NewLine &
                      "                    @SectCL," & Environment.NewLine &
                      "                    LEFT(@UL, 8)," & Environment.NewLine &
                      "                    LEFT(@UL, 2)," & Environment.NewLine &
                      "                    @NumMicro);" & Environment.NewLine &
                      "       END" & Environment.NewLine &
                      "     ELSE" & Environment.NewLine &
                      "       BEGIN" & Environment.NewLine &
                      "            UPDATE belterex.CL_ECHANGE" & Environment.NewLine &
                      "            SET    DATE_TRAIT_SIG=CONVERT(datetime, @Date_Trait_SIG, 102)," & Environment.NewLine &
                      "                   DATE_CHGT_LIST_PESEE=CONVERT(datetime, @Date_Chgt_List_Pesee, 102)," & Environment.NewLine &
                      "                   DATE_CHGT_LABO=CONVERT(datetime, @Date_Chgt_Labo, 102)," & Environment.NewLine &
                      "                   DATE_ANALYSE_LABO=CONVERT(datetime, @Date_Analyse_Labo, 102)," & Environment.NewLine &
                      "                   NUMERO_CONTROLEUR=@SectCL," & Environment.NewLine &
                      "                   NumMicro=@NumMicro" & Environment.NewLine &
                      "            WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @Date_Controle, 102)));" & Environment.NewLine &
                      "       END;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' The CREATE TABLE declares no primary key or unique constraint. TDOuv, TDLim and TDNot are
      ' required, and TDClo may be NULL.
      EnqueueWithInfo("CREATE TABLE [belterex].[ANONOT] (" & Environment.NewLine &
                      "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [CodeAno] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [LibAno] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [MessAno] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [CpBovin] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [Bovin] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [TDOuv] datetime NOT NULL," & Environment.NewLine &
                      "  [TDLim] datetime NOT NULL," & Environment.NewLine &
                      "  [TDClo] datetime NULL," & Environment.NewLine &
                      "  [TDNot] datetime NOT NULL," & Environment.NewLine &
                      "  [TypeAno] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Folio] varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [Compostage] varchar(6) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [Departement] char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [BELTEREX]")
      ' Seven separate indexes follow, each on one column or one pair of columns of ANONOT.
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx", "Departement", "INDEX")
      ' Several columns are passed as one comma-separated string, bracketed as in the table
      ' definition.
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx2", "[CpCheptel], [Cheptel]", "INDEX")
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx3", "TDClo", "INDEX")
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx4", "TypeAno", "INDEX")
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx5", "CodeAno", "INDEX")
      ' A composite index on CpBovin and Bovin.
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx6", "[CpBovin], [Bovin]", "INDEX")
      EnqueueCreateIndex("belterex.ANONOT", "ANONOT_idx7", "TDOuv", "INDEX")

      ' A plain insert with no existence check, unlike the ABO_INTERNET and CL_ECHANGE procedures,
      ' so calling it twice with the same values stores two rows. Date strings are converted with
      ' style 102 (yyyy.mm.dd). A NULL @TDClo becomes a NULL TDClo, while a NULL for TDOuv, TDLim
      ' or TDNot makes the insert fail on those NOT NULL columns.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_ANONOT" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @CodeAno varchar(25)," & Environment.NewLine &
                      "       @LibAno varchar(30)," & Environment.NewLine &
                      "       @MessAno varchar(255)," & Environment.NewLine &
                      "       @CpBovin char(2)," & Environment.NewLine &
                      "       @Bovin varchar(12)," & Environment.NewLine &
                      "       @TDOuv varchar(10)," & Environment.NewLine &
                      "       @TDLim varchar(10)," & Environment.NewLine &
                      "       @TDClo varchar(10)," & Environment.NewLine &
                      "       @TDNot varchar(10)," & Environment.NewLine &
                      "       @TypeAno varchar(10)," & Environment.NewLine &
                      "       @Folio varchar(3)," & Environment.NewLine &
                      "       @Compostage varchar(6)," & Environment.NewLine &
                      "       @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     INSERT INTO belterex.ANONOT" & Environment.NewLine &
                      "         (CpCheptel," & Environment.NewLine &
                      "          Cheptel," & Environment.NewLine &
                      "          CodeAno," & Environment.NewLine &
                      "          LibAno," & Environment.NewLine &
                      "          MessAno," & Environment.NewLine &
                      "          CpBovin," & Environment.NewLine &
                      "          Bovin," & Environment.NewLine &
                      "          TDOuv," & Environment.NewLine &
                      "          TDLim," & Environment.NewLine &
                      "          TDClo," & Environment.NewLine &
                      "          TDNot," & Environment.NewLine &
                      "          TypeAno," & Environment.NewLine &
                      "          Folio," & Environment.NewLine &
                      "          Compostage," & Environment.NewLine &
                      "          Departement)" & Environment.NewLine &
                      "     VALUES" & Environment.NewLine &
                      "         (@CpCheptel," & Environment.NewLine &
                      "          @Cheptel," & Environment.NewLine &
                      "          @CodeAno," & Environment.NewLine &
                      "          @LibAno," & Environment.NewLine &
                      "          @MessAno," & Environment.NewLine &
                      "          @CpBovin," & Environment.NewLine &
                      "          @Bovin," & Environment.NewLine &
                      "          CONVERT(datetime, @TDOuv, 102)," & Environment.NewLine &
                      "          CONVERT(datetime, @TDLim, 102)," & Environment.NewLine &
                      "          CONVERT(datetime, @TDClo, 102)," & Environment.NewLine &
                      "          CONVERT(datetime, @TDNot, 102)," & Environment.NewLine &
                      "          @TypeAno," & Environment.NewLine &
                      "          @Folio," & Environment.NewLine &
                      "          @Compostage," & Environment.NewLine &
                      "          @Departement)" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

    End Sub

  End Class

End Namespace
