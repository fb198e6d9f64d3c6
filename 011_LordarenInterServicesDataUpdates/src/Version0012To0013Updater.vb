' Moves an InterServices SQL Server database schema from version 12 to version 13 by passing five
' T-SQL batches, built as string literals, to the base updater through EnqueueWithInfo. Two
' batches redefine the stored procedures that rebuild or patch dbo.TIERS from the EDE and CA67
' databases. One redefines an invoice lookup procedure, one redefines the dbo.V_EntrepriseAgricole
' view that both TIERS procedures read, and one creates the new dbo.V_EDE_DETENTEUR view. The
' constructor fixes the version pair, and FillSqlCommands is where every statement of this step is
' produced.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
	''' <summary>
	''' Holds no fields of its own, so its behaviour comes entirely from the constructor arguments
	''' and the statements built in FillSqlCommands. Each CREATE or ALTER of a view or procedure
	''' sits in its own string because T-SQL requires such a statement to start its batch. The
	''' INSERT INTO dbo.TIERS statements list no target columns, so their 19 selected columns must
	''' stay in the table's column order. V_EntrepriseAgricole exposes its columns under those same
	''' names, and its inner joins to Adresse and Periode_activite drop any enterprise that lacks
	''' either one and repeat an enterprise that has several periods.
	''' </summary>
	Friend NotInheritable Class Version0012To0013Updater
		Inherits BaseSqlServerUpdater

#Region "Constructor"
		''' <summary>
		''' NewInstance supplies the data worker, while a new checker is constructed for each
		''' updater. The literals 12 and 13 must match the schema these statements expect: the ALTER
		''' statements need the earlier procedures and view to exist already, and CREATE VIEW fails
		''' if dbo.V_EDE_DETENTEUR is already present.
		''' </summary>
		Public Sub New()
			' The base class receives the data worker, a checker and the versions 12 and 13, in
			' that order.
			MyBase.New( _
				InterServicesDataWorker.NewInstance(), _
				New InterServicesDataChecker(), _
				12, 13)
		End Sub
#End Region

#Region "Overridden methods"
		''' <summary>
		''' sp_Reload_TIERS empties dbo.TIERS, then loads cheptels (TypeTiers 1) from PCO and
		''' clients (TypeTiers 2) from CLIENTS. After that it adds only those V_EntrepriseAgricole
		''' rows (TypeTiers 4) whose CdBdChab67 matches no TIERS row, using a RIGHT JOIN filtered on
		''' TIERS.TypeTiers IS NULL. That step must follow the first two inserts, or enterprises
		''' already linked through a cheptel or client would be inserted again.
		''' sp_UpdateTiers_EntrepriseAgricole turns NULL arguments into 'N/A' or -1 so that its
		''' equality filters still compare against a value. For example, called with
		''' (NULL,'X',NULL,5), it deletes rows whose Detenteur is 'N/A' or 'X', or whose CdBdChab67
		''' is -1 or 5, then rebuilds them the same way.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			' ---------------------------------------------------------------------------------
			EnqueueWithInfo("ALTER PROCEDURE dbo.sp_Reload_TIERS" & Environment.NewLine & _
							 "AS" & Environment.NewLine & _
							 "BEGIN" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Desactivation du comptage */" & Environment.NewLine & _
							 "     SET NOCOUNT ON;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Effacement complet de la table dbo.TIERS */" & Environment.NewLine & _
							 "     TRUNCATE TABLE dbo.TIERS;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Remplissage de la table avec les Cheptels issus de la base EDE */" & Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT 1 AS TypeTiers," & Environment.NewLine & _
							 "            DetEde.Pays AS PaysTiers," & Environment.NewLine & _
							 "            DetEde.Cheptel AS NumTiers," & Environment.NewLine & _
							 "            DetEde.TDDebut AS DtDebutActivite," & Environment.NewLine & _
							 "            DetEde.TDFin AS DtFinActivite," & Environment.NewLine & _
							 "            DetEde.Civil AS Civilite," & Environment.NewLine & _
							 "            DetEde.Nom AS Nom," & Environment.NewLine & _
							 "            DetEde.Adresse AS Adresse," & Environment.NewLine & _
							 "            DetEde.Adresse2 AS Adresse2," & Environment.NewLine & _
							 "            DetEde.CPostal AS CPostal," & Environment.NewLine & _
							 "            DetEde.Commune," & Environment.NewLine & _
							 "            DetEde.Tel1," & Environment.NewLine & _
							 "            DetEde.Tel2," & Environment.NewLine & _
							 "            DetEde.Fax," & Environment.NewLine & _
							 "            DetEde.Detenteur AS Detenteur," & Environment.NewLine & _
							 "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine & _
							 "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine & _
							 "            det.Siren AS NumSiren," & Environment.NewLine & _
							 "            InfoCheptelEde.Categorie AS CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM EDE.belterex.PCO DetEde" & Environment.NewLine & _
							 "     LEFT JOIN EDE.belterex.DETENTEUR det ON DetEde.Detenteur = det.NumDetenteur" & Environment.NewLine & _
							 "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67 ON DetEde.Detenteur = EntrepCa67.Nu_Detenteur" & Environment.NewLine & _
							 "     LEFT JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Remplissage de la table avec les Clients issus de la base EDE */" & Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT 2 AS TypeTiers," & Environment.NewLine & _
							 "            CliEde.PaysClient AS PaysTiers," & Environment.NewLine & _
							 "            CliEde.NumClient AS NumTiers," & Environment.NewLine & _
							 "            CliEde.DtDebutActivite," & Environment.NewLine & _
							 "            CliEde.DtFinActivite," & Environment.NewLine & _
							 "            CliEde.Civilite," & Environment.NewLine & _
							 "            CliEde.Nom," & Environment.NewLine & _
							 "            CliEde.Adresse," & Environment.NewLine & _
							 "            CliEde.Adresse2," & Environment.NewLine & _
							 "            CliEde.CPostal," & Environment.NewLine & _
							 "            CliEde.Commune," & Environment.NewLine & _
							 "            CliEde.Tel1," & Environment.NewLine & _
							 "            CliEde.Tel2," & Environment.NewLine & _
							 "            CliEde.Fax," & Environment.NewLine & _
							 "            NULL AS Detenteur," & Environment.NewLine & _
							 "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine & _
							 "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine & _
							 "            CliEde.NumSiren," & Environment.NewLine & _
							 "            NULL AS CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM EDE.ede.CLIENTS CliEde" & Environment.NewLine & _
							 "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine & _
							 "     ON CliEde.CdBdChab67 = EntrepCa67.Id_Entreprise;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Remplissage de la table avec Entreprise de la base CA 67 non utilisé par des lignes déjà exisantes dans dbo.TIERS */" & Environment.NewLine & _
							 "     SELECT dbo.V_EntrepriseAgricole.*" & Environment.NewLine & _
							 "     INTO #tmp_EntrepToInsert" & Environment.NewLine & _
							 "     FROM dbo.TIERS" & Environment.NewLine & _
							 "     RIGHT JOIN dbo.V_EntrepriseAgricole" & Environment.NewLine & _
							 "     ON dbo.TIERS.CdBdChab67 = dbo.V_EntrepriseAgricole.CdBdChab67" & Environment.NewLine & _
							 "     WHERE dbo.TIERS.TypeTiers Is Null;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE #tmp_EntrepToInsert" & Environment.NewLine & _
							 "     SET DtDebutActivite='01/01/1950'" & Environment.NewLine & _
							 "     WHERE DtDebutActivite Is Null" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT TypeTiers," & Environment.NewLine & _
							 "            PaysTiers," & Environment.NewLine & _
							 "            NumTiers," & Environment.NewLine & _
							 "            DtDebutActivite," & Environment.NewLine & _
							 "            DtFinActivite," & Environment.NewLine & _
							 "            Civilite," & Environment.NewLine & _
							 "            Nom," & Environment.NewLine & _
							 "            Adresse," & Environment.NewLine & _
							 "            Adresse2," & Environment.NewLine & _
							 "            CPostal," & Environment.NewLine & _
							 "            Commune," & Environment.NewLine & _
							 "            Tel1," & Environment.NewLine & _
							 "            Tel2," & Environment.NewLine & _
							 "            Fax," & Environment.NewLine & _
							 "            Detenteur," & Environment.NewLine & _
							 "            CdBdChab67," & Environment.NewLine & _
							 "            NumCompta," & Environment.NewLine & _
							 "            NumSiren," & Environment.NewLine & _
							 "            CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM #tmp_EntrepToInsert;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE dbo.TIERS" & Environment.NewLine & _
							 "     SET Detenteur=NULL" & Environment.NewLine & _
							 "     WHERE RTRIM(Detenteur)=''" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE dbo.TIERS" & Environment.NewLine & _
							 "     SET NumSiren=NULL" & Environment.NewLine & _
							 "     WHERE RTRIM(NumSiren)=''" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE dbo.TIERS" & Environment.NewLine & _
							 "     SET CategorieCheptelBovin=NULL" & Environment.NewLine & _
							 "     WHERE RTRIM(CategorieCheptelBovin)=''" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Activation du comptage */" & Environment.NewLine & _
							 "     SET NOCOUNT OFF;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "END")
			' ---------------------------------------------------------------------------------
			EnqueueWithInfo("ALTER PROCEDURE dbo.sp_UpdateTiers_EntrepriseAgricole" & Environment.NewLine & _
							 "       @Old_Detenteur varchar(11)," & Environment.NewLine & _
							 "       @New_Detenteur varchar(11)," & Environment.NewLine & _
							 "       @Old_IdEntreprise int," & Environment.NewLine & _
							 "       @New_IdEntreprise int" & Environment.NewLine & _
							 "AS" & Environment.NewLine & _
							 "BEGIN" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Gestion des valeurs nulles */" & Environment.NewLine & _
							 "     IF (@Old_Detenteur IS NULL) SELECT @Old_Detenteur='N/A';" & Environment.NewLine & _
							 "     IF (@New_Detenteur IS NULL) SELECT @New_Detenteur='N/A';" & Environment.NewLine & _
							 "     IF (@Old_IdEntreprise IS NULL) SELECT @Old_IdEntreprise=-1;" & Environment.NewLine & _
							 "     IF (@New_IdEntreprise IS NULL) SELECT @New_IdEntreprise=-1;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine & _
							 "        correspondant à IdEntreprise */" & Environment.NewLine & _
							 "     DELETE FROM dbo.TIERS" & Environment.NewLine & _
							 "     WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine & _
							 "        OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine & _
							 "        correspondant à Detenteur */" & Environment.NewLine & _
							 "     DELETE FROM dbo.TIERS" & Environment.NewLine & _
							 "     WHERE (Detenteur=@Old_Detenteur)" & Environment.NewLine & _
							 "        OR (Detenteur=@New_Detenteur);" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Rajout du Cheptel formatté dans dbo.TIERS" & Environment.NewLine & _
							 "        correspondant à Detenteur */" & Environment.NewLine & _
							 "     SELECT *" & Environment.NewLine & _
							 "     INTO #tmp_Cheptel" & Environment.NewLine & _
							 "     FROM EDE.belterex.PCO" & Environment.NewLine & _
							 "     WHERE (Detenteur=@Old_Detenteur)" & Environment.NewLine & _
							 "        OR (Detenteur=@New_Detenteur);" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT 1 AS TypeTiers," & Environment.NewLine & _
							 "            DetEde.Pays AS PaysTiers," & Environment.NewLine & _
							 "            DetEde.Cheptel AS NumTiers," & Environment.NewLine & _
							 "            DetEde.TDDebut AS DtDebutActivite," & Environment.NewLine & _
							 "            DetEde.TDFin AS DtFinActivite," & Environment.NewLine & _
							 "            DetEde.Civil AS Civilite," & Environment.NewLine & _
							 "            DetEde.Nom AS Nom," & Environment.NewLine & _
							 "            DetEde.Adresse AS Adresse," & Environment.NewLine & _
							 "            DetEde.Adresse2 AS Adresse2," & Environment.NewLine & _
							 "            DetEde.CPostal AS CPostal," & Environment.NewLine & _
							 "            DetEde.Commune," & Environment.NewLine & _
							 "            DetEde.Tel1," & Environment.NewLine & _
							 "            DetEde.Tel2," & Environment.NewLine & _
							 "            DetEde.Fax," & Environment.NewLine & _
							 "            DetEde.Detenteur AS Detenteur," & Environment.NewLine & _
							 "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine & _
							 "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine & _
							 "            NULLIF(det.Siren, '') AS NumSiren," & Environment.NewLine & _
							 "            NULLIF(InfoCheptelEde.Categorie, '') AS CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM #tmp_Cheptel DetEde" & Environment.NewLine & _
							 "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67 ON DetEde.Detenteur = EntrepCa67.Nu_Detenteur" & Environment.NewLine & _
							 "     LEFT JOIN EDE.belterex.DETENTEUR det ON DetEde.Detenteur = det.NumDetenteur" & Environment.NewLine & _
							 "     LEFT JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Rajout du Client formatté dans dbo.TIERS" & Environment.NewLine & _
							 "        correspondant à IdEntreprise */" & Environment.NewLine & _
							 "    SELECT *" & Environment.NewLine & _
							 "    INTO #tmp_Client" & Environment.NewLine & _
							 "    FROM EDE.ede.CLIENTS" & Environment.NewLine & _
							 "    WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine & _
							 "       OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT 2 AS TypeTiers," & Environment.NewLine & _
							 "            CliEde.PaysClient AS PaysTiers," & Environment.NewLine & _
							 "            CliEde.NumClient AS NumTiers," & Environment.NewLine & _
							 "            CliEde.DtDebutActivite," & Environment.NewLine & _
							 "            CliEde.DtFinActivite," & Environment.NewLine & _
							 "            CliEde.Civilite," & Environment.NewLine & _
							 "            CliEde.Nom," & Environment.NewLine & _
							 "            CliEde.Adresse," & Environment.NewLine & _
							 "            CliEde.Adresse2," & Environment.NewLine & _
							 "            CliEde.CPostal," & Environment.NewLine & _
							 "            CliEde.Commune," & Environment.NewLine & _
							 "            CliEde.Tel1," & Environment.NewLine & _
							 "            CliEde.Tel2," & Environment.NewLine & _
							 "            CliEde.Fax," & Environment.NewLine & _
							 "            NULL AS Detenteur," & Environment.NewLine & _
							 "            EntrepCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine & _
							 "            EntrepCa67.Nu_Compta AS NumCompta," & Environment.NewLine & _
							 "            CliEde.NumSiren," & Environment.NewLine & _
							 "            NULL AS CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM #tmp_Client CliEde" & Environment.NewLine & _
							 "     LEFT JOIN CA67.dbo.Entreprise_agricole EntrepCa67" & Environment.NewLine & _
							 "     ON CliEde.CdBdChab67 = EntrepCa67.Id_Entreprise;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     /* Rajout de l'entreprise agricole formattée" & Environment.NewLine & _
							 "        dans dbo.TIERS si elle n'existe pas encore */" & Environment.NewLine & _
							 "     SELECT *" & Environment.NewLine & _
							 "     INTO #tmp_EntrepriseConcernee" & Environment.NewLine & _
							 "     FROM dbo.V_EntrepriseAgricole" & Environment.NewLine & _
							 "     WHERE (CdBdChab67=@Old_IdEntreprise)" & Environment.NewLine & _
							 "       OR (CdBdChab67=@New_IdEntreprise);" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine & _
							 "     SET DtDebutActivite='01/01/1950'" & Environment.NewLine & _
							 "     WHERE DtDebutActivite Is Null;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine & _
							 "     SET Detenteur=NULL" & Environment.NewLine & _
							 "     WHERE RTRIM(Detenteur)='';" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine & _
							 "     SET NumSiren=NULL" & Environment.NewLine & _
							 "     WHERE RTRIM(NumSiren)='';" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     SELECT #tmp_EntrepriseConcernee.*" & Environment.NewLine & _
							 "     INTO #tmp_EntrepToInsert" & Environment.NewLine & _
							 "     FROM dbo.TIERS" & Environment.NewLine & _
							 "     RIGHT JOIN #tmp_EntrepriseConcernee" & Environment.NewLine & _
							 "     ON dbo.TIERS.CdBdChab67 = #tmp_EntrepriseConcernee.CdBdChab67" & Environment.NewLine & _
							 "     WHERE dbo.TIERS.TypeTiers Is Null;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "     INSERT INTO dbo.TIERS" & Environment.NewLine & _
							 "     SELECT TypeTiers," & Environment.NewLine & _
							 "            PaysTiers," & Environment.NewLine & _
							 "            NumTiers," & Environment.NewLine & _
							 "            DtDebutActivite," & Environment.NewLine & _
							 "            DtFinActivite," & Environment.NewLine & _
							 "            Civilite," & Environment.NewLine & _
							 "            Nom," & Environment.NewLine & _
							 "            Adresse," & Environment.NewLine & _
							 "            Adresse2," & Environment.NewLine & _
							 "            CPostal," & Environment.NewLine & _
							 "            Commune," & Environment.NewLine & _
							 "            Tel1," & Environment.NewLine & _
							 "            Tel2," & Environment.NewLine & _
							 "            Fax," & Environment.NewLine & _
							 "            Detenteur," & Environment.NewLine & _
							 "            CdBdChab67," & Environment.NewLine & _
							 "            NumCompta," & Environment.NewLine & _
							 "            NumSiren," & Environment.NewLine & _
							 "            CategorieCheptelBovin" & Environment.NewLine & _
							 "     FROM #tmp_EntrepToInsert;" & Environment.NewLine & _
							 Environment.NewLine & _
							 "END")
			' ---------------------------------------------------------------------------------
			EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_AFacturerCompteAnnee" & Environment.NewLine & _
							 "       @IdCompte int," & Environment.NewLine & _
							 "       @RefAnalytique varchar(20)," & Environment.NewLine & _
							 "       @Annee char(2)," & Environment.NewLine & _
							 "       @TypeFacture varchar(1)" & Environment.NewLine & _
							 "AS" & Environment.NewLine & _
							 "BEGIN" & Environment.NewLine & _
							 Environment.NewLine & _
							 "  SELECT dbo.FAC_FACTURE.*" & Environment.NewLine & _
							 "  FROM dbo.FAC_FACTURE" & Environment.NewLine & _
							 "  INNER JOIN dbo.V_FAC_A_FACTURER" & Environment.NewLine & _
							 "        ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_A_FACTURER.IdFacture" & Environment.NewLine & _
							 "  WHERE ((dbo.V_FAC_A_FACTURER.IdCompte=@IdCompte)" & Environment.NewLine & _
							 "     AND (dbo.V_FAC_A_FACTURER.RefComptaAnalytique=@RefAnalytique)" & Environment.NewLine & _
							 "     AND (dbo.V_FAC_A_FACTURER.Annee=@Annee)" & Environment.NewLine & _
							 "     AND (dbo.V_FAC_A_FACTURER.TypeFacture=@TypeFacture)" & Environment.NewLine & _
							 "     AND (dbo.V_FAC_A_FACTURER.DtFinRatt is NULL));" & Environment.NewLine & _
							 Environment.NewLine & _
							 "END")
			' ---------------------------------------------------------------------------------
			EnqueueWithInfo("ALTER VIEW dbo.V_EntrepriseAgricole" & Environment.NewLine & _
							 "AS" & Environment.NewLine & _
							 "  SELECT 4 AS TypeTiers," & Environment.NewLine & _
							 "         'N°' AS PaysTiers," & Environment.NewLine & _
							 "         CONVERT(varchar(8),EntrCa67.Id_Entreprise) AS NumTiers," & Environment.NewLine & _
							 "         EntrCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine & _
							 "         EntrCa67.Nu_Siren AS NumSiren," & Environment.NewLine & _
							 "         EntrCa67.Nu_Detenteur AS Detenteur," & Environment.NewLine & _
							 "         EntrCa67.Type_Entreprise," & Environment.NewLine & _
							 "         EntrCa67.Denomination AS Nom," & Environment.NewLine & _
							 "         EntrCa67.Denomination2," & Environment.NewLine & _
							 "         EntrCa67.Denomination3," & Environment.NewLine & _
							 "         EntrCa67.Raison_Sociale AS Civilite," & Environment.NewLine & _
							 "         EntrCa67.Non_Visible," & Environment.NewLine & _
							 "         EntrCa67.Nu_Compta AS NumCompta," & Environment.NewLine & _
							 "         EntrCa67.Date_Cloture," & Environment.NewLine & _
							 "         EntrCa67.Cessation," & Environment.NewLine & _
							 "         EntrCa67.Id_Critere," & Environment.NewLine & _
							 "         AdrCa67.Adresse_Rue AS Adresse," & Environment.NewLine & _
							 "         AdrCa67.Adresse_Complement AS Adresse2," & Environment.NewLine & _
							 "         AdrCa67.Adresse_Complement2," & Environment.NewLine & _
							 "         AdrCa67.Code_Postal AS CPostal," & Environment.NewLine & _
							 "         AdrCa67.Commune," & Environment.NewLine & _
							 "         AdrCa67.Telephone AS Tel1," & Environment.NewLine & _
							 "         AdrCa67.Telephone2 AS Tel2," & Environment.NewLine & _
							 "         AdrCa67.Telephone3," & Environment.NewLine & _
							 "         AdrCa67.Type_Telephone2," & Environment.NewLine & _
							 "         AdrCa67.Type_Telephone3," & Environment.NewLine & _
							 "         AdrCa67.Telecopie AS Fax," & Environment.NewLine & _
							 "         AdrCa67.Courriel," & Environment.NewLine & _
							 "         PeriodeSite.Debut_Activite AS DtDebutActivite," & Environment.NewLine & _
							 "         PeriodeSite.Fin_Activite AS DtFinActivite," & Environment.NewLine & _
							 "         NULL AS CategorieCheptelBovin" & Environment.NewLine & _
							 "  FROM CA67.dbo.Entreprise_agricole EntrCa67" & Environment.NewLine & _
							 "  INNER JOIN CA67.dbo.Adresse AdrCa67" & Environment.NewLine & _
							 "  ON EntrCa67.Id_Adresse = AdrCa67.Id_Adresse" & Environment.NewLine & _
							 "  INNER JOIN CA67.dbo.Periode_activite PeriodeSite" & Environment.NewLine & _
							 "  ON EntrCa67.Id_Entreprise = PeriodeSite.Id_Entreprise")
			' ---------------------------------------------------------------------------------
			' Rajout d'une vue permettant de récupérer plus facilement les informations
			' qui concernnent un détenteur
			' ---------------------------------------------------------------------------------
			EnqueueWithInfo("CREATE VIEW dbo.V_EDE_DETENTEUR" & Environment.NewLine & _
							"AS" & Environment.NewLine & _
							"SELECT d.PaysDetenteur AS Detenteur_CodePays," & Environment.NewLine & _
							"       d.NumDetenteur AS Detenteur_NumeroBDNI," & Environment.NewLine & _
							"       d.Civil AS Detenteur_Civilite," & Environment.NewLine & _
							"       d.Nom AS Detenteur_Nom," & Environment.NewLine & _
							"       d.Adresse AS Detenteur_Adresse1," & Environment.NewLine & _
							"       d.Adresse2 AS Detenteur_Adresse2," & Environment.NewLine & _
							"       d.CPostal AS Detenteur_CPostal," & Environment.NewLine & _
							"       d.Commune AS Detenteur_Commune," & Environment.NewLine & _
							"       d.Tel1 AS Detenteur_Tel1," & Environment.NewLine & _
							"       d.Tel2 AS Detenteur_Tel2," & Environment.NewLine & _
							"       d.Fax AS Detenteur_Fax," & Environment.NewLine & _
							"       d.Courriel AS Detenteur_Courriel," & Environment.NewLine & _
							"       d.Siren AS Detenteur_Siren," & Environment.NewLine & _
							"       c.PaysCheptel AS Cheptel_CodePays," & Environment.NewLine & _
							"       c.NumCheptel AS Cheptel_Numero," & Environment.NewLine & _
							"       c.DtDebut AS Cheptel_DtDebConduite," & Environment.NewLine & _
							"       c.DtFin AS Cheptel_DtFinConduite," & Environment.NewLine & _
							"       a.Civil AS ChepAdrCourrier_Civilite," & Environment.NewLine & _
							"       a.Nom AS ChepAdrCourrier_Nom," & Environment.NewLine & _
							"       a.Adresse AS ChepAdrCourrier_Adresse1," & Environment.NewLine & _
							"       a.Adresse2 AS ChepAdrCourrier_Adresse2," & Environment.NewLine & _
							"       a.CPostal AS ChepAdrCourrier_CPostal," & Environment.NewLine & _
							"       a.Commune AS ChepAdrCourrier_Commune," & Environment.NewLine & _
							"       a.Tel1 AS ChepAdrCourrier_Tel1," & Environment.NewLine & _
							"       a.Tel2 AS ChepAdrCourrier_Tel2," & Environment.NewLine & _
							"       a.Fax AS ChepAdrCourrier_Fax" & Environment.NewLine & _
							"FROM EDE.belterex.ADR a" & Environment.NewLine & _
							"INNER JOIN EDE.belterex.CONDUITE_CHEPTEL c ON ((a.CpCheptel = c.PaysCheptel) AND (a.Cheptel = c.NumCheptel))" & Environment.NewLine & _
							"INNER JOIN EDE.belterex.DETENTEUR d ON ((c.PaysDetenteur = d.PaysDetenteur) AND (c.NumDetenteur = d.NumDetenteur))")
		End Sub
#End Region

	End Class
End Namespace
