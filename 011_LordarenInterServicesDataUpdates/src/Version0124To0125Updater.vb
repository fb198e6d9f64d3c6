Imports GallaTor

Imports GallaTor.Data

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Moves the schema from version 124 to 125. It widens three address columns and rebuilds the
  ''' enterprise view, the address sync procedure and the third-party reload procedure that depend
  ''' on them.
  ''' </summary>
  Friend NotInheritable Class Version0124To0125Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so the version range and both helper objects are fixed here, and
    ''' FillSqlCommands supplies the statements. The checker is created with New for each updater,
    ''' so the two steps in this file do not share one checker. The worker comes from
    ''' InterServicesDataWorker.NewInstance().
    ''' </summary>
    Public Sub New()
      ' The 124 and 125 given here place this step in the chain; Version0125To0126Updater starts
      ' at 125.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 124, 125)
    End Sub

    ''' <summary>
    ''' The order of these statements matters: the view is dropped, the columns are altered, then
    ''' the view is recreated. The reload procedure reads from the recreated view.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' The view is created WITH SCHEMABINDING, and SQL Server refuses ALTER COLUMN on a column
      ' that a schema-bound view references. So the view has to be dropped before the three ALTER
      ' statements below and created again after them, with the same definition and the same
      ' binding.
      MyBase.EnqueueDropView("octave.V_ENTERPRISE_As_Tiers", True)

      ' Destinataire1 is widened to 38 characters, the same size as the @EntDestinataire1
      ' parameter of octave.sp_Sync_ENTERPRISE_ADRESSE below.
      MyBase.Enqueue("ALTER TABLE octave.ENTERPRISE_ADRESSE ALTER COLUMN EntDestinataire1 varchar(38);")
      ' EntPays becomes varchar(38), the same size as the @EntPays parameter of the sync
      ' procedure.
      MyBase.Enqueue("ALTER TABLE octave.ENTERPRISE_ADRESSE ALTER COLUMN EntPays varchar(38);")
      ' EntPaysLibelle becomes varchar(38) and is exposed by the view as Pays. The sync procedure
      ' declares @EntPaysLibelle as varchar(38) too, so a longer label is cut to 38 characters
      ' rather than failing the insert or update.
      MyBase.Enqueue("ALTER TABLE octave.ENTERPRISE_ADRESSE ALTER COLUMN EntPaysLibelle varchar(38);")

      ' Only address rows with TypeAdresse = 1 are joined, so an enterprise that has no such
      ' address row does not appear in this view. dbo.sp_Reload_TIERS then never copies it into
      ' dbo.TIERS. Schema binding requires the two-part names and the explicit column list used
      ' here. A later change to the referenced columns of ENTERPRISE or ENTERPRISE_ADRESSE must
      ' again drop and recreate the view. TypeTiers is 2 for enterprises, while the herd rows in
      ' the reload use 1. CategorieCheptelBovin is NULL here because only herd rows carry a
      ' category.
      MyBase.EnqueueWithInfo("CREATE VIEW octave.V_ENTERPRISE_As_Tiers" + Environment.NewLine +
                             "WITH SCHEMABINDING" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "  SELECT 2 AS TypeTiers," + Environment.NewLine +
                             "     	 e.EntId AS ExternalTableId," + Environment.NewLine +
                             "         e.EntCodeId AS NumeroTiers," + Environment.NewLine +
                             "         e.EntCodeId AS CodeOctave," + Environment.NewLine +
                             "         e.EntSiren AS Siren," + Environment.NewLine +
                             "         e.EntNumagrin AS Numagrin," + Environment.NewLine +
                             "         e.EntNumDet AS NumDetenteur," + Environment.NewLine +
                             "         e.EntCleRDO," + Environment.NewLine +
                             "         e.EntCodeInt," + Environment.NewLine +
                             "         e.EntPhone AS Tel1," + Environment.NewLine +
                             "         e.EntFax AS Fax," + Environment.NewLine +
                             "         e.EntMobPrinc AS Tel2," + Environment.NewLine +
                             "         e.EntAdrMailPrinc AS Mail," + Environment.NewLine +
                             "         e.EntCorpName AS Denomination," + Environment.NewLine +
                             "         e.EntShortCorpName AS DenominationCourte," + Environment.NewLine +
                             "         adr.EntDestinataire1 AS Destinataire1," + Environment.NewLine +
                             "         adr.EntDestinataire2 AS Destinataire2," + Environment.NewLine +
                             "         adr.EntCpltAdr AS ComplAdresse," + Environment.NewLine +
                             "         adr.Adresse AS AdresseVoie," + Environment.NewLine +
                             "         adr.EntDistSpec AS DistribSpeciale," + Environment.NewLine +
                             "         adr.EntCP AS CPostal," + Environment.NewLine +
                             "         adr.Commune AS Commune," + Environment.NewLine +
                             "         adr.EntPaysLibelle AS Pays," + Environment.NewLine +
                             "         e.EntFormeJur," + Environment.NewLine +
                             "         e.EntFormeJurLibelle," + Environment.NewLine +
                             "         e.EntDateCreaEnt AS DtDebActivite," + Environment.NewLine +
                             "         e.EntDateCessJur," + Environment.NewLine +
                             "         e.EntDateCessEco," + Environment.NewLine +
                             "         e.DateCessation AS DtFinActivite," + Environment.NewLine +
                             "         NULL AS CategorieCheptelBovin," + Environment.NewLine +
                             "         e.EntStatFiche," + Environment.NewLine +
                             "         e.EntStatFicheLibelle," + Environment.NewLine +
                             "         e.Actif," + Environment.NewLine +
                             "         e.EntCrDt," + Environment.NewLine +
                             "         e.EntCreId," + Environment.NewLine +
                             "         e.EntUpD," + Environment.NewLine +
                             "         e.EntModId" + Environment.NewLine +
                             "  FROM octave.ENTERPRISE e" + Environment.NewLine +
                             "  INNER JOIN octave.ENTERPRISE_ADRESSE adr" + Environment.NewLine +
                             "  ON ((e.EntId=adr.EntId) AND (adr.TypeAdresse=1)) --On prend l'adresse juridique")

      ' This procedure upserts one address per (EntId, TypeAdresse). If no row exists for that
      ' pair it inserts one; otherwise it overwrites every column of the existing row. ALTER
      ' PROCEDURE keeps the procedure's existing permissions, unlike a drop and create. @Adresse
      ' joins the street parts with single spaces but trims only the ends of the result. For
      ' example, '12', NULL, 'RUE', 'DES LILAS' gives '12  RUE DES LILAS' with two spaces, and all
      ' four parts NULL gives ''. The parts can total more than 100 characters, and assigning a
      ' longer value to the varchar(100) variable silently cuts it to 100. @Commune takes the
      ' foreign commune name when @EntCommune is NULL and the commune label otherwise, followed by
      ' the cedex label; with every part NULL it is ''.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_ENTERPRISE_ADRESSE" + Environment.NewLine +
                             "  	@EntId varchar(16)," + Environment.NewLine +
                             "  	@TypeAdresse int," + Environment.NewLine +
                             "  	@EntDestinataire1 varchar(38)," + Environment.NewLine +
                             "  	@EntDestinataire2 varchar(38)," + Environment.NewLine +
                             "  	@EntCpltAdr varchar(38)," + Environment.NewLine +
                             "  	@EntNumVoie varchar(25)," + Environment.NewLine +
                             "  	@EntRep varchar(16)," + Environment.NewLine +
                             "  	@EntRepLibelle varchar(250)," + Environment.NewLine +
                             "  	@EntTypeVoie varchar(16)," + Environment.NewLine +
                             "  	@EntTypeVoieLibelle varchar(250)," + Environment.NewLine +
                             "  	@EntIntituleVoie varchar(38)," + Environment.NewLine +
                             "  	@EntDistSpec varchar(38)," + Environment.NewLine +
                             "  	@EntCodeDepartement varchar(3)," + Environment.NewLine +
                             "  	@EntCP varchar(10)," + Environment.NewLine +
                             "  	@EntCommuneEtrangere varchar(255)," + Environment.NewLine +
                             "  	@EntCommune varchar(16)," + Environment.NewLine +
                             "  	@EntCommuneLibelle varchar(250)," + Environment.NewLine +
                             "  	@EntInsee varchar(5)," + Environment.NewLine +
                             "  	@EntPays varchar(38)," + Environment.NewLine +
                             "  	@EntPaysLibelle varchar(38)," + Environment.NewLine +
                             "  	@EntCedex varchar(20)," + Environment.NewLine +
                             "  	@EntCodeCedex varchar(16)," + Environment.NewLine +
                             "  	@EntCodeCedexLibelle varchar(250)" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "	DECLARE @Adresse varchar(100);" + Environment.NewLine +
                             "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@EntNumVoie,'') + ' ' + ISNULL(@EntRepLibelle,'')) + ' ' + ISNULL(@EntTypeVoieLibelle,'')) + ' ' + ISNULL(@EntIntituleVoie,'')));" + Environment.NewLine +
                             Environment.NewLine +
                             "    DECLARE @Commune varchar(100);" + Environment.NewLine +
                             "	IF (@EntCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneEtrangere,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" + Environment.NewLine +
                             "	IF (@EntCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneLibelle,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" + Environment.NewLine +
                             Environment.NewLine +
                             "	IF ((SELECT COUNT(*) FROM octave.ENTERPRISE_ADRESSE WHERE ((EntId=@entid) AND (TypeAdresse=@TypeAdresse))) = 0)" + Environment.NewLine +
                             "    	INSERT INTO octave.ENTERPRISE_ADRESSE" + Environment.NewLine +
                             "    	(EntId," + Environment.NewLine +
                             "    	 TypeAdresse," + Environment.NewLine +
                             "    	 EntDestinataire1," + Environment.NewLine +
                             "    	 EntDestinataire2," + Environment.NewLine +
                             "    	 EntCpltAdr," + Environment.NewLine +
                             "    	 EntNumVoie," + Environment.NewLine +
                             "    	 EntRep," + Environment.NewLine +
                             "    	 EntRepLibelle," + Environment.NewLine +
                             "    	 EntTypeVoie," + Environment.NewLine +
                             "    	 EntTypeVoieLibelle," + Environment.NewLine +
                             "    	 EntIntituleVoie," + Environment.NewLine +
                             "    	 EntDistSpec," + Environment.NewLine +
                             "    	 EntCodeDepartement," + Environment.NewLine +
                             "    	 EntCP," + Environment.NewLine +
                             "    	 EntCommuneEtrangere," + Environment.NewLine +
                             "    	 EntCommune," + Environment.NewLine +
                             "    	 EntCommuneLibelle," + Environment.NewLine +
                             "    	 EntInsee," + Environment.NewLine +
                             "    	 EntPays," + Environment.NewLine +
                             "    	 EntPaysLibelle," + Environment.NewLine +
                             "    	 EntCedex," + Environment.NewLine +
                             "    	 EntCodeCedex," + Environment.NewLine +
                             "    	 EntCodeCedexLibelle," + Environment.NewLine +
                             "    	 Adresse," + Environment.NewLine +
                             "    	 Commune)" + Environment.NewLine +
                             "    	VALUES" + Environment.NewLine +
                             "    	(@EntId," + Environment.NewLine +
                             "    	 @TypeAdresse," + Environment.NewLine +
                             "    	 @EntDestinataire1," + Environment.NewLine +
                             "    	 @EntDestinataire2," + Environment.NewLine +
                             "    	 @EntCpltAdr," + Environment.NewLine +
                             "    	 @EntNumVoie," + Environment.NewLine +
                             "    	 @EntRep," + Environment.NewLine +
                             "    	 @EntRepLibelle," + Environment.NewLine +
                             "    	 @EntTypeVoie," + Environment.NewLine +
                             "    	 @EntTypeVoieLibelle," + Environment.NewLine +
                             "    	 @EntIntituleVoie," + Environment.NewLine +
                             "    	 @EntDistSpec," + Environment.NewLine +
                             "    	 @EntCodeDepartement," + Environment.NewLine +
                             "    	 @EntCP," + Environment.NewLine +
                             "    	 @EntCommuneEtrangere," + Environment.NewLine +
                             "    	 @EntCommune," + Environment.NewLine +
                             "    	 @EntCommuneLibelle," + Environment.NewLine +
                             "    	 @EntInsee," + Environment.NewLine +
                             "    	 @EntPays," + Environment.NewLine +
                             "    	 @EntPaysLibelle," + Environment.NewLine +
                             "    	 @EntCedex," + Environment.NewLine +
                             "    	 @EntCodeCedex," + Environment.NewLine +
                             "    	 @EntCodeCedexLibelle," + Environment.NewLine +
                             "    	 @Adresse," + Environment.NewLine +
                             "    	 @Commune);" + Environment.NewLine +
                             "    ELSE" + Environment.NewLine +
                             "    	UPDATE octave.ENTERPRISE_ADRESSE" + Environment.NewLine +
                             "        SET EntId=@EntId," + Environment.NewLine +
                             "    	 	TypeAdresse=@TypeAdresse," + Environment.NewLine +
                             "    	 	EntDestinataire1=@EntDestinataire1," + Environment.NewLine +
                             "    	 	EntDestinataire2=@EntDestinataire2," + Environment.NewLine +
                             "    	 	EntCpltAdr=@EntCpltAdr," + Environment.NewLine +
                             "    	 	EntNumVoie=@EntNumVoie," + Environment.NewLine +
                             "    	 	EntRep=@EntRep," + Environment.NewLine +
                             "    	 	EntRepLibelle=@EntRepLibelle," + Environment.NewLine +
                             "    	 	EntTypeVoie=@EntTypeVoie," + Environment.NewLine +
                             "    	 	EntTypeVoieLibelle=@EntTypeVoieLibelle," + Environment.NewLine +
                             "    	 	EntIntituleVoie=@EntIntituleVoie," + Environment.NewLine +
                             "    	 	EntDistSpec=@EntDistSpec," + Environment.NewLine +
                             "    	 	EntCodeDepartement=@EntCodeDepartement," + Environment.NewLine +
                             "    	 	EntCP=@EntCP," + Environment.NewLine +
                             "    	 	EntCommuneEtrangere=@EntCommuneEtrangere," + Environment.NewLine +
                             "    	 	EntCommune=@EntCommune," + Environment.NewLine +
                             "    		EntCommuneLibelle=@EntCommuneLibelle," + Environment.NewLine +
                             "    	 	EntInsee=@EntInsee," + Environment.NewLine +
                             "    	 	EntPays=@EntPays," + Environment.NewLine +
                             "    	 	EntPaysLibelle=@EntPaysLibelle," + Environment.NewLine +
                             "    	 	EntCedex=@EntCedex," + Environment.NewLine +
                             "    	 	EntCodeCedex=@EntCodeCedex," + Environment.NewLine +
                             "    	 	EntCodeCedexLibelle=@EntCodeCedexLibelle," + Environment.NewLine +
                             "    	 	Adresse=@Adresse," + Environment.NewLine +
                             "    	 	Commune=@Commune" + Environment.NewLine +
                             "        WHERE ((EntId=@entid) AND (TypeAdresse=@TypeAdresse));" + Environment.NewLine +
                             Environment.NewLine +
                             "END")

      ' Rebuilds dbo.TIERS on each call. After TRUNCATE, herd rows go in first, then view rows
      ' whose NumeroTiers matches no herd row's CodeOctave. For example, a herd whose Detenteur
      ' equals an enterprise's EntNumDet takes that EntCodeId as CodeOctave, so that enterprise is
      ' skipped. A herd needs DETENTEUR and CHS rows to appear, and with no matching enterprise
      ' its ExternalTableId and CodeOctave are NULL. Neither insert lists columns, so the select
      ' order must follow the dbo.TIERS column order. Enterprises without a start date get a fixed
      ' default, and those with NULL CPostal, Destinataire1 or Pays are dropped. Blank
      ' NumDetenteur, Siren, Numagrin and category values become NULL.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_Reload_TIERS" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Desactivation du comptage */" + Environment.NewLine +
                             "     SET NOCOUNT ON;" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Effacement complet de la table dbo.TIERS */" + Environment.NewLine +
                             "     TRUNCATE TABLE dbo.TIERS;" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Remplissage de la table avec les Cheptels issus de la base EDE */" + Environment.NewLine +
                             "     INSERT INTO dbo.TIERS" + Environment.NewLine +
                             "     SELECT 1 AS TypeTiers," + Environment.NewLine +
                             "     		DetEde.Cheptel AS NumeroTiers," + Environment.NewLine +
                             "            OctaveEnt.EntId AS ExternalTableId," + Environment.NewLine +
                             "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Denomination," + Environment.NewLine +
                             "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS DenominationCourte," + Environment.NewLine +
                             "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Destinataire1," + Environment.NewLine +
                             "            NULL AS Destinataire2," + Environment.NewLine +
                             "            NULL AS ComplAdresse," + Environment.NewLine +
                             "            DetEde.Adresse AS AdresseVoie," + Environment.NewLine +
                             "            DetEde.Adresse2 AS DistribSpeciale," + Environment.NewLine +
                             "            DetEde.CPostal AS CPostal," + Environment.NewLine +
                             "            DetEde.Commune AS Commune," + Environment.NewLine +
                             "            'FRANCE' AS Pays," + Environment.NewLine +
                             "            DetEde.Tel1 AS Tel1," + Environment.NewLine +
                             "            DetEde.Tel2 AS Tel2," + Environment.NewLine +
                             "            DetEde.Fax AS Fax," + Environment.NewLine +
                             "            Det.Courriel AS Mail," + Environment.NewLine +
                             "            Det.NumDetenteur AS NumDetenteur," + Environment.NewLine +
                             "            OctaveEnt.EntCodeId AS CodeOctave," + Environment.NewLine +
                             "            Det.Siren AS Siren," + Environment.NewLine +
                             "            NULL AS Numagrin," + Environment.NewLine +
                             "            DetEde.TDDebut AS DtDebActivite," + Environment.NewLine +
                             "            DetEde.TDFin AS DtFinActivite," + Environment.NewLine +
                             "            InfoCheptelEde.Categorie AS CategorieCheptelBovin" + Environment.NewLine +
                             "     FROM EDE.belterex.PCO DetEde" + Environment.NewLine +
                             "     INNER JOIN EDE.belterex.DETENTEUR Det ON DetEde.Detenteur = det.NumDetenteur" + Environment.NewLine +
                             "     INNER JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel" + Environment.NewLine +
                             "     LEFT JOIN octave.ENTERPRISE OctaveEnt ON DetEde.Detenteur = OctaveEnt.EntNumDet;" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Remplissage de la table avec les enregistrements de 'octave.ENTERPRISE' non utilisé par des lignes déjà exisantes dans dbo.TIERS */" + Environment.NewLine +
                             "     SELECT ent.*" + Environment.NewLine +
                             "     INTO #tmp_EntrepToInsert" + Environment.NewLine +
                             "     FROM dbo.TIERS ti" + Environment.NewLine +
                             "     RIGHT JOIN octave.V_ENTERPRISE_As_Tiers ent" + Environment.NewLine +
                             "     ON ti.CodeOctave = ent.NumeroTiers" + Environment.NewLine +
                             "     WHERE ti.TypeTiers Is Null;" + Environment.NewLine +
                             Environment.NewLine +
                             "     UPDATE #tmp_EntrepToInsert" + Environment.NewLine +
                             "     SET DtDebActivite='01/01/1950'" + Environment.NewLine +
                             "     WHERE DtDebActivite Is Null" + Environment.NewLine +
                             Environment.NewLine +
                             "     INSERT INTO dbo.TIERS" + Environment.NewLine +
                             "     SELECT TypeTiers," + Environment.NewLine +
                             "     		NumeroTiers," + Environment.NewLine +
                             "            ExternalTableId," + Environment.NewLine +
                             "            Denomination," + Environment.NewLine +
                             "            DenominationCourte," + Environment.NewLine +
                             "            Destinataire1," + Environment.NewLine +
                             "            Destinataire2," + Environment.NewLine +
                             "            ComplAdresse," + Environment.NewLine +
                             "            AdresseVoie," + Environment.NewLine +
                             "            DistribSpeciale," + Environment.NewLine +
                             "            CPostal," + Environment.NewLine +
                             "            Commune," + Environment.NewLine +
                             "            Pays," + Environment.NewLine +
                             "            Tel1," + Environment.NewLine +
                             "            Tel2," + Environment.NewLine +
                             "            Fax," + Environment.NewLine +
                             "            Mail," + Environment.NewLine +
                             "            NumDetenteur," + Environment.NewLine +
                             "            CodeOctave," + Environment.NewLine +
                             "            Siren," + Environment.NewLine +
                             "            Numagrin," + Environment.NewLine +
                             "            DtDebActivite," + Environment.NewLine +
                             "            DtFinActivite," + Environment.NewLine +
                             "            CategorieCheptelBovin" + Environment.NewLine +
                             "     FROM #tmp_EntrepToInsert" + Environment.NewLine +
                             "     WHERE ((CPostal IS NOT NULL)" + Environment.NewLine +
                             "        AND (Destinataire1 IS NOT NULL)" + Environment.NewLine +
                             "        AND (Pays IS NOT NULL));" + Environment.NewLine +
                             Environment.NewLine +
                             "     UPDATE dbo.TIERS" + Environment.NewLine +
                             "     SET NumDetenteur=NULL" + Environment.NewLine +
                             "     WHERE RTRIM(NumDetenteur)=''" + Environment.NewLine +
                             Environment.NewLine +
                             "     UPDATE dbo.TIERS" + Environment.NewLine +
                             "     SET Siren=NULL" + Environment.NewLine +
                             "     WHERE RTRIM(Siren)=''" + Environment.NewLine +
                             Environment.NewLine +
                             "     UPDATE dbo.TIERS" + Environment.NewLine +
                             "     SET Numagrin=NULL" + Environment.NewLine +
                             "     WHERE RTRIM(Numagrin)=''" + Environment.NewLine +
                             Environment.NewLine +
                             "     UPDATE dbo.TIERS" + Environment.NewLine +
                             "     SET CategorieCheptelBovin=NULL" + Environment.NewLine +
                             "     WHERE RTRIM(CategorieCheptelBovin)=''" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Activation du comptage */" + Environment.NewLine +
                             "     SET NOCOUNT OFF;" + Environment.NewLine +
                             Environment.NewLine +
                             "END")
    End Sub

  End Class

  ''' <summary>
  ''' Moves the schema from version 125 to 126. It adds muse.MS_PRI with an insert procedure and a
  ''' lookup by primary key.
  ''' </summary>
  Friend NotInheritable Class Version0125To0126Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Like the earlier step, it takes no arguments and builds its own InterServicesDataChecker
    ''' with New, while the worker again comes from InterServicesDataWorker.NewInstance().
    ''' FillSqlCommands uses CREATE, not ALTER, for the table and both procedures. So this step
    ''' expects muse.MS_PRI and the two procedures to be absent when it starts at 125. It also
    ''' expects the muse schema to exist already, since nothing here creates it.
    ''' </summary>
    Public Sub New()
      ' Starts at 125, the version Version0124To0125Updater ends at.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 125, 126)
    End Sub

    ''' <summary>
    ''' The table must be created before the two procedures that reference it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' The key is (CdComptabilite, COETAB, COPROD). Every column uses French_CI_AS, so key values
      ' that differ only by letter case count as the same key. IGNORE_DUP_KEY = OFF makes a
      ' duplicate key raise an error rather than being dropped silently. All columns are NOT NULL,
      ' so each one must be supplied on insert.
      MyBase.EnqueueWithInfo("CREATE TABLE muse.MS_PRI (" + Environment.NewLine +
                             "  CdComptabilite varchar(3) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COETAB varchar(5) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COPROD varchar(15) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COCOMP varchar(2) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  ORINTE varchar(5) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COINTE varchar(15) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  SEINTE varchar(5) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  OREXTE varchar(5) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COEXTE varchar(15) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  SEEXTE varchar(5) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COGEIN varchar(10) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  COGEEX varchar(10) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  CONSTRAINT MS_PRI_pk PRIMARY KEY CLUSTERED (CdComptabilite, COETAB, COPROD)" + Environment.NewLine +
                             "    WITH (" + Environment.NewLine +
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                             ")" + Environment.NewLine +
                             "ON [PRIMARY]")

      ' This procedure only inserts. Calling it a second time with an existing (CdComptabilite,
      ' COETAB, COPROD) fails on MS_PRI_pk instead of updating the row.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_PRI" + Environment.NewLine +
                             "    @CdComptabilite varchar(3)," + Environment.NewLine +
                             "    @COETAB varchar(5)," + Environment.NewLine +
                             "    @COPROD varchar(15)," + Environment.NewLine +
                             "    @COCOMP varchar(2)," + Environment.NewLine +
                             "    @ORINTE varchar(5)," + Environment.NewLine +
                             "    @COINTE varchar(15)," + Environment.NewLine +
                             "    @SEINTE varchar(5)," + Environment.NewLine +
                             "    @OREXTE varchar(5)," + Environment.NewLine +
                             "    @COEXTE varchar(15)," + Environment.NewLine +
                             "    @SEEXTE varchar(5)," + Environment.NewLine +
                             "    @COGEIN varchar(10)," + Environment.NewLine +
                             "    @COGEEX varchar(10)" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             "	INSERT INTO muse.MS_PRI" + Environment.NewLine +
                             "    	(CdComptabilite," + Environment.NewLine +
                             "         COETAB," + Environment.NewLine +
                             "         COPROD," + Environment.NewLine +
                             "         COCOMP," + Environment.NewLine +
                             "         ORINTE," + Environment.NewLine +
                             "         COINTE," + Environment.NewLine +
                             "         SEINTE," + Environment.NewLine +
                             "         OREXTE," + Environment.NewLine +
                             "         COEXTE," + Environment.NewLine +
                             "         SEEXTE," + Environment.NewLine +
                             "         COGEIN," + Environment.NewLine +
                             "         COGEEX)" + Environment.NewLine +
                             "	VALUES" + Environment.NewLine +
                             "    	(@CdComptabilite," + Environment.NewLine +
                             "         @COETAB," + Environment.NewLine +
                             "         @COPROD," + Environment.NewLine +
                             "         @COCOMP," + Environment.NewLine +
                             "         @ORINTE," + Environment.NewLine +
                             "         @COINTE," + Environment.NewLine +
                             "         @SEINTE," + Environment.NewLine +
                             "         @OREXTE," + Environment.NewLine +
                             "         @COEXTE," + Environment.NewLine +
                             "         @SEEXTE," + Environment.NewLine +
                             "         @COGEIN," + Environment.NewLine +
                             "         @COGEEX);" + Environment.NewLine +
                             Environment.NewLine +
                             "END")

      ' The WHERE clause covers the whole primary key, so this returns one row or none. SELECT *
      ' returns the columns in table order, so a column added to MS_PRI also appears in this
      ' result.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_PRI_Pk" + Environment.NewLine +
                             "       @CdComptabilite varchar(3)," + Environment.NewLine +
                             "       @COETAB varchar(5)," + Environment.NewLine +
                             "       @COPROD varchar(15)" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             "     SELECT * FROM muse.MS_PRI" + Environment.NewLine +
                             "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD));" + Environment.NewLine +
                             "END")
    End Sub
  End Class
End Namespace
