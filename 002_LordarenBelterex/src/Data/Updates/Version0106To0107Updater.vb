' Moves the Belterex SQL Server schema from version 106 to 107 by queueing SQL statements that the
' base updater runs. It adds a Numagrin column to DETENTEUR and exposes it through the holder
' views. It removes duplicate rows from NUMDET and NUMEXP and gives both tables composite primary
' keys. It adds views that pick each holder's or farm's latest number of each type, and rewrites
' the procedures that fill Siren and Numagrin from them. The steps depend on each other: the
' column comes before the views and procedures that use it, and the deletes come before the keys.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data

Namespace Lordaren.Belterex.Data.Updates
Friend NotInheritable Class Version0106To0107Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
        ' Passes the data worker and checker to the base updater together with the source and
        ' target versions, 106 and 107.
        MyBase.New(BelterexDataWorker.NewInstance,
                   New BelterexDataChecker,
                   106, 107)
        ' Declares a dependency on the InterServices database at version 157. The view altered
        ' first reads Numagrin, Siret and Numagrit from INTER_SERVICES.dbo.TIERS.
        AddNeighborDbRequirement(LordarenDatabases.InterServices, New DBVersion(157))
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' Call order is the queue order. The column, the keys and the views must exist before the
        ' procedures that read them, and the final EXEC runs the rewritten sp_SPTBAF_VS_PCO.
        AjoutChampAgrin()
        NettoyageTableNumDet()
        NettoyageTableNumExp()
        CreationVues()
        MajProcedures()
        ' Runs the rebuild once at the end of the update, so DETENTEUR is refilled and its new
        ' Numagrin column is populated straight away.
        Enqueue("EXEC belterex.sp_SPTBAF_VS_PCO;")
    End Sub

    Private Sub AjoutChampAgrin()
        ' Adds the varchar(9) Numagrin column to DETENTEUR, and the next line indexes it under
        ' DETENTEUR_idx2. FillDetenteurNumDet later writes AGRIN numbers into this column.
        EnqueueCreateColumn("belterex", "DETENTEUR", "Numagrin", "varchar(9)", True)
        EnqueueCreateIndex("belterex.DETENTEUR", "DETENTEUR_idx2", "Numagrin", "INDEX")

        ' Both the inner query and the outer join filter TypeTiers='1'. Several rows sharing the
        ' latest DtDebActivite all come back.
        EnqueueWithInfo(
"ALTER VIEW belterex.V_CheptelAsTiers_DernierDet
AS
  SELECT Chept.TypeTiers,
         Chept.NumeroTiers,
         Chept.ExternalTableId,
         Chept.Denomination,
         Chept.DenominationCourte,
         Chept.Destinataire1,
         Chept.Destinataire2,
         Chept.ComplAdresse,
         Chept.AdresseVoie,
         Chept.DistribSpeciale,
         Chept.CPostal,
         Chept.Commune,
         Chept.Pays,
         Chept.Tel1,
         Chept.Tel2,
         Chept.Fax,
         Chept.Mail,
         Chept.NumDetenteur,
         Chept.CodeOctave,
         Chept.Siren,
         Chept.Numagrin,
         Chept.DtDebActivite,
         Chept.DtFinActivite,
         Chept.CategorieCheptelBovin,
         Chept.Siret,
         Chept.Numagrit
        FROM ((SELECT innerChep.NumeroTiers,
                     Max(innerChep.DtDebActivite) AS MaxDeDtDebActivite
              FROM INTER_SERVICES.dbo.TIERS innerChep
              WHERE innerChep.TypeTiers='1'
              GROUP BY innerChep.NumeroTiers) AS MaxDet
        INNER JOIN INTER_SERVICES.dbo.TIERS Chept
        ON (MaxDet.NumeroTiers = Chept.NumeroTiers) AND (MaxDet.MaxDeDtDebActivite = Chept.DtDebActivite) AND (Chept.TypeTiers='1'));")

        ' Keeps the same 26 columns, in the same names and order, as V_CheptelAsTiers_DernierDet;
        ' columns with no source here are NULL, Numagrin included. Denomination is trimmed, so
        ' SICIVI 'M' with a NULL NORASO gives 'M ' and then 'M'. SCHEMABINDING requires the
        ' two-part belterex names used in the FROM clause.
        EnqueueWithInfo(
"ALTER VIEW belterex.V_RVG_CheptelAsTiers
WITH SCHEMABINDING
AS
  SELECT 16 AS TypeTiers,
         Chep.NUCHEP AS NumeroTiers,
         NULL AS ExternalTableId,
         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Denomination,
         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS DenominationCourte,
         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Destinataire1,
         NULL AS Destinataire2,
         NULL AS ComplAdresse,
         Det.ADRES1 AS AdresseVoie,
         Det.ADRES2 AS DistribSpeciale,
         Det.COPOST AS CPostal,
         Det.Commune AS Commune,
         'FRANCE' AS Pays,
         Det.NUTELE AS Tel1,
         NULL AS Tel2,
         NULL AS Fax,
         NULL AS Mail,
         ChCo.NUDETE AS NumDetenteur,
         NULL AS CodeOctave,
         Det.NUSIPE AS Siren,
         NULL AS Numagrin,
         ChCo.DADECO AS DtDebActivite,
         ChCo.DAFICO AS DtFinActivite,
         NULL AS CategorieCheptelBovin,
         NULL AS Siret,
         NULL AS Numagrit
  FROM belterex.RVG_NUCHEP AS Chep
  INNER JOIN belterex.V_RVG_DERNIERDETENTEUR AS ChCo
  ON ((Chep.COPACH = ChCo.COPACH) AND (Chep.NUCHEP = ChCo.NUCHEP))
  INNER JOIN belterex.V_RVG_PERSID AS Det
  ON (ChCo.NUDETE = Det.NUPERS);")

        ' Dropped here and recreated further down, after V_RVG_Detenteur gains Numagrin, so that
        ' the new definition can select adr.Numagrin.
        EnqueueDropView("belterex.V_RVG_INFOS_ADH_OS", True)

        ' Adds Numagrin as a NULL column, because this source has no such number, while keeping
        ' the column set that V_RVG_INFOS_ADH_OS selects from.
        EnqueueWithInfo(
"ALTER VIEW belterex.V_RVG_Detenteur
WITH SCHEMABINDING
AS
  SELECT 'FR' AS PaysDetenteur,
         det.NUPERS AS NumDetenteur,
         det.SICIVI AS Civil,
         det.NORASO AS Nom,
         det.ADRES1 AS Adresse,
         det.ADRES2 AS Adresse2,
         det.COPOST AS CPostal,
         det.Commune AS Commune,
         det.NUTELE AS Tel1,
         NULL AS Tel2,
         NULL AS Fax,
         NULL AS Courriel,
         det.NUSIPE AS Siren,
         NULL AS Numagrin
  FROM belterex.V_RVG_PERSID det;")

        ' SQL Server accepts ORDER BY in a view only together with TOP, so the view returns at
        ' most 10000 rows ranked by NUCHEP. The LEFT JOIN keeps herds that have no CPB row, with
        ' NULL in the three CPB columns.
        EnqueueWithInfo(
"CREATE VIEW belterex.V_RVG_INFOS_ADH_OS
AS
  SELECT TOP(10000)
         adh.COPACH AS CpCheptel,
  		 adh.NUCHEP AS Cheptel,
         adr.Civil,
         adr.Nom,
         adr.Adresse,
         adr.Adresse2,
         adr.CPostal,
         adr.Commune,
         adr.Tel1,
         adr.Tel2,
         adr.Fax,
         adr.Courriel,
         adr.Siren,
         adr.Numagrin,
         adh.MaxDtAdhesion AS DtDernAdhOS,
         adh.NbAdhesion AS NbAdhesionOS,
         cpb.DACECB AS DtDebCPB,
         cpb.TYCECB AS TypeContratCPB,
         cpb.CRACEC AS RaceContratCPB
  FROM belterex.V_RVG_ADH_OS adh
  INNER JOIN belterex.V_RVG_DernierDetenteur det ON ((adh.COPACH=det.COPACH) AND (adh.NUCHEP=det.NUCHEP))
  INNER JOIN belterex.V_RVG_Detenteur adr ON (det.NUDETE=adr.NumDetenteur)
  LEFT JOIN belterex.V_RVG_ADH_CPB cpb ON ((adh.COPACH=cpb.COPACH) AND (adh.NUCHEP=cpb.NUCHEP))
  ORDER BY adh.NUCHEP;")
    End Sub

    ''' <summary>
    ''' Deletes duplicate rows first, because the primary key created afterwards cannot be added
    ''' while duplicates exist. Then it drops the old indexes and makes the insert procedure skip
    ''' rows whose key is already present.
    ''' </summary>
    Private Sub NettoyageTableNumDet()
        ' ROW_NUMBER is partitioned on all five key columns, so each copy after the first in a
        ' group gets a number above 1. Deleting through the CTE removes those rows from NUMDET.
        ' For example, three rows with the same key are numbered 1, 2 and 3, and rows 2 and 3 are
        ' deleted. When rows share a key but differ in DateFin, one of them survives, and the
        ' ORDER BY does not decide which one.
        Enqueue(
"WITH CTE(Pays,
         Detenteur,
         TypeNum,
         Numero,
         DateDebut,
         duplicatecount)
AS (SELECT Pays,
           Detenteur,
           TypeNum,
           Numero,
           DateDebut,
           ROW_NUMBER() OVER(PARTITION BY Pays,
                                          Detenteur,
                                          TypeNum,
                                          Numero,
                                          DateDebut
           ORDER BY Detenteur, TypeNum, DateDebut) AS DuplicateCount
    FROM belterex.NUMDET)
DELETE FROM CTE
WHERE DuplicateCount > 1;")

        ' The key columns match the PARTITION BY list above, so the delete leaves no row that
        ' could break this key.
        EnqueueCreatePrimaryKey("belterex.NUMDET", "NUMDET_pk", "Pays, Detenteur, TypeNum, Numero, DateDebut", "BELTEREX")

        EnqueueDropIndex("belterex.NUMDET", "NUMDET_idx", True)
        EnqueueDropIndex("belterex.NUMDET", "NUMDET_idx2", True)

        ' Counts the rows that have the same five key values and inserts only when there are none,
        ' so repeated feeds do not hit the new primary key. DateFin is not part of the key, so a
        ' second call with a different @TdFin leaves the stored DateFin as it is. Style 102 reads
        ' dates in yyyy.mm.dd form.
        EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_VS_NUMDET
       @Pays char(2),
       @Detenteur varchar(12),
       @TypeNum char(5),
       @Numero varchar(20),
       @TdDebut varchar(10),
       @TdFin varchar(10)
AS
BEGIN

	 -- On s'assure qu'il n'y a pas de doublons sur la clé de la table
     DECLARE @Exists int;
     SET @Exists = (SELECT COUNT(*) FROM belterex.NUMDET
                    WHERE Pays=@Pays
                      AND Detenteur=@Detenteur
                      AND TypeNum=@TypeNum
                      AND Numero=@Numero
                      AND DateDebut=CONVERT(datetime, @TdDebut, 102));

	IF (@Exists=0)
    BEGIN
     	INSERT INTO belterex.NUMDET
        	(Pays,
         	 Detenteur,
         	 TypeNum,
         	 Numero,
         	 DateDebut,
        	 DateFin)
     	VALUES
        	(@Pays,
         	 @Detenteur,
         	 @TypeNum,
         	 @Numero,
        	 CONVERT(datetime, @TdDebut, 102),
         	 CONVERT(datetime, @TdFin, 102));
    END
" &
"
END")
    End Sub


    ''' <summary>
    ''' Does the same for NUMEXP as NettoyageTableNumDet does for NUMDET, keyed on Cheptel instead
    ''' of Detenteur: delete duplicates, add the primary key, drop the old indexes, and guard the
    ''' insert procedure.
    ''' </summary>
    Private Sub NettoyageTableNumExp()
        ' Keeps the first row of each group of rows that are equal on all five key columns and
        ' deletes the rest, so the primary key on the next line can be created.
        Enqueue(
"WITH CTE(Pays,
         Cheptel,
         TypeNum,
         Numero,
         DateDebut,
         duplicatecount)
AS (SELECT Pays,
           Cheptel,
           TypeNum,
           Numero,
           DateDebut,
           ROW_NUMBER() OVER(PARTITION BY Pays,
                                          Cheptel,
                                          TypeNum,
                                          Numero,
                                          DateDebut
           ORDER BY Cheptel, TypeNum, DateDebut) AS DuplicateCount
    FROM belterex.NUMEXP)
DELETE FROM CTE
WHERE DuplicateCount > 1;")

        EnqueueCreatePrimaryKey("belterex.NUMEXP", "NUMEXP_pk", "Pays, Cheptel, TypeNum, Numero, DateDebut", "BELTEREX")

        EnqueueDropIndex("belterex.NUMEXP", "NUMEXP_idx", True)
        EnqueueDropIndex("belterex.NUMEXP", "NUMEXP_idx2", True)

        ' Inserts only when no NUMEXP row matches all five key values, so a repeated call is
        ' ignored rather than failing on NUMEXP_pk.
        EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_VS_NUMEXP
       @Pays char(2),
       @Cheptel char(8),
       @TypeNum char(5),
       @Numero varchar(20),
       @TdDebut varchar(10),
       @TdFin varchar(10)
AS
BEGIN

	 -- On s'assure qu'il n'y a pas de doublons sur la clé de la table
     DECLARE @Exists int;
     SET @Exists = (SELECT COUNT(*) FROM belterex.NUMEXP
                    WHERE Pays=@Pays
                      AND Cheptel=@Cheptel
                      AND TypeNum=@TypeNum
                      AND Numero=@Numero
                      AND DateDebut=CONVERT(datetime, @TdDebut, 102));

	IF (@Exists=0)
    BEGIN
     	INSERT INTO belterex.NUMEXP
        	(Pays,
         	 Cheptel,
         	 TypeNum,
         	 Numero,
         	 DateDebut,
        	 DateFin)
     	VALUES
        	(@Pays,
         	 @Cheptel,
         	 @TypeNum,
         	 @Numero,
        	 CONVERT(datetime, @TdDebut, 102),
         	 CONVERT(datetime, @TdFin, 102));
    END
" &
"
END")
    End Sub

    ''' <summary>
    ''' Both views keep DISTINCT rows that match the maximum date. If two numbers of the same type
    ''' share the latest DateDebut, both come back. For example, a holder with SIREN rows dated D1
    ''' and D2, where D2 is later, yields the D2 row only; if two SIREN rows both carry D2, it
    ''' yields two rows.
    ''' </summary>
    Private Sub CreationVues()
        ' The latest DateDebut is taken separately for SIREN and AGRIN rows, and the outer join
        ' matches on the type too, so the holder keeps its latest row of each type.
        EnqueueWithInfo(
"CREATE VIEW belterex.V_Detenteur_Dernier_NUMDET
WITH SCHEMABINDING
AS
  SELECT DISTINCT n.Pays,
                  n.Detenteur,
                  n.TypeNum,
                  n.Numero,
                  n.DateDebut,
                  n.DateFin
  FROM belterex.NUMDET n
  INNER JOIN (SELECT NumFiltre.Pays,
                     NumFiltre.Detenteur,
                     NumFiltre.TypeNum,
                     MAX(NumFiltre.DateDebut) AS MaxDeDateDebut
              FROM (SELECT a.Pays,
                           a.Detenteur,
                           a.TypeNum,
                           a.Numero,
                           a.DateDebut
                    FROM belterex.NUMDET a
                    WHERE a.TypeNum='SIREN' OR a.TypeNum='AGRIN') AS NumFiltre
              GROUP BY NumFiltre.Pays, NumFiltre.Detenteur, NumFiltre.TypeNum) AS MaxNumFiltre
  ON (n.DateDebut = MaxNumFiltre.MaxDeDateDebut)
      AND (n.Detenteur = MaxNumFiltre.Detenteur)
      AND (n.Pays = MaxNumFiltre.Pays)
      AND (n.TypeNum = MaxNumFiltre.TypeNum);")

        ' The latest DateDebut is taken separately for SIRET and AGRIT rows, and the outer join
        ' matches on the type too, so the farm keeps its latest row of each type.
        EnqueueWithInfo(
"CREATE VIEW belterex.V_Cheptel_Dernier_NUMEXP
WITH SCHEMABINDING
AS
  SELECT DISTINCT n.Pays,
                  n.Cheptel,
                  n.TypeNum,
                  n.Numero,
                  n.DateDebut,
                  n.DateFin
  FROM belterex.NUMEXP n
  INNER JOIN (SELECT NumFiltre.Pays,
                     NumFiltre.Cheptel,
                     NumFiltre.TypeNum,
                     MAX(NumFiltre.DateDebut) AS MaxDeDateDebut
              FROM (SELECT a.Pays,
                           a.Cheptel,
                           a.TypeNum,
                           a.Numero,
                           a.DateDebut
                    FROM belterex.NUMEXP a
                    WHERE a.TypeNum='SIRET' OR a.TypeNum='AGRIT') AS NumFiltre
              GROUP BY NumFiltre.Pays, NumFiltre.Cheptel, NumFiltre.TypeNum) AS MaxNumFiltre
  ON (n.DateDebut = MaxNumFiltre.MaxDeDateDebut)
      AND (n.Cheptel = MaxNumFiltre.Cheptel)
      AND (n.Pays = MaxNumFiltre.Pays)
      AND (n.TypeNum = MaxNumFiltre.TypeNum);")

        ' Removed once the generic view exists; V_NUMRAT and FillDetenteurNumDet read SIREN rows
        ' from V_Detenteur_Dernier_NUMDET.
        EnqueueDropView("belterex.V_Detenteur_Dernier_SIREN", True)

        ' Groups on NumCheptel alone, not on PaysCheptel, and keeps the rows whose DtDebut equals
        ' that herd's latest date. Two conduites starting on the same latest date both appear.
        EnqueueWithInfo(
"CREATE VIEW belterex.V_DERNIERE_CONDUITE_CHEPTEL
WITH SCHEMABINDING
AS
  SELECT cc.PaysCheptel,
         cc.NumCheptel,
         cc.PaysDetenteur,
         cc.NumDetenteur,
         cc.DtDebut,
         cc.DtFin,
         cc.Departement
  FROM belterex.CONDUITE_CHEPTEL cc
  INNER JOIN (SELECT c.NumCheptel,
                     MAX(c.DtDebut) AS DerniereDtConduite
              FROM belterex.CONDUITE_CHEPTEL c
              GROUP BY c.NumCheptel
  			 ) AS MaxConduite
  ON ((cc.NumCheptel=MaxConduite.NumCheptel) AND (cc.DtDebut=MaxConduite.DerniereDtConduite))")

        ' Joins each herd to its latest conduite and to that conduite's holder, then adds the four
        ' numbers through LEFT JOINs filtered by type. A missing number becomes NULL and does not
        ' drop the herd. Ties in the latest-number views, or several TIERS rows for one
        ' NumDetenteur, produce extra output rows, and DISTINCT removes only the rows that are
        ' fully identical.
        EnqueueWithInfo(
"ALTER VIEW belterex.V_NUMRAT
AS
  SELECT DISTINCT
         ch.Departement,
         ch.CpCheptel,
  		 ch.Cheptel,
         d.PaysDetenteur AS CpDetenteur,
         d.NumDetenteur,
         d.Civil,
         d.Nom,
         d.Adresse,
         d.Adresse2,
         d.CPostal,
         d.Commune,
         ti.CodeOctave,
         ti.ExternalTableId,
         siren.Numero AS NumSiren,
         siret.Numero AS NumSiret,
         agrin.Numero AS NumAgrin,
         agrit.Numero AS NumAgrit,
         ch.TDFin
  FROM belterex.ADR ch
  INNER JOIN belterex.V_DERNIERE_CONDUITE_CHEPTEL co ON ((ch.CpCheptel=co.PaysCheptel) AND (ch.Cheptel=co.NumCheptel))
  INNER JOIN belterex.DETENTEUR d ON ((co.PaysDetenteur=d.PaysDetenteur) AND (co.NumDetenteur=d.NumDetenteur))
  LEFT JOIN INTER_SERVICES.dbo.TIERS ti ON d.NumDetenteur=ti.NumDetenteur
  LEFT JOIN (SELECT Detenteur, Numero
             FROM belterex.V_Detenteur_Dernier_NUMDET
             WHERE  (TypeNum='SIREN')
            ) AS siren
  ON d.NumDetenteur=siren.Detenteur
  LEFT JOIN (SELECT Cheptel, Numero
             FROM belterex.V_Cheptel_Dernier_NUMEXP
             WHERE (TypeNum='SIRET')
            ) AS siret
  ON ch.Cheptel=siret.Cheptel
  LEFT JOIN (SELECT Detenteur, Numero
             FROM belterex.V_Detenteur_Dernier_NUMDET
             WHERE (TypeNum='AGRIN')
            ) AS agrin
  ON d.NumDetenteur=agrin.Detenteur
  LEFT JOIN (SELECT Cheptel, Numero
             FROM belterex.V_Cheptel_Dernier_NUMEXP
             WHERE (TypeNum='AGRIT')
            ) AS agrit
  ON ch.Cheptel=agrit.Cheptel;")
    End Sub

    ''' <summary>
    ''' Creates FillDetenteurNumDet before the two procedures that EXEC it, and drops the older
    ''' FillDetenteurSiren procedure.
    ''' </summary>
    Private Sub MajProcedures()
        EnqueueDropProcedure("belterex.FillDetenteurSiren", True)

        ' Both columns are cleared first, so a holder with no current SIREN or AGRIN ends up with
        ' NULL rather than an old value. If the view returns two rows of one type for a holder,
        ' UPDATE ... FROM applies only one of them, and which one is not defined.
        EnqueueWithInfo(
"CREATE PROCEDURE belterex.FillDetenteurNumDet
AS
BEGIN

     /* Mise à Null des Siren/Numagrin de la table belterex.DETENTEUR */
     UPDATE belterex.DETENTEUR
     SET Siren=NULL, Numagrin=NULL;

     /* Remplissage du Siren de la table belterex.DETENTEUR */
     UPDATE belterex.DETENTEUR
     SET Siren=s.Numero
     FROM BELTEREX.DETENTEUR d
     INNER JOIN belterex.V_Detenteur_Dernier_NUMDET s
     ON ((d.PaysDetenteur=s.Pays) AND (d.NumDetenteur=s.Detenteur) AND (s.TypeNum='SIREN'))

     /* Remplissage du Numagrin de la table belterex.DETENTEUR */
     UPDATE belterex.DETENTEUR
     SET Numagrin=a.Numero
     FROM BELTEREX.DETENTEUR d
     INNER JOIN belterex.V_Detenteur_Dernier_NUMDET a
     ON ((d.PaysDetenteur=a.Pays) AND (d.NumDetenteur=a.Detenteur) AND (a.TypeNum='AGRIN'))

END")


        ' Now only delegates, so this entry point and sp_SPTBAF_VS_PCO fill Siren and Numagrin in
        ' the same way.
        EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBAF_VS_NUMDET
AS
BEGIN

     /* Remplissage du Siren/Numagrin de la table belterex.DETENTEUR */
     EXEC belterex.FillDetenteurNumDet;

END")
        ' Rebuilds CONDUITE_CHEPTEL and DETENTEUR from PCO. DETENTEUR gets one row for each
        ' distinct combination of the grouped columns, so a holder listed in PCO with two
        ' different addresses gets two rows. Tel2, Fax and Courriel are then copied from PCO rows
        ' where they are not NULL. FillDetenteurNumDet must run after the DETENTEUR insert,
        ' because the TRUNCATE has removed every Siren and Numagrin value.
        EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBAF_VS_PCO
AS
BEGIN

     /* Vidage des tables */
     TRUNCATE TABLE belterex.CONDUITE_CHEPTEL;
     TRUNCATE TABLE belterex.DETENTEUR;

     /* Remplissage belterex.CONDUITE_CHEPTEL */
     INSERT belterex.CONDUITE_CHEPTEL
           (PaysCheptel, NumCheptel,
            PaysDetenteur, NumDetenteur,
            DtDebut, DtFin,
            Departement)
     SELECT Pays, Cheptel,
            Pays, Detenteur,
            TDDebut, TDFin,
            Departement
     FROM belterex.PCO;

     /* Remplissage belterex.DETENTEUR */
     INSERT belterex.DETENTEUR
           (PaysDetenteur, NumDetenteur,
            Civil, Nom,
            Adresse, Adresse2,
            CPostal, Commune,
            Tel1)
     SELECT Pays, Detenteur,
            Civil, Nom,
            Adresse, Adresse2,
            CPostal, Commune,
            Tel1
     FROM belterex.PCO
     GROUP BY Pays, Detenteur,
              Civil, Nom,
              Adresse, Adresse2,
              CPostal, Commune,
              Tel1;

     UPDATE belterex.DETENTEUR
     SET Tel2=p.Tel2
     FROM belterex.DETENTEUR d INNER JOIN
     (SELECT Pays, Detenteur, Tel2
      FROM belterex.PCO
      WHERE Tel2 IS NOT NULL) as p
     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));

     UPDATE belterex.DETENTEUR
     SET Fax=p.Fax
     FROM belterex.DETENTEUR d INNER JOIN
     (SELECT Pays, Detenteur, Fax
      FROM belterex.PCO
      WHERE Fax IS NOT NULL) as p
     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));

     UPDATE belterex.DETENTEUR
     SET Courriel=p.Courriel
     FROM belterex.DETENTEUR d INNER JOIN
     (SELECT Pays, Detenteur, Courriel
      FROM belterex.PCO
      WHERE Courriel IS NOT NULL) as p
     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));

     /* Remplissage du Siren de la table belterex.DETENTEUR */
     EXEC belterex.FillDetenteurNumDet;

     /* Maj Sig Hors 67 */
     EXEC belterex.FillTableSigHors67;

END")
    End Sub
End Class
End Namespace
