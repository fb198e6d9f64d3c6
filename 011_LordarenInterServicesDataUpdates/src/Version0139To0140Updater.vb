' Moves the octave schema of a SQL Server database from the pair 139 to 140 by handing a fixed
' series of SQL statements to the BaseSqlServerUpdater base class. FillSqlCommands runs six
' private builders in turn. The first removes the HISTORY table. The second creates one shared
' ADRESSE table keyed by parent id, table type and address type. The next three empty ENTERPRISE,
' LOCATION and LIEUGEOGRAPHIQUE, repoint their address procedures at ADRESSE and drop the old
' per-entity address tables, and the last adds the Prel*R44 columns to ENTERPRISE. The builders
' share no state beyond what the base class collects, but their order matters because later
' statements reference objects that earlier ones create.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Friend and NotInheritable, so it is used only inside this assembly and cannot be specialised; it
''' declares no fields, and all of its work goes through the protected members it inherits from
''' BaseSqlServerUpdater.
''' </summary>
Friend NotInheritable Class Version0139To0140Updater
  Inherits BaseSqlServerUpdater

  ''' <summary>
  ''' Takes no arguments, so whatever builds updaters can create this one without knowing its
  ''' dependencies; it supplies them itself in the base constructor call.
  ''' </summary>
  Public Sub New()
    ' Each instance gets a fresh worker from InterServicesDataWorker.NewInstance and its own new
    ' InterServicesDataChecker, then passes 139 and 140, the same pair that appears in the class
    ' name; changing either number without renaming the class would make the two disagree.
    MyBase.New(InterServicesDataWorker.NewInstance(),
               New InterServicesDataChecker(),
               139,
               140)
  End Sub

  ''' <summary>
  ''' Overrides the base member that collects this update's statements. Each helper below queues its
  ''' own statements directly, so the order of these six calls is the order in which the SQL is
  ''' handed to the base class. That order carries real dependencies: ADRESSE must exist before the
  ''' schema-bound view that joins it is altered, and the new ENTERPRISE columns must exist before
  ''' sp_Sync_ENTERPRISE names them.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    ' No statement queued later in this class references HISTORY or its procedure, so this step
    ' does not depend on anything below it.
    Remove_HISTORY()
    ' Must run before the three Remove_*_ADRESSE calls: V_ENTERPRISE_As_Tiers is altered WITH
    ' SCHEMABINDING and needs octave.ADRESSE to exist at that moment, and the altered sync
    ' procedures write into ADRESSE from their first call.
    Create_ADRESSE()
    ' Repoints the enterprise view and the enterprise address procedure at ADRESSE with TypeTable
    ' 1, and only then drops the old ENTERPRISE_ADRESSE table and its lookup procedure.
    Remove_ENTERPRISE_ADRESSE()
    ' Same pattern as the enterprise step, with TypeTable 2 in every ADRESSE key that the location
    ' procedure reads or writes.
    Remove_LOCATION_ADRESSE()
    ' Same pattern again with TypeTable 3. The values 1, 2 and 3 keep parents of different kinds
    ' apart in the shared key: an enterprise and a location that both have id 'A1' and TypeAdresse
    ' 1 get the keys ('A1',1,1) and ('A1',2,1), so they never collide.
    Remove_LIEUGEOGRAPHIQUE_ADRESSE()
    ' Runs after Remove_ENTERPRISE_ADRESSE, which has already truncated octave.ENTERPRISE, so the
    ' six new columns are added to a table with no rows and no existing row needs a value for
    ' them.
    Add_Prelevement_ENTERPRISE()

  End Sub

  '----------------------------------------------------------------

  Private Sub Remove_HISTORY()
    ' TRUNCATE TABLE needs octave.HISTORY to exist and raises an error if a foreign key references
    ' the table; it removes all rows by deallocating pages rather than deleting row by row.
    Enqueue("TRUNCATE TABLE octave.HISTORY;")
    ' The sync procedure goes with its table, so no procedure is left that names HISTORY; every
    ' drop queued in this class passes True as its second argument.
    EnqueueDropProcedure("octave.sp_Sync_HISTORY", True)
    EnqueueDropTable("octave.HISTORY", True)
    ' Removes the octave.SUIVI_MAJ row or rows whose TableName is the bare name 'HISTORY'; the
    ' match is on that literal without a schema prefix, the same form used for ENTERPRISE,
    ' LOCATION and LIEUGEOGRAPHIQUE below.
    Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='HISTORY';")
  End Sub

  ''' <summary>
  ''' Builds the shared address table and its key lookup. Both objects are dropped first, so on a
  ''' database that already holds ADRESSE this step replaces it with an empty table and its rows are
  ''' lost; nothing here copies address data across.
  ''' </summary>
  Private Sub Create_ADRESSE()

    ' Dropped before the CREATE PROCEDURE below, which would otherwise fail because a procedure
    ' with that name already exists.
    EnqueueDropProcedure("octave.sp_get_ADRESSE_pk", True)
    ' CREATE TABLE fails when the table already exists, so the drop must come first; if a
    ' schema-bound view still referenced ADRESSE at this point, SQL Server would refuse the drop.
    EnqueueDropTable("octave.ADRESSE", True)

    ' Only the three key columns are NOT NULL, so a row can hold nothing but its key. The
    ' clustered key is (OctParentId, TypeTable, TypeAdresse) with IGNORE_DUP_KEY OFF, so a second
    ' insert with the same three values raises an error and the whole INSERT fails instead of
    ' skipping the row. French_CI_AS compares text ignoring case but not accents, so 'ab12' and
    ' 'AB12' count as the same OctParentId. Column widths match the parameters of the three sync
    ' procedures; for example, OctNumVoie and each @*NumVoie are varchar(25). Adresse and Commune
    ' hold the values those procedures compute.
    EnqueueWithInfo("CREATE TABLE octave.ADRESSE (" + Environment.NewLine +
                    "  OctParentId varchar(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                    "  TypeTable int NOT NULL," + Environment.NewLine +
                    "  TypeAdresse int NOT NULL," + Environment.NewLine +
                    "  OctDestinataire1 varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctDestinataire2 varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCpltAdr varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctNumVoie varchar(25) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctRep varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctRepLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctTypeVoie varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctTypeVoieLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctIntituleVoie varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctDistSpec varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCodeDepartement varchar(3) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCP varchar(10) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCommuneEtrangere varchar(255) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCommune varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCommuneLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctInsee varchar(5) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctPays varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctPaysLibelle varchar(38) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCedex varchar(20) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCodeCedex varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctCodeCedexLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  OctAncienCodeInsee varchar(13) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  Adresse varchar(100) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  Commune varchar(100) COLLATE French_CI_AS NULL," + Environment.NewLine +
                    "  CONSTRAINT ADRESSE_pk PRIMARY KEY CLUSTERED (OctParentId, TypeTable, TypeAdresse)" + Environment.NewLine +
                    "    WITH (" + Environment.NewLine +
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                    ")" + Environment.NewLine +
                    "ON [PRIMARY]")

    ' Filters on all three key columns, so it returns zero or one row. SELECT * makes its result
    ' follow any column later added to ADRESSE. CREATE PROCEDURE must be the only statement in its
    ' batch, which is why it is queued as its own command instead of being appended to the CREATE
    ' TABLE text.
    EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_ADRESSE_pk" + Environment.NewLine +
                    "       @OctParentId varchar(16)," + Environment.NewLine +
                    "       @TypeTable int," + Environment.NewLine +
                    "       @TypeAdresse int" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "BEGIN" + Environment.NewLine +
                    "     SELECT * FROM octave.ADRESSE" + Environment.NewLine +
                    "     WHERE ((OctParentId=@OctParentId) AND (TypeTable=@TypeTable) AND (TypeAdresse=@TypeAdresse));" + Environment.NewLine +
                    "END")

  End Sub

  ''' <summary>
  ''' Empties the enterprise data, points the tiers view and the enterprise address procedure at
  ''' ADRESSE, and then drops the old address table with its lookup. The alters come before the
  ''' drops because a schema-bound object that still referenced ENTERPRISE_ADRESSE would block its
  ''' drop; after these alters, neither the view nor the procedure shown here names that table.
  ''' </summary>
  Private Sub Remove_ENTERPRISE_ADRESSE()

    ' Both tables must exist, and no foreign key may point at them, or TRUNCATE fails. Once
    ' ENTERPRISE is empty, V_ENTERPRISE_As_Tiers returns no rows until enterprises are written
    ' again, because the view reads only ENTERPRISE joined to ADRESSE.
    Enqueue("TRUNCATE TABLE octave.ENTERPRISE;")
    ' The old address rows are discarded, not copied into ADRESSE, so ADRESSE starts with no rows
    ' under TypeTable 1.
    Enqueue("TRUNCATE TABLE octave.ENTERPRISE_ADRESSE;")
    ' Removes the ENTERPRISE entry from SUIVI_MAJ at the same time as its data, just as
    ' Remove_HISTORY does for HISTORY.
    Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='ENTERPRISE';")

    ' SCHEMABINDING requires the two-part names octave.ENTERPRISE and octave.ADRESSE used here.
    ' Once the view exists, neither table can be dropped and no referenced column can be altered,
    ' so later updates must alter this view first. TypeTiers is 2 and CategorieCheptelBovin is
    ' NULL on every row, and EntCodeId feeds both NumeroTiers and CodeOctave. The INNER JOIN keeps
    ' only enterprises that have an ADRESSE row with TypeTable 1 and TypeAdresse 1, which the
    ' trailing SQL comment calls the legal address. Because that "--" comment ends the string, any
    ' text appended after it without a newline would be commented out.
    EnqueueWithInfo("ALTER VIEW octave.V_ENTERPRISE_As_Tiers" + Environment.NewLine +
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
                    "         adr.OctDestinataire1 AS Destinataire1," + Environment.NewLine +
                    "         adr.OctDestinataire2 AS Destinataire2," + Environment.NewLine +
                    "         adr.OctCpltAdr AS ComplAdresse," + Environment.NewLine +
                    "         adr.Adresse AS AdresseVoie," + Environment.NewLine +
                    "         adr.OctDistSpec AS DistribSpeciale," + Environment.NewLine +
                    "         adr.OctCP AS CPostal," + Environment.NewLine +
                    "         adr.Commune AS Commune," + Environment.NewLine +
                    "         adr.OctPaysLibelle AS Pays," + Environment.NewLine +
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
                    "  INNER JOIN octave.ADRESSE adr" + Environment.NewLine +
                    "  ON ((e.EntId=adr.OctParentId) AND (adr.TypeTable=1) AND (adr.TypeAdresse=1)) --On prend l'adresse juridique")

    ' Upserts one enterprise address under the key (@EntId, 1, @TypeAdresse), and each @EntX value
    ' lands in the matching OctX column. @Adresse joins NumVoie, RepLibelle, TypeVoieLibelle and
    ' IntituleVoie with single spaces, treating NULL as '' and trimming after each join. For
    ' example, '12', NULL, 'RUE', 'DU PORT' gives '12  RUE DU PORT', with two spaces where the
    ' empty part was. Assigning to varchar(100) silently cuts longer results. An existing row has
    ' every non-key column overwritten, including with NULLs.
    EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_ENTERPRISE_ADRESSE" + Environment.NewLine +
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
                    "  	@EntCodeCedexLibelle varchar(250)," + Environment.NewLine +
                    "    @EntAncienCodeInsee varchar(13)" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "BEGIN" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @Adresse varchar(100);" + Environment.NewLine +
                    "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@EntNumVoie,'') + ' ' + ISNULL(@EntRepLibelle,'')) + ' ' + ISNULL(@EntTypeVoieLibelle,'')) + ' ' + ISNULL(@EntIntituleVoie,'')));" + Environment.NewLine + Environment.NewLine +
                    "    DECLARE @Commune varchar(100);" + Environment.NewLine +
                    "	IF (@EntCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneEtrangere,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" + Environment.NewLine +
                    "	IF (@EntCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@EntCommuneLibelle,'') + ' ' + ISNULL(@EntCodeCedexLibelle,'')));" + Environment.NewLine + Environment.NewLine +
                    "	IF ((SELECT COUNT(*) FROM octave.ADRESSE WHERE ((OctParentId=@entid) AND (TypeTable=1) AND (TypeAdresse=@TypeAdresse))) = 0)" + Environment.NewLine +
                    "    	INSERT INTO octave.ADRESSE" + Environment.NewLine +
                    "    	(OctParentId," + Environment.NewLine +
                    "         TypeTable," + Environment.NewLine +
                    "    	 TypeAdresse," + Environment.NewLine +
                    "    	 OctDestinataire1," + Environment.NewLine +
                    "    	 OctDestinataire2," + Environment.NewLine +
                    "    	 OctCpltAdr," + Environment.NewLine +
                    "    	 OctNumVoie," + Environment.NewLine +
                    "    	 OctRep," + Environment.NewLine +
                    "    	 OctRepLibelle," + Environment.NewLine +
                    "    	 OctTypeVoie," + Environment.NewLine +
                    "    	 OctTypeVoieLibelle," + Environment.NewLine +
                    "    	 OctIntituleVoie," + Environment.NewLine +
                    "    	 OctDistSpec," + Environment.NewLine +
                    "    	 OctCodeDepartement," + Environment.NewLine +
                    "    	 OctCP," + Environment.NewLine +
                    "    	 OctCommuneEtrangere," + Environment.NewLine +
                    "    	 OctCommune," + Environment.NewLine +
                    "    	 OctCommuneLibelle," + Environment.NewLine +
                    "    	 OctInsee," + Environment.NewLine +
                    "    	 OctPays," + Environment.NewLine +
                    "    	 OctPaysLibelle," + Environment.NewLine +
                    "    	 OctCedex," + Environment.NewLine +
                    "    	 OctCodeCedex," + Environment.NewLine +
                    "    	 OctCodeCedexLibelle," + Environment.NewLine +
                    "    	 OctAncienCodeInsee," + Environment.NewLine +
                    "         Adresse," + Environment.NewLine +
                    "    	 Commune)" + Environment.NewLine +
                    "    	VALUES" + Environment.NewLine +
                    "    	(@EntId," + Environment.NewLine +
                    "         1," + Environment.NewLine +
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
                    "         @EntAncienCodeInsee," + Environment.NewLine +
                    "    	 @Adresse," + Environment.NewLine +
                    "    	 @Commune);" + Environment.NewLine +
                    "    ELSE" + Environment.NewLine +
                    "    	UPDATE octave.ADRESSE" + Environment.NewLine +
                    "        SET OctDestinataire1=@EntDestinataire1," + Environment.NewLine +
                    "    	 	OctDestinataire2=@EntDestinataire2," + Environment.NewLine +
                    "    	 	OctCpltAdr=@EntCpltAdr," + Environment.NewLine +
                    "    	 	OctNumVoie=@EntNumVoie," + Environment.NewLine +
                    "    	 	OctRep=@EntRep," + Environment.NewLine +
                    "    	 	OctRepLibelle=@EntRepLibelle," + Environment.NewLine +
                    "    	 	OctTypeVoie=@EntTypeVoie," + Environment.NewLine +
                    "    	 	OctTypeVoieLibelle=@EntTypeVoieLibelle," + Environment.NewLine +
                    "    	 	OctIntituleVoie=@EntIntituleVoie," + Environment.NewLine +
                    "    	 	OctDistSpec=@EntDistSpec," + Environment.NewLine +
                    "    	 	OctCodeDepartement=@EntCodeDepartement," + Environment.NewLine +
                    "    	 	OctCP=@EntCP," + Environment.NewLine +
                    "    	 	OctCommuneEtrangere=@EntCommuneEtrangere," + Environment.NewLine +
                    "    	 	OctCommune=@EntCommune," + Environment.NewLine +
                    "    		OctCommuneLibelle=@EntCommuneLibelle," + Environment.NewLine +
                    "    	 	OctInsee=@EntInsee," + Environment.NewLine +
                    "    	 	OctPays=@EntPays," + Environment.NewLine +
                    "    	 	OctPaysLibelle=@EntPaysLibelle," + Environment.NewLine +
                    "    	 	OctCedex=@EntCedex," + Environment.NewLine +
                    "    	 	OctCodeCedex=@EntCodeCedex," + Environment.NewLine +
                    "    	 	OctCodeCedexLibelle=@EntCodeCedexLibelle," + Environment.NewLine +
                    "            OctAncienCodeInsee=@EntAncienCodeInsee," + Environment.NewLine +
                    "    	 	Adresse=@Adresse," + Environment.NewLine +
                    "    	 	Commune=@Commune" + Environment.NewLine +
                    "        WHERE ((OctParentId=@entid) AND (TypeTable=1) AND (TypeAdresse=@TypeAdresse));" + Environment.NewLine + Environment.NewLine +
                    "END")

    ' Dropped only after the view and procedure above have been rewritten to use ADRESSE; the
    ' lookup procedure goes before the table it reads.
    EnqueueDropProcedure("octave.sp_get_ENTERPRISE_ADRESSE_IdType", True)
    ' Its rows were already removed by the truncate at the start of this method, so none of the
    ' old enterprise addresses survive this update.
    EnqueueDropTable("octave.ENTERPRISE_ADRESSE", True)

  End Sub

  ''' <summary>
  ''' Mirrors the enterprise step for locations: it empties LOCATION and LOCATION_ADRESSE, clears
  ''' the LOCATION entry in SUIVI_MAJ, rewrites the location address procedure to use ADRESSE with
  ''' TypeTable 2, and then drops the old table with its lookup. No view is altered here.
  ''' </summary>
  Private Sub Remove_LOCATION_ADRESSE()

    ' Like every TRUNCATE in this class, this fails if the table is missing or is referenced by a
    ' foreign key.
    Enqueue("TRUNCATE TABLE octave.LOCATION;")
    ' The old location addresses are discarded, not moved, so ADRESSE starts with no TypeTable 2
    ' rows.
    Enqueue("TRUNCATE TABLE octave.LOCATION_ADRESSE;")
    ' Only the row keyed by the literal 'LOCATION' is removed; nothing in SUIVI_MAJ is removed for
    ' LOCATION_ADRESSE.
    Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='LOCATION';")

    ' Same upsert as the enterprise version, keyed on (@LocId, 2, @TypeAdresse). Leading empty
    ' parts of @Adresse leave no spaces behind: with NumVoie and RepLibelle NULL, TypeVoieLibelle
    ' 'CHEMIN' and IntituleVoie 'DES PRES', the steps give LTRIM(' ') = '', then 'CHEMIN', then
    ' 'CHEMIN DES PRES'. The literal 2 appears in the COUNT, the VALUES list and the UPDATE
    ' filter; changing only one of them would make inserts and updates target different keys.
    EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_LOCATION_ADRESSE" + Environment.NewLine +
                    "  	@LocId varchar(16)," + Environment.NewLine +
                    "  	@TypeAdresse int," + Environment.NewLine +
                    "  	@LocDestinataire1 varchar(38)," + Environment.NewLine +
                    "  	@LocDestinataire2 varchar(38)," + Environment.NewLine +
                    "  	@LocCpltAdr varchar(38)," + Environment.NewLine +
                    "  	@LocNumVoie varchar(25)," + Environment.NewLine +
                    "  	@LocRep varchar(16)," + Environment.NewLine +
                    "  	@LocRepLibelle varchar(250)," + Environment.NewLine +
                    "  	@LocTypeVoie varchar(16)," + Environment.NewLine +
                    "  	@LocTypeVoieLibelle varchar(250)," + Environment.NewLine +
                    "  	@LocIntituleVoie varchar(38)," + Environment.NewLine +
                    "  	@LocDistSpec varchar(38)," + Environment.NewLine +
                    "  	@LocCodeDepartement varchar(3)," + Environment.NewLine +
                    "  	@LocCP varchar(10)," + Environment.NewLine +
                    "  	@LocCommuneEtrangere varchar(255)," + Environment.NewLine +
                    "  	@LocCommune varchar(16)," + Environment.NewLine +
                    "  	@LocCommuneLibelle varchar(250)," + Environment.NewLine +
                    "  	@LocInsee varchar(5)," + Environment.NewLine +
                    "  	@LocPays varchar(38)," + Environment.NewLine +
                    "  	@LocPaysLibelle varchar(38)," + Environment.NewLine +
                    "  	@LocCedex varchar(20)," + Environment.NewLine +
                    "  	@LocCodeCedex varchar(16)," + Environment.NewLine +
                    "  	@LocCodeCedexLibelle varchar(250)," + Environment.NewLine +
                    "    @LocAncienCodeInsee varchar(13)" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "BEGIN" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @Adresse varchar(100);" + Environment.NewLine +
                    "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@LocNumVoie,'') + ' ' + ISNULL(@LocRepLibelle,'')) + ' ' + ISNULL(@LocTypeVoieLibelle,'')) + ' ' + ISNULL(@LocIntituleVoie,'')));" + Environment.NewLine + Environment.NewLine +
                    "    DECLARE @Commune varchar(100);" + Environment.NewLine +
                    "	IF (@LocCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LocCommuneEtrangere,'') + ' ' + ISNULL(@LocCodeCedexLibelle,'')));" + Environment.NewLine +
                    "	IF (@LocCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LocCommuneLibelle,'') + ' ' + ISNULL(@LocCodeCedexLibelle,'')));" + Environment.NewLine + Environment.NewLine +
                    "	IF ((SELECT COUNT(*) FROM octave.ADRESSE WHERE ((OctParentId=@LocId) AND (TypeTable=2) AND (TypeAdresse=@TypeAdresse))) = 0)" + Environment.NewLine +
                    "    	INSERT INTO octave.ADRESSE" + Environment.NewLine +
                    "    	(OctParentId," + Environment.NewLine +
                    "         TypeTable," + Environment.NewLine +
                    "    	 TypeAdresse," + Environment.NewLine +
                    "    	 OctDestinataire1," + Environment.NewLine +
                    "    	 OctDestinataire2," + Environment.NewLine +
                    "    	 OctCpltAdr," + Environment.NewLine +
                    "    	 OctNumVoie," + Environment.NewLine +
                    "    	 OctRep," + Environment.NewLine +
                    "    	 OctRepLibelle," + Environment.NewLine +
                    "    	 OctTypeVoie," + Environment.NewLine +
                    "    	 OctTypeVoieLibelle," + Environment.NewLine +
                    "    	 OctIntituleVoie," + Environment.NewLine +
                    "    	 OctDistSpec," + Environment.NewLine +
                    "    	 OctCodeDepartement," + Environment.NewLine +
                    "    	 OctCP," + Environment.NewLine +
                    "    	 OctCommuneEtrangere," + Environment.NewLine +
                    "    	 OctCommune," + Environment.NewLine +
                    "    	 OctCommuneLibelle," + Environment.NewLine +
                    "    	 OctInsee," + Environment.NewLine +
                    "    	 OctPays," + Environment.NewLine +
                    "    	 OctPaysLibelle," + Environment.NewLine +
                    "    	 OctCedex," + Environment.NewLine +
                    "    	 OctCodeCedex," + Environment.NewLine +
                    "    	 OctCodeCedexLibelle," + Environment.NewLine +
                    "         OctAncienCodeInsee," + Environment.NewLine +
                    "    	 Adresse," + Environment.NewLine +
                    "    	 Commune)" + Environment.NewLine +
                    "    	VALUES" + Environment.NewLine +
                    "    	(@LocId," + Environment.NewLine +
                    "         2," + Environment.NewLine +
                    "    	 @TypeAdresse," + Environment.NewLine +
                    "    	 @LocDestinataire1," + Environment.NewLine +
                    "    	 @LocDestinataire2," + Environment.NewLine +
                    "    	 @LocCpltAdr," + Environment.NewLine +
                    "    	 @LocNumVoie," + Environment.NewLine +
                    "    	 @LocRep," + Environment.NewLine +
                    "    	 @LocRepLibelle," + Environment.NewLine +
                    "    	 @LocTypeVoie," + Environment.NewLine +
                    "    	 @LocTypeVoieLibelle," + Environment.NewLine +
                    "    	 @LocIntituleVoie," + Environment.NewLine +
                    "    	 @LocDistSpec," + Environment.NewLine +
                    "    	 @LocCodeDepartement," + Environment.NewLine +
                    "    	 @LocCP," + Environment.NewLine +
                    "    	 @LocCommuneEtrangere," + Environment.NewLine +
                    "    	 @LocCommune," + Environment.NewLine +
                    "    	 @LocCommuneLibelle," + Environment.NewLine +
                    "    	 @LocInsee," + Environment.NewLine +
                    "    	 @LocPays," + Environment.NewLine +
                    "    	 @LocPaysLibelle," + Environment.NewLine +
                    "    	 @LocCedex," + Environment.NewLine +
                    "    	 @LocCodeCedex," + Environment.NewLine +
                    "    	 @LocCodeCedexLibelle," + Environment.NewLine +
                    "         @LocAncienCodeInsee," + Environment.NewLine +
                    "    	 @Adresse," + Environment.NewLine +
                    "    	 @Commune);" + Environment.NewLine +
                    "    ELSE" + Environment.NewLine +
                    "    	UPDATE octave.ADRESSE" + Environment.NewLine +
                    "        SET OctDestinataire1=@LocDestinataire1," + Environment.NewLine +
                    "    	 	OctDestinataire2=@LocDestinataire2," + Environment.NewLine +
                    "    	 	OctCpltAdr=@LocCpltAdr," + Environment.NewLine +
                    "    	 	OctNumVoie=@LocNumVoie," + Environment.NewLine +
                    "    	 	OctRep=@LocRep," + Environment.NewLine +
                    "    	 	OctRepLibelle=@LocRepLibelle," + Environment.NewLine +
                    "    	 	OctTypeVoie=@LocTypeVoie," + Environment.NewLine +
                    "    	 	OctTypeVoieLibelle=@LocTypeVoieLibelle," + Environment.NewLine +
                    "    	 	OctIntituleVoie=@LocIntituleVoie," + Environment.NewLine +
                    "    	 	OctDistSpec=@LocDistSpec," + Environment.NewLine +
                    "    	 	OctCodeDepartement=@LocCodeDepartement," + Environment.NewLine +
                    "    	 	OctCP=@LocCP," + Environment.NewLine +
                    "    	 	OctCommuneEtrangere=@LocCommuneEtrangere," + Environment.NewLine +
                    "    	 	OctCommune=@LocCommune," + Environment.NewLine +
                    "    		OctCommuneLibelle=@LocCommuneLibelle," + Environment.NewLine +
                    "    	 	OctInsee=@LocInsee," + Environment.NewLine +
                    "    	 	OctPays=@LocPays," + Environment.NewLine +
                    "    	 	OctPaysLibelle=@LocPaysLibelle," + Environment.NewLine +
                    "    	 	OctCedex=@LocCedex," + Environment.NewLine +
                    "    	 	OctCodeCedex=@LocCodeCedex," + Environment.NewLine +
                    "    	 	OctCodeCedexLibelle=@LocCodeCedexLibelle," + Environment.NewLine +
                    "            OctAncienCodeInsee=@LocAncienCodeInsee," + Environment.NewLine +
                    "    	 	Adresse=@Adresse," + Environment.NewLine +
                    "    	 	Commune=@Commune" + Environment.NewLine +
                    "        WHERE ((OctParentId=@LocId) AND (TypeTable=2) AND (TypeAdresse=@TypeAdresse));" + Environment.NewLine + Environment.NewLine +
                    "END")

    ' Dropped after sp_Sync_LOCATION_ADRESSE stops using LOCATION_ADRESSE, and before the table
    ' itself.
    EnqueueDropProcedure("octave.sp_get_LOCATION_ADRESSE_IdType", True)
    ' Already emptied by the truncate at the top of this method, so the drop removes an empty
    ' table.
    EnqueueDropTable("octave.LOCATION_ADRESSE", True)

  End Sub

  ''' <summary>
  ''' Third use of the same pattern, for LIEUGEOGRAPHIQUE with TypeTable 3: truncate both tables,
  ''' clear its SUIVI_MAJ entry, rewrite the address procedure against ADRESSE, and drop the old
  ''' table and lookup last.
  ''' </summary>
  Private Sub Remove_LIEUGEOGRAPHIQUE_ADRESSE()

    ' Empties the parent table as well as its address table, so neither keeps rows that the new
    ' ADRESSE key could not match.
    Enqueue("TRUNCATE TABLE octave.LIEUGEOGRAPHIQUE;")
    ' Rows are discarded here too, so ADRESSE has no TypeTable 3 rows until the procedure below
    ' writes them.
    Enqueue("TRUNCATE TABLE octave.LIEUGEOGRAPHIQUE_ADRESSE;")
    ' Clears only the 'LIEUGEOGRAPHIQUE' entry in SUIVI_MAJ, as the other two steps do for their
    ' parent tables.
    Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='LIEUGEOGRAPHIQUE';")

    ' Same upsert under (@LgId, 3, @TypeAdresse). @LgCommune alone decides which name @Commune
    ' uses. With @LgCommune NULL, CommuneEtrangere 'GENEVE' and no cedex label, the result is
    ' 'GENEVE ' trimmed to 'GENEVE'. With @LgCommune set but CommuneLibelle and CodeCedexLibelle
    ' NULL, the result is RTRIM(LTRIM(' ')) = '', and any CommuneEtrangere value is ignored. The
    ' two IF branches are complementary, so @Commune is always assigned.
    EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_LIEUGEOGRAPHIQUE_ADRESSE" + Environment.NewLine +
                    "  	@LgId varchar(16)," + Environment.NewLine +
                    "  	@TypeAdresse int," + Environment.NewLine +
                    "  	@LgDestinataire1 varchar(38)," + Environment.NewLine +
                    "  	@LgDestinataire2 varchar(38)," + Environment.NewLine +
                    "  	@LgCpltAdr varchar(38)," + Environment.NewLine +
                    "  	@LgNumVoie varchar(25)," + Environment.NewLine +
                    "  	@LgRep varchar(16)," + Environment.NewLine +
                    "  	@LgRepLibelle varchar(250)," + Environment.NewLine +
                    "  	@LgTypeVoie varchar(16)," + Environment.NewLine +
                    "  	@LgTypeVoieLibelle varchar(250)," + Environment.NewLine +
                    "  	@LgIntituleVoie varchar(38)," + Environment.NewLine +
                    "  	@LgDistSpec varchar(38)," + Environment.NewLine +
                    "  	@LgCodeDepartement varchar(3)," + Environment.NewLine +
                    "  	@LgCP varchar(10)," + Environment.NewLine +
                    "  	@LgCommuneEtrangere varchar(255)," + Environment.NewLine +
                    "  	@LgCommune varchar(16)," + Environment.NewLine +
                    "  	@LgCommuneLibelle varchar(250)," + Environment.NewLine +
                    "  	@LgInsee varchar(5)," + Environment.NewLine +
                    "  	@LgPays varchar(38)," + Environment.NewLine +
                    "  	@LgPaysLibelle varchar(38)," + Environment.NewLine +
                    "  	@LgCedex varchar(20)," + Environment.NewLine +
                    "  	@LgCodeCedex varchar(16)," + Environment.NewLine +
                    "  	@LgCodeCedexLibelle varchar(250)," + Environment.NewLine +
                    "    @LgAncienCodeInsee varchar(13)" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "BEGIN" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @Adresse varchar(100);" + Environment.NewLine +
                    "    SET @Adresse = RTRIM(LTRIM(LTRIM(LTRIM(ISNULL(@LgNumVoie,'') + ' ' + ISNULL(@LgRepLibelle,'')) + ' ' + ISNULL(@LgTypeVoieLibelle,'')) + ' ' + ISNULL(@LgIntituleVoie,'')));" + Environment.NewLine + Environment.NewLine +
                    "    DECLARE @Commune varchar(100);" + Environment.NewLine +
                    "	IF (@LgCommune IS NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LgCommuneEtrangere,'') + ' ' + ISNULL(@LgCodeCedexLibelle,'')));" + Environment.NewLine +
                    "	IF (@LgCommune IS NOT NULL) SET @Commune = RTRIM(LTRIM(ISNULL(@LgCommuneLibelle,'') + ' ' + ISNULL(@LgCodeCedexLibelle,'')));" + Environment.NewLine + Environment.NewLine +
                    "	IF ((SELECT COUNT(*) FROM octave.ADRESSE WHERE ((OctParentId=@LgId) AND (TypeTable=3) AND (TypeAdresse=@TypeAdresse))) = 0)" + Environment.NewLine +
                    "    	INSERT INTO octave.ADRESSE" + Environment.NewLine +
                    "    	(OctParentId," + Environment.NewLine +
                    "         TypeTable," + Environment.NewLine +
                    "    	 TypeAdresse," + Environment.NewLine +
                    "    	 OctDestinataire1," + Environment.NewLine +
                    "    	 OctDestinataire2," + Environment.NewLine +
                    "    	 OctCpltAdr," + Environment.NewLine +
                    "    	 OctNumVoie," + Environment.NewLine +
                    "    	 OctRep," + Environment.NewLine +
                    "    	 OctRepLibelle," + Environment.NewLine +
                    "    	 OctTypeVoie," + Environment.NewLine +
                    "    	 OctTypeVoieLibelle," + Environment.NewLine +
                    "    	 OctIntituleVoie," + Environment.NewLine +
                    "    	 OctDistSpec," + Environment.NewLine +
                    "    	 OctCodeDepartement," + Environment.NewLine +
                    "    	 OctCP," + Environment.NewLine +
                    "    	 OctCommuneEtrangere," + Environment.NewLine +
                    "    	 OctCommune," + Environment.NewLine +
                    "    	 OctCommuneLibelle," + Environment.NewLine +
                    "    	 OctInsee," + Environment.NewLine +
                    "    	 OctPays," + Environment.NewLine +
                    "    	 OctPaysLibelle," + Environment.NewLine +
                    "    	 OctCedex," + Environment.NewLine +
                    "    	 OctCodeCedex," + Environment.NewLine +
                    "    	 OctCodeCedexLibelle," + Environment.NewLine +
                    "         OctAncienCodeInsee," + Environment.NewLine +
                    "    	 Adresse," + Environment.NewLine +
                    "    	 Commune)" + Environment.NewLine +
                    "    	VALUES" + Environment.NewLine +
                    "    	(@LgId," + Environment.NewLine +
                    "         3," + Environment.NewLine +
                    "    	 @TypeAdresse," + Environment.NewLine +
                    "    	 @LgDestinataire1," + Environment.NewLine +
                    "    	 @LgDestinataire2," + Environment.NewLine +
                    "    	 @LgCpltAdr," + Environment.NewLine +
                    "    	 @LgNumVoie," + Environment.NewLine +
                    "    	 @LgRep," + Environment.NewLine +
                    "    	 @LgRepLibelle," + Environment.NewLine +
                    "    	 @LgTypeVoie," + Environment.NewLine +
                    "    	 @LgTypeVoieLibelle," + Environment.NewLine +
                    "    	 @LgIntituleVoie," + Environment.NewLine +
                    "    	 @LgDistSpec," + Environment.NewLine +
                    "    	 @LgCodeDepartement," + Environment.NewLine +
                    "    	 @LgCP," + Environment.NewLine +
                    "    	 @LgCommuneEtrangere," + Environment.NewLine +
                    "    	 @LgCommune," + Environment.NewLine +
                    "    	 @LgCommuneLibelle," + Environment.NewLine +
                    "    	 @LgInsee," + Environment.NewLine +
                    "    	 @LgPays," + Environment.NewLine +
                    "    	 @LgPaysLibelle," + Environment.NewLine +
                    "    	 @LgCedex," + Environment.NewLine +
                    "    	 @LgCodeCedex," + Environment.NewLine +
                    "    	 @LgCodeCedexLibelle," + Environment.NewLine +
                    "         @LgAncienCodeInsee," + Environment.NewLine +
                    "    	 @Adresse," + Environment.NewLine +
                    "    	 @Commune);" + Environment.NewLine +
                    "    ELSE" + Environment.NewLine +
                    "    	UPDATE octave.ADRESSE" + Environment.NewLine +
                    "        SET OctDestinataire1=@LgDestinataire1," + Environment.NewLine +
                    "    	 	OctDestinataire2=@LgDestinataire2," + Environment.NewLine +
                    "    	 	OctCpltAdr=@LgCpltAdr," + Environment.NewLine +
                    "    	 	OctNumVoie=@LgNumVoie," + Environment.NewLine +
                    "    	 	OctRep=@LgRep," + Environment.NewLine +
                    "    	 	OctRepLibelle=@LgRepLibelle," + Environment.NewLine +
                    "    	 	OctTypeVoie=@LgTypeVoie," + Environment.NewLine +
                    "    	 	OctTypeVoieLibelle=@LgTypeVoieLibelle," + Environment.NewLine +
                    "    	 	OctIntituleVoie=@LgIntituleVoie," + Environment.NewLine +
                    "    	 	OctDistSpec=@LgDistSpec," + Environment.NewLine +
                    "    	 	OctCodeDepartement=@LgCodeDepartement," + Environment.NewLine +
                    "    	 	OctCP=@LgCP," + Environment.NewLine +
                    "    	 	OctCommuneEtrangere=@LgCommuneEtrangere," + Environment.NewLine +
                    "    	 	OctCommune=@LgCommune," + Environment.NewLine +
                    "    		OctCommuneLibelle=@LgCommuneLibelle," + Environment.NewLine +
                    "    	 	OctInsee=@LgInsee," + Environment.NewLine +
                    "    	 	OctPays=@LgPays," + Environment.NewLine +
                    "    	 	OctPaysLibelle=@LgPaysLibelle," + Environment.NewLine +
                    "    	 	OctCedex=@LgCedex," + Environment.NewLine +
                    "    	 	OctCodeCedex=@LgCodeCedex," + Environment.NewLine +
                    "    	 	OctCodeCedexLibelle=@LgCodeCedexLibelle," + Environment.NewLine +
                    "            OctAncienCodeInsee=@LgAncienCodeInsee," + Environment.NewLine +
                    "    	 	Adresse=@Adresse," + Environment.NewLine +
                    "    	 	Commune=@Commune" + Environment.NewLine +
                    "        WHERE ((OctParentId=@LgId) AND (TypeTable=3) AND (TypeAdresse=@TypeAdresse));" + Environment.NewLine + Environment.NewLine +
                    "END")

    ' Removed only after sp_Sync_LIEUGEOGRAPHIQUE_ADRESSE has been rewritten, and before its
    ' table.
    EnqueueDropProcedure("octave.sp_get_LIEUGEOGRAPHIQUE_ADRESSE_IdType", True)
    ' This is the last of the three old address tables, so after this step ADRESSE is the only
    ' address table these procedures use.
    EnqueueDropTable("octave.LIEUGEOGRAPHIQUE_ADRESSE", True)

  End Sub

  ''' <summary>
  ''' Adds two code and label pairs to ENTERPRISE, each with a bit flag, indexes both flags, and
  ''' rewrites sp_Sync_ENTERPRISE to fill them. The columns are created first because, when a
  ''' procedure on an existing table is altered, SQL Server checks the column names it uses, so the
  ''' ALTER PROCEDURE would fail if it named columns that did not exist yet.
  ''' </summary>
  Private Sub Add_Prelevement_ENTERPRISE()

    ' varchar(16), the same width as the @entprelevementauto_r44 parameter that fills it, so no
    ' value is cut when it is stored.
    EnqueueCreateColumn("octave", "ENTERPRISE", "EntPrelAutoR44", "varchar(16)", True)
    ' varchar(250), matching @EntPrelAutoR44Libelle; the procedure stores this label and also
    ' reads it to derive PrelAutoR44.
    EnqueueCreateColumn("octave", "ENTERPRISE", "EntPrelAutoR44Libelle", "varchar(250)", True)
    ' Only the two bit columns get the extra arguments False and "0"; the four text columns use
    ' the shorter call with a single True.
    EnqueueCreateColumn("octave", "ENTERPRISE", "PrelAutoR44", "bit", True, False, "0")
    ' Second code column, matching the width of @entprelevementautocara_r44.
    EnqueueCreateColumn("octave", "ENTERPRISE", "EntPrelAutoCaraR44", "varchar(16)", True)
    ' Label whose value the procedure reads to derive PrelAutoCaraR44, in the same way as the
    ' first pair.
    EnqueueCreateColumn("octave", "ENTERPRISE", "EntPrelAutoCaraR44Libelle", "varchar(250)", True)
    ' Bit column declared like PrelAutoR44, with the same extra arguments.
    EnqueueCreateColumn("octave", "ENTERPRISE", "PrelAutoCaraR44", "bit", True, False, "0")
    ' Each index covers one bit column and is given the "PRIMARY" argument, the same name ADRESSE
    ' uses in ON [PRIMARY]. A bit column holds at most three distinct values (0, 1 and NULL), so
    ' each index splits the rows into at most three groups. A later index on ENTERPRISE needs a
    ' name other than ENTERPRISE_idx9 and ENTERPRISE_idx10.
    EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx9", "PrelAutoR44", "PRIMARY")
    ' Must come after the column PrelAutoCaraR44 is created above; creating an index on a column
    ' that does not exist yet fails.
    EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx10", "PrelAutoCaraR44", "PRIMARY")

    ' Four parameters are added at the end of the list. Callers that pass arguments by position
    ' must now supply them after @entmodid. DateCessation takes the later of the two cessation
    ' dates, with a NULL date counted as the first of January 1800. When both dates are NULL,
    ' DateCessation stays NULL. The sentinel literal has 01 for both day
    ' and month, so it reads the same under either date order. Actif is set only for the labels
    ' "Actif" and "Inactif"; any other label, NULL included, leaves it NULL. Each debit bit is 1
    ' for "Oui" and 0 for "Non" or NULL. Any other label leaves the bit NULL. The COUNT on EntId
    ' decides between insert and update, so every later call for the same enterprise overwrites
    ' all columns listed, the new debit columns included.
    EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_ENTERPRISE" + Environment.NewLine +
                    "  	@entid varchar(16)," + Environment.NewLine +
                    "  	@entcodeid_ varchar(16)," + Environment.NewLine +
                    "  	@entsiren varchar(10)," + Environment.NewLine +
                    "  	@entnumagrin_ varchar(9)," + Environment.NewLine +
                    "  	@entnumdet_ varchar(255)," + Environment.NewLine +
                    "  	@entclerdo_ varchar(50)," + Environment.NewLine +
                    "  	@entcodeint_ varchar(50)," + Environment.NewLine +
                    "  	@entphone varchar(20)," + Environment.NewLine +
                    "  	@entfax varchar(20)," + Environment.NewLine +
                    "  	@entmobprinc_ varchar(20)," + Environment.NewLine +
                    "  	@entadrmailprinc_ varchar(100)," + Environment.NewLine +
                    "  	@entcorpname varchar(100)," + Environment.NewLine +
                    "  	@entshortcorpname_ varchar(38)," + Environment.NewLine +
                    "    @entformejur_ varchar(16)," + Environment.NewLine +
                    "    @EntFormeJurLibelle varchar(250)," + Environment.NewLine +
                    "  	@entdatecreaent_ datetime," + Environment.NewLine +
                    "  	@entdatecessjur_ datetime," + Environment.NewLine +
                    "  	@entdatecesseco_ datetime," + Environment.NewLine +
                    "    @entstatfiche_ varchar(16)," + Environment.NewLine +
                    "    @EntStatFicheLibelle varchar(250)," + Environment.NewLine +
                    "    @entcodeape_ varchar(16)," + Environment.NewLine +
                    "    @EntCodeApeLibelle varchar(250)," + Environment.NewLine +
                    "    @entcrdt datetime," + Environment.NewLine +
                    "    @entcreid varchar(16)," + Environment.NewLine +
                    "    @entupd datetime," + Environment.NewLine +
                    "    @entmodid varchar(16)," + Environment.NewLine +
                    "    @entprelevementauto_r44 varchar(16)," + Environment.NewLine +
                    "    @EntPrelAutoR44Libelle varchar(250)," + Environment.NewLine +
                    "    @entprelevementautocara_r44 varchar(16)," + Environment.NewLine +
                    "    @EntPrelAutoCaraR44Libelle varchar(250)" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "BEGIN" + Environment.NewLine + Environment.NewLine +
                    "    DECLARE @DateCessation datetime;" + Environment.NewLine +
                    "    IF (ISNULL(@entdatecesseco_,'01/01/1800')>=ISNULL(@entdatecessjur_,'01/01/1800')) SET @DateCessation = @entdatecesseco_;" + Environment.NewLine +
                    "    IF (ISNULL(@entdatecessjur_,'01/01/1800')>ISNULL(@entdatecesseco_,'01/01/1800')) SET @DateCessation = @entdatecessjur_;" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @Actif bit;" + Environment.NewLine +
                    "    IF (@EntStatFicheLibelle='Actif') SET @Actif=1;" + Environment.NewLine +
                    "    IF (@EntStatFicheLibelle='Inactif') SET @Actif=0;" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @PrelAutoR44 bit;" + Environment.NewLine +
                    "    IF (@EntPrelAutoR44Libelle='Oui') SET @PrelAutoR44=1;" + Environment.NewLine +
                    "    IF ((@EntPrelAutoR44Libelle='Non') OR (@EntPrelAutoR44Libelle IS NULL)) SET @PrelAutoR44=0;" + Environment.NewLine + Environment.NewLine +
                    "	DECLARE @PrelAutoCaraR44 bit;" + Environment.NewLine +
                    "    IF (@EntPrelAutoCaraR44Libelle='Oui') SET @PrelAutoCaraR44=1;" + Environment.NewLine +
                    "    IF ((@EntPrelAutoCaraR44Libelle='Non') OR (@EntPrelAutoCaraR44Libelle IS NULL)) SET @PrelAutoCaraR44=0;" + Environment.NewLine + Environment.NewLine +
                    "	IF ((SELECT COUNT(*) FROM octave.ENTERPRISE WHERE EntId=@entid) = 0)" + Environment.NewLine +
                    "    	INSERT INTO octave.ENTERPRISE" + Environment.NewLine +
                    "    	(EntId," + Environment.NewLine +
                    "  		 EntCodeId," + Environment.NewLine +
                    "  		 EntSiren," + Environment.NewLine +
                    "  	 	 EntNumagrin," + Environment.NewLine +
                    "  		 EntNumDet," + Environment.NewLine +
                    "  		 EntCleRDO," + Environment.NewLine +
                    "  		 EntCodeInt," + Environment.NewLine +
                    "  		 EntPhone," + Environment.NewLine +
                    " 	 	 EntFax," + Environment.NewLine +
                    "  		 EntMobPrinc," + Environment.NewLine +
                    "  		 EntAdrMailPrinc," + Environment.NewLine +
                    "  		 EntCorpName," + Environment.NewLine +
                    "  		 EntShortCorpName," + Environment.NewLine +
                    "  	     EntFormeJur," + Environment.NewLine +
                    " 	     EntFormeJurLibelle," + Environment.NewLine +
                    "  		 EntDateCreaEnt," + Environment.NewLine +
                    "  		 EntDateCessJur," + Environment.NewLine +
                    "  		 EntDateCessEco," + Environment.NewLine +
                    "  		 DateCessation," + Environment.NewLine +
                    "  	     EntStatFiche," + Environment.NewLine +
                    "         EntStatFicheLibelle," + Environment.NewLine +
                    "  	     Actif," + Environment.NewLine +
                    "         EntCodeApe," + Environment.NewLine +
                    "         EntCodeApeLibelle," + Environment.NewLine +
                    "    	 EntCrDt," + Environment.NewLine +
                    "    	 EntCreId," + Environment.NewLine +
                    "    	 EntUpD," + Environment.NewLine +
                    "    	 EntModId," + Environment.NewLine +
                    "    	 EntPrelAutoR44," + Environment.NewLine +
                    "    	 EntPrelAutoR44Libelle," + Environment.NewLine +
                    "    	 PrelAutoR44," + Environment.NewLine +
                    "    	 EntPrelAutoCaraR44," + Environment.NewLine +
                    "    	 EntPrelAutoCaraR44Libelle," + Environment.NewLine +
                    "    	 PrelAutoCaraR44)" + Environment.NewLine +
                    "    	VALUES" + Environment.NewLine +
                    "    	(@entid," + Environment.NewLine +
                    "  		 @entcodeid_," + Environment.NewLine +
                    "  		 @entsiren," + Environment.NewLine +
                    "   		 @entnumagrin_," + Environment.NewLine +
                    "  		 @entnumdet_," + Environment.NewLine +
                    "  		 @entclerdo_," + Environment.NewLine +
                    "  		 @entcodeint_," + Environment.NewLine +
                    "  		 @entphone," + Environment.NewLine +
                    "  		 @entfax," + Environment.NewLine +
                    "  		 @entmobprinc_," + Environment.NewLine +
                    "  		 @entadrmailprinc_," + Environment.NewLine +
                    "  		 @entcorpname," + Environment.NewLine +
                    "  		 @entshortcorpname_," + Environment.NewLine +
                    "    	 @entformejur_," + Environment.NewLine +
                    "    	 @EntFormeJurLibelle," + Environment.NewLine +
                    "  		 @entdatecreaent_," + Environment.NewLine +
                    "  		 @entdatecessjur_," + Environment.NewLine +
                    "  		 @entdatecesseco_," + Environment.NewLine +
                    "    	 @DateCessation," + Environment.NewLine +
                    "    	 @entstatfiche_," + Environment.NewLine +
                    "    	 @EntStatFicheLibelle," + Environment.NewLine +
                    "    	 @Actif," + Environment.NewLine +
                    "         @entcodeape_," + Environment.NewLine +
                    "         @EntCodeApeLibelle," + Environment.NewLine +
                    "    	 @entcrdt," + Environment.NewLine +
                    "    	 @entcreid," + Environment.NewLine +
                    "   	 	 @entupd," + Environment.NewLine +
                    "    	 @entmodid," + Environment.NewLine +
                    "    	 @entprelevementauto_r44," + Environment.NewLine +
                    "    	 @EntPrelAutoR44Libelle," + Environment.NewLine +
                    "    	 @PrelAutoR44," + Environment.NewLine +
                    "    	 @entprelevementautocara_r44," + Environment.NewLine +
                    "    	 @EntPrelAutoCaraR44Libelle," + Environment.NewLine +
                    "    	 @PrelAutoCaraR44);" + Environment.NewLine +
                    "    ELSE" + Environment.NewLine +
                    "    	UPDATE octave.ENTERPRISE" + Environment.NewLine +
                    "    	SET EntCodeId=@entcodeid_," + Environment.NewLine +
                    "    	    EntSiren=@entsiren," + Environment.NewLine +
                    "    	    EntNumagrin=@entnumagrin_," + Environment.NewLine +
                    "    	    EntNumDet=@entnumdet_," + Environment.NewLine +
                    "            EntCleRDO=@entclerdo_," + Environment.NewLine +
                    "            EntCodeInt=@entcodeint_," + Environment.NewLine +
                    "            EntPhone=@entphone," + Environment.NewLine +
                    "            EntFax=@entfax," + Environment.NewLine +
                    "            EntMobPrinc=@entmobprinc_," + Environment.NewLine +
                    "            EntAdrMailPrinc=@entadrmailprinc_," + Environment.NewLine +
                    "            EntCorpName=@entcorpname," + Environment.NewLine +
                    "            EntShortCorpName=@entshortcorpname_," + Environment.NewLine +
                    "            EntFormeJur=@entformejur_," + Environment.NewLine +
                    "            EntFormeJurLibelle=@EntFormeJurLibelle," + Environment.NewLine +
                    "            EntDateCreaEnt=@entdatecreaent_," + Environment.NewLine +
                    "            EntDateCessJur=@entdatecessjur_," + Environment.NewLine +
                    "    	    EntDateCessEco=@entdatecesseco_," + Environment.NewLine +
                    "    	    DateCessation=@DateCessation," + Environment.NewLine +
                    "    	    EntStatFiche=@entstatfiche_," + Environment.NewLine +
                    "            EntStatFicheLibelle=@EntStatFicheLibelle," + Environment.NewLine +
                    "            Actif=@Actif," + Environment.NewLine +
                    "            EntCodeApe=@entcodeape_," + Environment.NewLine +
                    "            EntCodeApeLibelle=@EntCodeApeLibelle," + Environment.NewLine +
                    "            EntCrDt=@entcrdt," + Environment.NewLine +
                    "            EntCreId=@entcreid," + Environment.NewLine +
                    "            EntUpD=@entupd," + Environment.NewLine +
                    "            EntModId=@entmodid," + Environment.NewLine +
                    "            EntPrelAutoR44=@entprelevementauto_r44," + Environment.NewLine +
                    "            EntPrelAutoR44Libelle=@EntPrelAutoR44Libelle," + Environment.NewLine +
                    "            PrelAutoR44=@PrelAutoR44," + Environment.NewLine +
                    "            EntPrelAutoCaraR44=@entprelevementautocara_r44," + Environment.NewLine +
                    "            EntPrelAutoCaraR44Libelle=@EntPrelAutoCaraR44Libelle," + Environment.NewLine +
                    "            PrelAutoCaraR44=@PrelAutoCaraR44" + Environment.NewLine +
                    "        WHERE EntId=@entid;" + Environment.NewLine + Environment.NewLine +
                    "END")

  End Sub

End Class
End Namespace
