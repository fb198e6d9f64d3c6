' Redefines two SQL Server stored procedures that maintain dbo.TIERS by passing their ALTER
' PROCEDURE scripts to EnqueueWithInfo from this partial updater class. One procedure rebuilds the
' whole table from cheptel, client and agricultural-enterprise sources. The other refreshes only
' the rows tied to one holder pair and one enterprise-identifier pair. Both scripts use ALTER, so
' the procedures must already exist when the text runs. Every INSERT into dbo.TIERS has no column
' list, so each select list depends on the table's columns being in the order TypeTiers through
' CategorieCheptelBovin, as written.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

   Partial Friend NotInheritable Class Version0000To0001Updater
      Inherits BaseSqlServerUpdater

      ''' <summary>
      ''' Builds each script as one string with Environment.NewLine between its lines and hands the
      ''' full reload to EnqueueWithInfo before the targeted update. Temporary tables such as
      ''' #tmp_EntrepToInsert are created inside each procedure, so they are local to that
      ''' procedure's execution. Reusing a name in both scripts therefore causes no collision.
      ''' </summary>
      Private Sub sp_TIERS()

         ' The reload empties dbo.TIERS, then inserts TypeTiers 1 rows from V_CHEPCO_PERSID and
         ' TypeTiers 2 rows from CLIENTS. Next it adds V_EntrepriseAgricole rows whose CdBdChab67
         ' matches no existing row, which the RIGHT JOIN finds by keeping only rows where
         ' TIERS.TypeTiers is null. This step must follow the first two inserts, or an enterprise
         ' already reached through a cheptel or client would be added twice. A cheptel with
         ' several matching SIREN or CHS rows is inserted once per match. Missing start dates are
         ' filled only for enterprise rows, and blanks become NULL table-wide after all inserts.
         Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_Reload_TIERS" &
                            Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     /* Desactivation du comptage */" & Environment.NewLine &
                            "     SET NOCOUNT ON;" & Environment.NewLine & Environment.NewLine &
                            "     /* Effacement complet de la table dbo.TIERS */" & Environment.NewLine &
                            "     TRUNCATE TABLE dbo.TIERS;" & Environment.NewLine & Environment.NewLine &
                            "     /* Remplissage de la table avec les Cheptels issus de la base EDE */" & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT 1 AS TypeTiers," & Environment.NewLine &
                            "            DetEde.COPACH AS PaysTiers," & Environment.NewLine &
                            "            DetEde.NUCHEP AS NumTiers," & Environment.NewLine &
                            "            DetEde.DADECO AS DtDebutActivite," & Environment.NewLine &
                            "            DetEde.DAFICO AS DtFinActivite," & Environment.NewLine &
                            "            DetEde.SICIVI AS Civilite," & Environment.NewLine &
                            "            DetEde.NORASO AS Nom," & Environment.NewLine &
                            "            DetEde.ADRES1 AS Adresse," & Environment.NewLine &
                            "            DetEde.ADRES2 AS Adresse2," & Environment.NewLine &
                            "            DetEde.COPOST AS CPostal," & Environment.NewLine &
                            "            DetEde.Commune," & Environment.NewLine &
                            "            DetEde.Tel1," & Environment.NewLine &
                            "            DetEde.Tel2," & Environment.NewLine &
                            "            DetEde.Fax," & Environment.NewLine &
                            "            DetEde.DetenteurBDNI AS Detenteur," & Environment.NewLine &
                            "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine &
                            "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine &
                            "            InfoSirenEde.Numero AS NumSiren," & Environment.NewLine &
                            "            InfoCheptelEde.Categorie AS CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM ((EDE.belterex.V_CHEPCO_PERSID DetEde" & Environment.NewLine &
                            "           LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine &
                            "           ON DetEde.DetenteurBDNI = EntrepCa67.Nu_Detenteur)" & Environment.NewLine &
                            "     LEFT JOIN EDE.belterex.V_Detenteur_Dernier_SIREN InfoSirenEde" & Environment.NewLine &
                            "     ON DetEde.DetenteurBDNI = InfoSirenEde.Detenteur)" & Environment.NewLine &
                            "     LEFT JOIN EDE.belterex.CHS InfoCheptelEde" & Environment.NewLine &
                            "     ON DetEde.NUCHEP = InfoCheptelEde.Cheptel;" & Environment.NewLine & Environment.NewLine &
                            "     /* Remplissage de la table avec les Clients issus de la base EDE */" & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT 2 AS TypeTiers," & Environment.NewLine &
                            "            CliEde.PaysClient AS PaysTiers," & Environment.NewLine &
                            "            CliEde.NumClient AS NumTiers," & Environment.NewLine &
                            "            CliEde.DtDebutActivite," & Environment.NewLine &
                            "            CliEde.DtFinActivite," & Environment.NewLine &
                            "            CliEde.Civilite," & Environment.NewLine &
                            "            CliEde.Nom," & Environment.NewLine &
                            "            CliEde.Adresse," & Environment.NewLine &
                            "            CliEde.Adresse2," & Environment.NewLine &
                            "            CliEde.CPostal," & Environment.NewLine &
                            "            CliEde.Commune," & Environment.NewLine &
                            "            CliEde.Tel1," & Environment.NewLine &
                            "            CliEde.Tel2," & Environment.NewLine &
                            "            CliEde.Fax," & Environment.NewLine &
                            "            NULL AS Detenteur," & Environment.NewLine &
                            "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine &
                            "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine &
                            "            CliEde.NumSiren," & Environment.NewLine &
                            "            NULL AS CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM EDE.ede.CLIENTS CliEde" & Environment.NewLine &
                            "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine &
                            "     ON CliEde.CdBdChab67 = EntrepCa67.Id_Entreprise;" & Environment.NewLine & Environment.NewLine &
                            "     /* Remplissage de la table avec Entreprise de la base CA 67 non utilisé par des lignes déjà exisantes dans dbo.TIERS */" & Environment.NewLine &
                            "     SELECT dbo.V_EntrepriseAgricole.*" & Environment.NewLine &
                            "     INTO #tmp_EntrepToInsert" & Environment.NewLine &
                            "     FROM dbo.TIERS" & Environment.NewLine &
                            "     RIGHT JOIN dbo.V_EntrepriseAgricole" & Environment.NewLine &
                            "     ON dbo.TIERS.CdBdChab67 = dbo.V_EntrepriseAgricole.CdBdChab67" & Environment.NewLine &
                            "     WHERE dbo.TIERS.TypeTiers Is Null;" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE #tmp_EntrepToInsert" & Environment.NewLine &
                            "     SET DtDebutActivite='01/01/1950'" & Environment.NewLine &
                            "     WHERE DtDebutActivite Is Null" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT TypeTiers," & Environment.NewLine &
                            "            PaysTiers," & Environment.NewLine &
                            "            NumTiers," & Environment.NewLine &
                            "            DtDebutActivite," & Environment.NewLine &
                            "            DtFinActivite," & Environment.NewLine &
                            "            Civilite," & Environment.NewLine &
                            "            Nom," & Environment.NewLine &
                            "            Adresse," & Environment.NewLine &
                            "            Adresse2," & Environment.NewLine &
                            "            CPostal," & Environment.NewLine &
                            "            Commune," & Environment.NewLine &
                            "            Tel1," & Environment.NewLine &
                            "            Tel2," & Environment.NewLine &
                            "            Fax," & Environment.NewLine &
                            "            Detenteur," & Environment.NewLine &
                            "            CdBdChab67," & Environment.NewLine &
                            "            NumCompta," & Environment.NewLine &
                            "            NumSiren," & Environment.NewLine &
                            "            CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM #tmp_EntrepToInsert;" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE dbo.TIERS" & Environment.NewLine &
                            "     SET Detenteur=NULL" & Environment.NewLine &
                            "     WHERE RTRIM(Detenteur)=''" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE dbo.TIERS" & Environment.NewLine &
                            "     SET NumSiren=NULL" & Environment.NewLine &
                            "     WHERE RTRIM(NumSiren)=''" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE dbo.TIERS" & Environment.NewLine &
                            "     SET CategorieCheptelBovin=NULL" & Environment.NewLine &
                            "     WHERE RTRIM(CategorieCheptelBovin)=''" & Environment.NewLine & Environment.NewLine &
                            "     /* Activation du comptage */" & Environment.NewLine &
                            "     SET NOCOUNT OFF;" & Environment.NewLine & Environment.NewLine &
                            "END")

         ' The targeted update replaces null parameters with 'N/A' or -1 so each equality test
         ' compares a concrete value. It then deletes rows matching either enterprise id or either
         ' holder and rebuilds them. For example, a holder moves from A to B and the enterprise id
         ' stays 5 on both sides. Rows with CdBdChab67 5 or Detenteur A or B are deleted, then
         ' cheptels of A and B and clients with CdBdChab67 5 are reinserted. The enterprise 5 row
         ' is added only if none of those rows carries 5. Blanks become NULL per source before
         ' insertion: NumSiren and category for cheptels, Detenteur and NumSiren for enterprises.
         Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_UpdateTiers_EntrepriseAgricole" &
                            Environment.NewLine &
                            "       @Old_Detenteur varchar(11)," & Environment.NewLine &
                            "       @New_Detenteur varchar(11)," & Environment.NewLine &
                            "       @Old_IdEntreprise int," & Environment.NewLine &
                            "       @New_IdEntreprise int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     /* Gestion des valeurs nulles */" & Environment.NewLine &
                            "     IF (@Old_Detenteur IS NULL) SELECT @Old_Detenteur='N/A';" & Environment.NewLine &
                            "     IF (@New_Detenteur IS NULL) SELECT @New_Detenteur='N/A';" & Environment.NewLine &
                            "     IF (@Old_IdEntreprise IS NULL) SELECT @Old_IdEntreprise=-1;" & Environment.NewLine &
                            "     IF (@New_IdEntreprise IS NULL) SELECT @New_IdEntreprise=-1;" & Environment.NewLine & Environment.NewLine &
                            "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine &
                            "        correspondant à IdEntreprise */" & Environment.NewLine &
                            "     DELETE FROM dbo.TIERS" & Environment.NewLine &
                            "     WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine &
                            "        OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & Environment.NewLine &
                            "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine &
                            "        correspondant à Detenteur */" & Environment.NewLine &
                            "     DELETE FROM dbo.TIERS" & Environment.NewLine &
                            "     WHERE (Detenteur=@Old_Detenteur)" & Environment.NewLine &
                            "        OR (Detenteur=@New_Detenteur);" & Environment.NewLine & Environment.NewLine &
                            "     /* Rajout du Cheptel formatté dans dbo.TIERS" & Environment.NewLine &
                            "        correspondant à Detenteur */" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     INTO #tmp_Cheptel" & Environment.NewLine &
                            "     FROM EDE.belterex.V_CHEPCO_PERSID" & Environment.NewLine &
                            "     WHERE (DetenteurBdni=@Old_Detenteur)" & Environment.NewLine &
                            "        OR (DetenteurBdni=@New_Detenteur);" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT 1 AS TypeTiers," & Environment.NewLine &
                            "            DetEde.COPACH AS PaysTiers," & Environment.NewLine &
                            "            DetEde.NUCHEP AS NumTiers," & Environment.NewLine &
                            "            DetEde.DADECO AS DtDebutActivite," & Environment.NewLine &
                            "            DetEde.DAFICO AS DtFinActivite," & Environment.NewLine &
                            "            DetEde.SICIVI AS Civilite," & Environment.NewLine &
                            "            DetEde.NORASO AS Nom," & Environment.NewLine &
                            "            DetEde.ADRES1 AS Adresse," & Environment.NewLine &
                            "            DetEde.ADRES2 AS Adresse2," & Environment.NewLine &
                            "            DetEde.COPOST AS CPostal," & Environment.NewLine &
                            "            DetEde.Commune," & Environment.NewLine &
                            "            DetEde.Tel1," & Environment.NewLine &
                            "            DetEde.Tel2," & Environment.NewLine &
                            "            DetEde.Fax," & Environment.NewLine &
                            "            DetEde.DetenteurBDNI AS Detenteur," & Environment.NewLine &
                            "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine &
                            "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine &
                            "            NULLIF(InfoSirenEde.Numero, '') AS NumSiren," & Environment.NewLine &
                            "            NULLIF(InfoCheptelEde.Categorie, '') AS CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM ((#tmp_Cheptel DetEde" & Environment.NewLine &
                            "           LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine &
                            "           ON DetEde.DetenteurBDNI = EntrepCa67.Nu_Detenteur)" & Environment.NewLine &
                            "     LEFT JOIN EDE.belterex.V_Detenteur_Dernier_SIREN InfoSirenEde" & Environment.NewLine &
                            "     ON DetEde.DetenteurBDNI = InfoSirenEde.Detenteur)" & Environment.NewLine &
                            "     LEFT JOIN EDE.belterex.CHS InfoCheptelEde" & Environment.NewLine &
                            "     ON DetEde.NUCHEP = InfoCheptelEde.Cheptel;" & Environment.NewLine & Environment.NewLine &
                            "     /* Rajout du Client formatté dans dbo.TIERS" & Environment.NewLine &
                            "        correspondant à IdEntreprise */" & Environment.NewLine &
                            "    SELECT *" & Environment.NewLine &
                            "    INTO #tmp_Client" & Environment.NewLine &
                            "    FROM EDE.ede.CLIENTS" & Environment.NewLine &
                            "    WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine &
                            "       OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT 2 AS TypeTiers," & Environment.NewLine &
                            "            CliEde.PaysClient AS PaysTiers," & Environment.NewLine &
                            "            CliEde.NumClient AS NumTiers," & Environment.NewLine &
                            "            CliEde.DtDebutActivite," & Environment.NewLine &
                            "            CliEde.DtFinActivite," & Environment.NewLine &
                            "            CliEde.Civilite," & Environment.NewLine &
                            "            CliEde.Nom," & Environment.NewLine &
                            "            CliEde.Adresse," & Environment.NewLine &
                            "            CliEde.Adresse2," & Environment.NewLine &
                            "            CliEde.CPostal," & Environment.NewLine &
                            "            CliEde.Commune," & Environment.NewLine &
                            "            CliEde.Tel1," & Environment.NewLine &
                            "            CliEde.Tel2," & Environment.NewLine &
                            "            CliEde.Fax," & Environment.NewLine &
                            "            NULL AS Detenteur," & Environment.NewLine &
                            "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine &
                            "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine &
                            "            CliEde.NumSiren," & Environment.NewLine &
                            "            NULL AS CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM #tmp_Client CliEde" & Environment.NewLine &
                            "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine &
                            "     ON CliEde.CdBdChab67 = EntrepCa67.Id_Entreprise;" & Environment.NewLine & Environment.NewLine &
                            "     /* Rajout de l'entreprise agricole formattée" & Environment.NewLine &
                            "        dans dbo.TIERS si elle n'existe pas encore */" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     INTO #tmp_EntrepriseConcernee" & Environment.NewLine &
                            "     FROM dbo.V_EntrepriseAgricole" & Environment.NewLine &
                            "     WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine &
                            "       OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
                            "     SET DtDebutActivite='01/01/1950'" & Environment.NewLine &
                            "     WHERE DtDebutActivite Is Null;" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
                            "     SET Detenteur=NULL" & Environment.NewLine &
                            "     WHERE RTRIM(Detenteur)='';" & Environment.NewLine & Environment.NewLine &
                            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
                            "     SET NumSiren=NULL" & Environment.NewLine &
                            "     WHERE RTRIM(NumSiren)='';" & Environment.NewLine & Environment.NewLine &
                            "     SELECT #tmp_EntrepriseConcernee.*" & Environment.NewLine &
                            "     INTO #tmp_EntrepToInsert" & Environment.NewLine &
                            "     FROM dbo.TIERS" & Environment.NewLine &
                            "     RIGHT JOIN #tmp_EntrepriseConcernee" & Environment.NewLine &
                            "     ON dbo.TIERS.CdBdChab67 = #tmp_EntrepriseConcernee.CdBdChab67" & Environment.NewLine &
                            "     WHERE dbo.TIERS.TypeTiers Is Null;" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                            "     SELECT TypeTiers," & Environment.NewLine &
                            "            PaysTiers," & Environment.NewLine &
                            "            NumTiers," & Environment.NewLine &
                            "            DtDebutActivite," & Environment.NewLine &
                            "            DtFinActivite," & Environment.NewLine &
                            "            Civilite," & Environment.NewLine &
                            "            Nom," & Environment.NewLine &
                            "            Adresse," & Environment.NewLine &
                            "            Adresse2," & Environment.NewLine &
                            "            CPostal," & Environment.NewLine &
                            "            Commune," & Environment.NewLine &
                            "            Tel1," & Environment.NewLine &
                            "            Tel2," & Environment.NewLine &
                            "            Fax," & Environment.NewLine &
                            "            Detenteur," & Environment.NewLine &
                            "            CdBdChab67," & Environment.NewLine &
                            "            NumCompta," & Environment.NewLine &
                            "            NumSiren," & Environment.NewLine &
                            "            CategorieCheptelBovin" & Environment.NewLine &
                            "     FROM #tmp_EntrepToInsert;" & Environment.NewLine & Environment.NewLine &
                            "END")

      End Sub

   End Class

End Namespace
