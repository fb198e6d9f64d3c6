' Moves the ede schema from version 63 to 64. For participation criteria, it renames TpMimimum to
' TaMinimum and adds two bounds on age at first calving. For MANELV_BOVINS, it adds an
' AgePremierVelage column, rebuilds the V_MANELEV_BOVIN_DONNEES view and the Action_MANELV_BOVINS
' procedure around it, then backfills the column. The constructor hands the base class a data
' worker, a checker and the version pair. FillSqlCommands then calls three private helpers in a
' fixed order, and each helper appends SQL text through the base class's Enqueue* methods. Only
' the backfill reads the database while the queue is being filled; every change is queued as SQL
' text.
Imports System.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' One schema step: it holds no fields, and all its work happens in FillSqlCommands and the
    ''' three helpers it calls.
    ''' </summary>
    Friend NotInheritable Class Version0063To0064Updater

        Inherits BaseSqlServerUpdater


        ''' <summary>
        ''' The integers 63 and 64 are the source and target versions of this step and match the
        ''' class name. The next updater in this document starts at 64, so the pairs chain one after
        ''' another. The worker and checker are created fresh for each updater instance.
        ''' </summary>
        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 63, 64)
        End Sub

        ''' <summary>
        ''' The order of the three calls matters. Recalcule_AgePremierVelage queues UPDATE
        ''' statements that write AgePremierVelage, and that column only exists once the command
        ''' queued by Maj_MANELV_BOVINS has run. Calling the backfill first would put those UPDATEs
        ''' in the queue ahead of the column creation.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Handles the criteria table first. Its rename and new columns must be queued before
            ' the procedure that refers to them by their new names.
            Maj_MANELV_CRIT_PARTICIPATION()

            ' Queues the column, view and procedure changes for bovins. The backfill below depends
            ' on the column queued here.
            Maj_MANELV_BOVINS()

            ' Calcule AgePremierVelage si Premier velage + né
            ' On ne prend pas en compte AgeMois car donnée qui peut varier.
            Recalcule_AgePremierVelage()

        End Sub

        ''' <summary>
        ''' The rename and the two new columns are queued before the ALTER PROCEDURE. SQL Server
        ''' checks column names of an existing table when a procedure is altered, so a body that
        ''' uses TaMinimum and the AgePremVelage* columns would be rejected if they were not there
        ''' yet.
        ''' </summary>
        Private Sub Maj_MANELV_CRIT_PARTICIPATION()

            ' On cherche soit à avoir un nom de champs standardisé
            ' soit à avoir un nom de champs un peu plus significatif
            EnqueueRenameField("ede.MANELV_CRIT_PARTICIPATION.[TpMimimum]", "TaMinimum")

            ' Both bounds are plain int columns. Nothing in this updater fills them for existing
            ' criteria rows, so any values come later from callers of
            ' Action_MANELV_CRIT_PARTICIPATION.
            EnqueueCreateColumn("ede", "MANELV_CRIT_PARTICIPATION", "AgePremVelageMinimum", "int", True)
            EnqueueCreateColumn("ede", "MANELV_CRIT_PARTICIPATION", "AgePremVelageMaximum", "int", True)

            ' ALTER PROCEDURE replaces the whole definition, so every earlier parameter is
            ' repeated and the two new ones are appended without defaults; every caller must now
            ' pass all fifteen parameters. @MODE selects the action: 'I' inserts and returns the
            ' generated identity through @IdCritPart via SCOPE_IDENTITY(), 'U' overwrites all
            ' columns of the row with that IdCritPart, and 'D' deletes it. Any other mode value
            ' runs none of the three branches, and an unknown id simply affects no rows.
            EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCritPart int OUTPUT," & Environment.NewLine &
                            "       @CdEvenement int," & Environment.NewLine &
                            "       @Commentaire varchar(250)," & Environment.NewLine &
                            "       @Race varchar(2)," & Environment.NewLine &
                            "       @Categorie varchar(2)," & Environment.NewLine &
                            "       @NumLact smallint," & Environment.NewLine &
                            "       @AgeMinimum int," & Environment.NewLine &
                            "       @AgeMaximum int," & Environment.NewLine &
                            "       @TbMinimum decimal(3, 1)," & Environment.NewLine &
                            "       @TaMinimum decimal(3, 1)," & Environment.NewLine &
                            "       @LaitMinimum int," & Environment.NewLine &
                            "       @AgePremVelageMinimum int," & Environment.NewLine &
                            "       @AgePremVelageMaximum int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "     BEGIN" & Environment.NewLine &
                            "       INSERT INTO ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       	 (CdEvenement," & Environment.NewLine &
                            "          Commentaire," & Environment.NewLine &
                            "          Race," & Environment.NewLine &
                            "          Categorie," & Environment.NewLine &
                            "          NumLact," & Environment.NewLine &
                            "          AgeMinimum," & Environment.NewLine &
                            "          AgeMaximum," & Environment.NewLine &
                            "          TbMinimum," & Environment.NewLine &
                            "          TaMinimum," & Environment.NewLine &
                            "          LaitMinimum," & Environment.NewLine &
                            "          AgePremVelageMinimum," & Environment.NewLine &
                            "          AgePremVelageMaximum)" & Environment.NewLine &
                            "       VALUES" & Environment.NewLine &
                            "       	 (@CdEvenement," & Environment.NewLine &
                            "          @Commentaire," & Environment.NewLine &
                            "          @Race," & Environment.NewLine &
                            "          @Categorie," & Environment.NewLine &
                            "          @NumLact," & Environment.NewLine &
                            "          @AgeMinimum," & Environment.NewLine &
                            "          @AgeMaximum," & Environment.NewLine &
                            "          @TbMinimum," & Environment.NewLine &
                            "          @TaMinimum," & Environment.NewLine &
                            "          @LaitMinimum," & Environment.NewLine &
                            "          @AgePremVelageMinimum," & Environment.NewLine &
                            "          @AgePremVelageMaximum);" & Environment.NewLine &
                            "       SET @IdCritPart = SCOPE_IDENTITY();" & Environment.NewLine &
                            "     END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "       UPDATE ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       SET CdEvenement=@CdEvenement," & Environment.NewLine &
                            "           Commentaire=@Commentaire," & Environment.NewLine &
                            "           Race=@Race," & Environment.NewLine &
                            "           Categorie=@Categorie," & Environment.NewLine &
                            "           NumLact=@NumLact," & Environment.NewLine &
                            "           AgeMinimum=@AgeMinimum," & Environment.NewLine &
                            "           AgeMaximum=@AgeMaximum," & Environment.NewLine &
                            "           TbMinimum=@TbMinimum," & Environment.NewLine &
                            "           TaMinimum=@TaMinimum," & Environment.NewLine &
                            "           LaitMinimum=@LaitMinimum," & Environment.NewLine &
                            "           AgePremVelageMinimum=@AgePremVelageMinimum," & Environment.NewLine &
                            "           AgePremVelageMaximum=@AgePremVelageMaximum" & Environment.NewLine &
                            "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "       DELETE FROM ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Three objects are touched in this order: drop the view, add the column, recreate the
        ''' view, then alter the procedure. The new view and procedure both name AgePremierVelage,
        ''' so they can only be created once the column exists.
        ''' </summary>
        Private Sub Maj_MANELV_BOVINS()

            ' The view is schema-bound, so SQL Server ties it to the exact columns it lists. It is
            ' dropped here and recreated after the column is added, which is how its column list
            ' picks up AgePremierVelage. Any later change to the columns it references needs the
            ' same drop-then-recreate sequence.
            EnqueueDropView("ede.V_MANELEV_BOVIN_DONNEES", True)

            ' The new column starts without values for existing rows. Recalcule_AgePremierVelage
            ' fills it for bovins that have both a birth date and a first calving date.
            EnqueueCreateColumn("ede", "MANELV_BOVINS", "AgePremierVelage", "int", True)

            ' SCHEMABINDING requires two-part names such as ede.MANELV_BOVINS and an explicit
            ' column list, which is why every column is spelled out. The three LEFT OUTER JOINs
            ' keep bovins with no section, no group or no matching category label; those rows show
            ' NULL in the section, group and LibCategorie columns. The derived table RefCategorie
            ' limits ref.REF_DIVERS to CodeRef 'MAELCA' rows before matching on Categorie. The
            ' view lists columns by name, so table columns it does not name, such as NumTravail,
            ' are not exposed through it.
            EnqueueWithInfo("CREATE VIEW ede.V_MANELEV_BOVIN_DONNEES" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "SELECT bo.IDBovin," & Environment.NewLine &
                            "    bo.CdEvenement," & Environment.NewLine &
                            "    bo.CdSection," & Environment.NewLine &
                            "    sct.CdGroupe," & Environment.NewLine &
                            "    bo.NumOrdre," & Environment.NewLine &
                            "    bo.CpBovin," & Environment.NewLine &
                            "    bo.Bovin," & Environment.NewLine &
                            "    bo.Categorie," & Environment.NewLine &
                            "    RefCategorie.LibRef AS LibCategorie," & Environment.NewLine &
                            "    bo.Sexe," & Environment.NewLine &
                            "    bo.DtNaiss," & Environment.NewLine &
                            "    bo.Nom," & Environment.NewLine &
                            "    bo.RaceSujet," & Environment.NewLine &
                            "    bo.CpMere," & Environment.NewLine &
                            "    bo.NumMere," & Environment.NewLine &
                            "    bo.NomMere," & Environment.NewLine &
                            "    bo.RaceMere," & Environment.NewLine &
                            "    bo.CpPere," & Environment.NewLine &
                            "    bo.NumPere," & Environment.NewLine &
                            "    bo.NomPere," & Environment.NewLine &
                            "    bo.RacePere," & Environment.NewLine &
                            "    bo.NomGrandPereMaternel," & Environment.NewLine &
                            "    bo.AgeMois," & Environment.NewLine &
                            "    bo.CpChepDet," & Environment.NewLine &
                            "    bo.NumChepDet," & Environment.NewLine &
                            "    bo.NomChepDet," & Environment.NewLine &
                            "    bo.Adr1ChepDet," & Environment.NewLine &
                            "    bo.Adr2ChepDet," & Environment.NewLine &
                            "    bo.CPostChepDet," & Environment.NewLine &
                            "    bo.VilleChepDet," & Environment.NewLine &
                            "    bo.DtDerniereIA," & Environment.NewLine &
                            "    bo.DtDernierVelage," & Environment.NewLine &
                            "    bo.DtPremierVelage," & Environment.NewLine &
                            "    bo.NumLactEnCours," & Environment.NewLine &
                            "    bo.TypePerfLait," & Environment.NewLine &
                            "    bo.PerfLaitNumLact," & Environment.NewLine &
                            "    bo.PerfLaitDureeLact," & Environment.NewLine &
                            "    bo.PerfLaitProd305j," & Environment.NewLine &
                            "    bo.PerfLaitTB305j," & Environment.NewLine &
                            "    bo.PerfLaitTA305j," & Environment.NewLine &
                            "    bo.PerfLaitDtControle," & Environment.NewLine &
                            "    bo.PerfLaitProdMeilleurCtle," & Environment.NewLine &
                            "    bo.AgePremierVelage," & Environment.NewLine &
                            "    bo.DCRE," & Environment.NewLine &
                            "    bo.UCRE," & Environment.NewLine &
                            "    bo.DMAJ," & Environment.NewLine &
                            "    bo.UMAJ," & Environment.NewLine &
                            "    sct.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                            "    sct.Description AS SectionDescription," & Environment.NewLine &
                            "    grp.Ordre AS GroupeNumOrdre," & Environment.NewLine &
                            "    grp.Race AS GroupeRace," & Environment.NewLine &
                            "    grp.TitreGroupe AS GroupeTitre," & Environment.NewLine &
                            "    grp.DtEnvoiCatalogue" & Environment.NewLine &
                            "FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                            "    LEFT OUTER JOIN ede.MANELV_SECTION sct" & Environment.NewLine &
                            "    ON bo.CdSection = sct.IDSection" & Environment.NewLine &
                            "    LEFT OUTER JOIN ede.MANELV_GROUPE grp" & Environment.NewLine &
                            "    ON sct.CdGroupe = grp.IdGroupe" & Environment.NewLine &
                            "    LEFT OUTER JOIN (SELECT ValRef, LibRef" & Environment.NewLine &
                            "                     FROM ref.REF_DIVERS" & Environment.NewLine &
                            "                     WHERE (CodeRef = 'MAELCA')) AS RefCategorie" & Environment.NewLine &
                            "    ON bo.Categorie = RefCategorie.ValRef;")

            ' @dMaj is read once from GETDATE() so that an insert stamps DCRE and DMAJ with the
            ' same instant, and @CurrentUser fills both UCRE and UMAJ. An update rewrites only
            ' DMAJ and UMAJ, so the creation stamp stays as first written. AgePremierVelage is
            ' taken as given from the caller and is not derived from DtNaiss or DtPremierVelage
            ' inside the procedure. Mode handling follows the same 'I', 'U' and 'D' pattern as the
            ' criteria procedure, with @IdBovin as the key.
            EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_BOVINS" & Environment.NewLine &
                            "      @MODE char(1)," & Environment.NewLine &
                            "      @IdBovin int OUTPUT," & Environment.NewLine &
                            "      @CdEvenement int," & Environment.NewLine &
                            "      @CdSection int," & Environment.NewLine &
                            "      @NumOrdre varchar(4)," & Environment.NewLine &
                            "      @CpBovin char(2)," & Environment.NewLine &
                            "      @Bovin varchar(12)," & Environment.NewLine &
                            "      @AgeMois int," & Environment.NewLine &
                            "      @Categorie char(2)," & Environment.NewLine &
                            "      @NumLactEnCours smallint," & Environment.NewLine &
                            "      @Sexe char(1)," & Environment.NewLine &
                            "      @NumTravail varchar(4)," & Environment.NewLine &
                            "      @DtNaiss datetime," & Environment.NewLine &
                            "      @Nom varchar(50)," & Environment.NewLine &
                            "      @RaceSujet char(2)," & Environment.NewLine &
                            "      @CpMere char(2)," & Environment.NewLine &
                            "      @NumMere varchar(12)," & Environment.NewLine &
                            "      @NomMere varchar(50)," & Environment.NewLine &
                            "      @RaceMere char(2)," & Environment.NewLine &
                            "      @CpPere char(2)," & Environment.NewLine &
                            "      @NumPere varchar(12)," & Environment.NewLine &
                            "      @NomPere varchar(50)," & Environment.NewLine &
                            "      @RacePere char(2)," & Environment.NewLine &
                            "      @NomGrandPereMaternel varchar(50)," & Environment.NewLine &
                            "      @DtDerniereIA datetime," & Environment.NewLine &
                            "      @DtDernierVelage datetime," & Environment.NewLine &
                            "      @DtPremierVelage datetime," & Environment.NewLine &
                            "      @CpChepDet char(2)," & Environment.NewLine &
                            "      @NumChepDet char(8)," & Environment.NewLine &
                            "      @NomChepDet varchar(60)," & Environment.NewLine &
                            "      @Adr1ChepDet varchar(60)," & Environment.NewLine &
                            "      @Adr2ChepDet varchar(60)," & Environment.NewLine &
                            "      @CPostChepDet char(5)," & Environment.NewLine &
                            "      @VilleChepDet varchar(60)," & Environment.NewLine &
                            "      @TypePerfLait varchar(4)," & Environment.NewLine &
                            "      @PerfLaitNumLact smallint," & Environment.NewLine &
                            "      @PerfLaitDureeLact smallint," & Environment.NewLine &
                            "      @PerfLaitProd305j int," & Environment.NewLine &
                            "      @PerfLaitTB305j decimal(3, 1)," & Environment.NewLine &
                            "      @PerfLaitTA305j decimal(3, 1)," & Environment.NewLine &
                            "      @PerfLaitDtControle datetime," & Environment.NewLine &
                            "      @CurrentUser varchar(10)," & Environment.NewLine &
                            "      @PerfLaitProdMeilleurCtle decimal(3, 1)," & Environment.NewLine &
                            "      @AgePremierVelage int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    DECLARE @dMaj datetime;" & Environment.NewLine &
                            "    SET @dMaj=GETDATE();" & Environment.NewLine &
                            Environment.NewLine &
                            "    IF (@MODE='I')" & Environment.NewLine &
                            "    BEGIN" & Environment.NewLine &
                            "           INSERT INTO ede.MANELV_BOVINS" & Environment.NewLine &
                            "                  (CdEvenement," & Environment.NewLine &
                            "                   CdSection," & Environment.NewLine &
                            "                   NumOrdre," & Environment.NewLine &
                            "                   CpBovin," & Environment.NewLine &
                            "                   Bovin," & Environment.NewLine &
                            "                   AgeMois," & Environment.NewLine &
                            "                   Categorie," & Environment.NewLine &
                            "                   NumLactEnCours," & Environment.NewLine &
                            "                   Sexe," & Environment.NewLine &
                            "                   NumTravail," & Environment.NewLine &
                            "                   DtNaiss," & Environment.NewLine &
                            "                   Nom," & Environment.NewLine &
                            "                   RaceSujet," & Environment.NewLine &
                            "                   CpMere," & Environment.NewLine &
                            "                   NumMere," & Environment.NewLine &
                            "                   NomMere," & Environment.NewLine &
                            "                   RaceMere," & Environment.NewLine &
                            "                   CpPere," & Environment.NewLine &
                            "                   NumPere," & Environment.NewLine &
                            "                   NomPere," & Environment.NewLine &
                            "                   RacePere," & Environment.NewLine &
                            "                   NomGrandPereMaternel," & Environment.NewLine &
                            "                   DtDerniereIA," & Environment.NewLine &
                            "                   DtDernierVelage," & Environment.NewLine &
                            "                   DtPremierVelage," & Environment.NewLine &
                            "                   CpChepDet," & Environment.NewLine &
                            "                   NumChepDet," & Environment.NewLine &
                            "                   NomChepDet," & Environment.NewLine &
                            "                   Adr1ChepDet," & Environment.NewLine &
                            "                   Adr2ChepDet," & Environment.NewLine &
                            "                   CPostChepDet," & Environment.NewLine &
                            "                   VilleChepDet," & Environment.NewLine &
                            "                   TypePerfLait," & Environment.NewLine &
                            "                   PerfLaitNumLact," & Environment.NewLine &
                            "                   PerfLaitDureeLact," & Environment.NewLine &
                            "                   PerfLaitProd305j," & Environment.NewLine &
                            "                   PerfLaitTB305j," & Environment.NewLine &
                            "                   PerfLaitTA305j," & Environment.NewLine &
                            "                   PerfLaitDtControle," & Environment.NewLine &
                            "                   DCRE," & Environment.NewLine &
                            "                   UCRE," & Environment.NewLine &
                            "                   DMAJ," & Environment.NewLine &
                            "                   UMAJ," & Environment.NewLine &
                            "                   PerfLaitProdMeilleurCtle," & Environment.NewLine &
                            "                   AgePremierVelage)" & Environment.NewLine &
                            "           VALUES" & Environment.NewLine &
                            "                  (@CdEvenement," & Environment.NewLine &
                            "                   @CdSection," & Environment.NewLine &
                            "                   @NumOrdre," & Environment.NewLine &
                            "                   @CpBovin," & Environment.NewLine &
                            "                   @Bovin," & Environment.NewLine &
                            "                   @AgeMois," & Environment.NewLine &
                            "                   @Categorie," & Environment.NewLine &
                            "                   @NumLactEnCours," & Environment.NewLine &
                            "                   @Sexe," & Environment.NewLine &
                            "                   @NumTravail," & Environment.NewLine &
                            "                   @DtNaiss," & Environment.NewLine &
                            "                   @Nom," & Environment.NewLine &
                            "                   @RaceSujet," & Environment.NewLine &
                            "                   @CpMere," & Environment.NewLine &
                            "                   @NumMere," & Environment.NewLine &
                            "                   @NomMere," & Environment.NewLine &
                            "                   @RaceMere," & Environment.NewLine &
                            "                   @CpPere," & Environment.NewLine &
                            "                   @NumPere," & Environment.NewLine &
                            "                   @NomPere," & Environment.NewLine &
                            "                   @RacePere," & Environment.NewLine &
                            "                   @NomGrandPereMaternel," & Environment.NewLine &
                            "                   @DtDerniereIA," & Environment.NewLine &
                            "                   @DtDernierVelage," & Environment.NewLine &
                            "                   @DtPremierVelage," & Environment.NewLine &
                            "                   @CpChepDet," & Environment.NewLine &
                            "                   @NumChepDet," & Environment.NewLine &
                            "                   @NomChepDet," & Environment.NewLine &
                            "                   @Adr1ChepDet," & Environment.NewLine &
                            "                   @Adr2ChepDet," & Environment.NewLine &
                            "                   @CPostChepDet," & Environment.NewLine &
                            "                   @VilleChepDet," & Environment.NewLine &
                            "                   @TypePerfLait," & Environment.NewLine &
                            "                   @PerfLaitNumLact," & Environment.NewLine &
                            "                   @PerfLaitDureeLact," & Environment.NewLine &
                            "                   @PerfLaitProd305j," & Environment.NewLine &
                            "                   @PerfLaitTB305j," & Environment.NewLine &
                            "                   @PerfLaitTA305j," & Environment.NewLine &
                            "                   @PerfLaitDtControle," & Environment.NewLine &
                            "                   @dMaj," & Environment.NewLine &
                            "                   @CurrentUser," & Environment.NewLine &
                            "                   @dMaj," & Environment.NewLine &
                            "                   @CurrentUser," & Environment.NewLine &
                            "                   @PerfLaitProdMeilleurCtle," & Environment.NewLine &
                            "                   @AgePremierVelage)" & Environment.NewLine &
                            "           SET @IdBovin = SCOPE_IDENTITY();" & Environment.NewLine &
                            "    END" & Environment.NewLine &
                            Environment.NewLine &
                            "    IF (@MODE='U')" & Environment.NewLine &
                            "           UPDATE ede.MANELV_BOVINS" & Environment.NewLine &
                            "           SET CdEvenement=@CdEvenement," & Environment.NewLine &
                            "               CdSection=@CdSection," & Environment.NewLine &
                            "               NumOrdre=@NumOrdre," & Environment.NewLine &
                            "               CpBovin=@CpBovin," & Environment.NewLine &
                            "               Bovin=@Bovin," & Environment.NewLine &
                            "               AgeMois=@AgeMois," & Environment.NewLine &
                            "               Categorie=@Categorie," & Environment.NewLine &
                            "               NumLactEnCours=@NumLactEnCours," & Environment.NewLine &
                            "               Sexe=@Sexe," & Environment.NewLine &
                            "               NumTravail=@NumTravail," & Environment.NewLine &
                            "               DtNaiss=@DtNaiss," & Environment.NewLine &
                            "               Nom=@Nom," & Environment.NewLine &
                            "               RaceSujet=@RaceSujet," & Environment.NewLine &
                            "               CpMere=@CpMere," & Environment.NewLine &
                            "               NumMere=@NumMere," & Environment.NewLine &
                            "               NomMere=@NomMere," & Environment.NewLine &
                            "               RaceMere=@RaceMere," & Environment.NewLine &
                            "               CpPere=@CpPere," & Environment.NewLine &
                            "               NumPere=@NumPere," & Environment.NewLine &
                            "               NomPere=@NomPere," & Environment.NewLine &
                            "               RacePere=@RacePere," & Environment.NewLine &
                            "               NomGrandPereMaternel=@NomGrandPereMaternel," & Environment.NewLine &
                            "               DtDerniereIA=@DtDerniereIA," & Environment.NewLine &
                            "               DtDernierVelage=@DtDernierVelage," & Environment.NewLine &
                            "               DtPremierVelage=@DtPremierVelage," & Environment.NewLine &
                            "               CpChepDet=@CpChepDet," & Environment.NewLine &
                            "               NumChepDet=@NumChepDet," & Environment.NewLine &
                            "               NomChepDet=@NomChepDet," & Environment.NewLine &
                            "               Adr1ChepDet=@Adr1ChepDet," & Environment.NewLine &
                            "               Adr2ChepDet=@Adr2ChepDet," & Environment.NewLine &
                            "               CPostChepDet=@CPostChepDet," & Environment.NewLine &
                            "               VilleChepDet=@VilleChepDet," & Environment.NewLine &
                            "               TypePerfLait=@TypePerfLait," & Environment.NewLine &
                            "               PerfLaitNumLact=@PerfLaitNumLact," & Environment.NewLine &
                            "               PerfLaitDureeLact=@PerfLaitDureeLact," & Environment.NewLine &
                            "               PerfLaitProd305j=@PerfLaitProd305j," & Environment.NewLine &
                            "               PerfLaitTB305j=@PerfLaitTB305j," & Environment.NewLine &
                            "               PerfLaitTA305j=@PerfLaitTA305j," & Environment.NewLine &
                            "               PerfLaitDtControle=@PerfLaitDtControle," & Environment.NewLine &
                            "               DMAJ=@dMaj," & Environment.NewLine &
                            "               UMAJ=@CurrentUser," & Environment.NewLine &
                            "               PerfLaitProdMeilleurCtle=@PerfLaitProdMeilleurCtle," & Environment.NewLine &
                            "               AgePremierVelage=@AgePremierVelage" & Environment.NewLine &
                            "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                            Environment.NewLine &
                            "    IF (@MODE='D')" & Environment.NewLine &
                            "           DELETE FROM ede.MANELV_BOVINS" & Environment.NewLine &
                            "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub


        ''' <summary>
        ''' The SELECT runs immediately, when FillSqlCommands executes, against the database as it
        ''' is before any queued command has run. It does not touch AgePremierVelage, so it works
        ''' even though that column does not exist yet. Only the resulting UPDATEs are queued,
        ''' behind the column creation, and each of them touches exactly one bovin.
        ''' </summary>
        Private Sub Recalcule_AgePremierVelage()
            ' AgeMois apparemment non mis à jour correctement
            Dim tbl As DataTable = EdeDataWorker.NewInstance() _
                .GetDataTable(Nothing, CommandType.Text, "SELECT IdBovin, DtNaiss, DtPremierVelage FROM ede.MANELV_BOVINS WHERE ((DtNaiss IS NOT NULL) AND (DtPremierVelage IS NOT NULL));")

            ' If no table comes back, no UPDATE is queued, and AgePremierVelage stays unset for
            ' every bovin.
            If Not tbl Is Nothing Then
                ' Each row here has both dates, because of the IS NOT NULL filters in the query.
                ' Bovins missing either date get no UPDATE and keep an unset AgePremierVelage.
                For Each r As DataRow In tbl.Rows

                    ' CDate never receives DBNull for the two dates, because the query excludes
                    ' rows where either one is NULL.
                    Dim IdBovin As Integer = CInt(r("IdBovin"))
                    Dim DtNaiss As DateTime = CDate(r("DtNaiss"))
                    Dim DtPremierVelage As DateTime = CDate(r("DtPremierVelage"))

                    ' Counts calendar months between the two dates and ignores the day of month.
                    ' Born 15 Nov 2019 with first calving on 3 Feb 2022 gives (2 - 11) + 12 ×
                    ' (2022 - 2019) = -9 + 36 = 27. Born 31 Jan 2020 with first calving on 1 Feb
                    ' 2022 gives (2 - 1) + 12 × 2 = 25, although only 24 months and one day have
                    ' passed. A first calving dated before the birth date yields a negative
                    ' number, which is written as is.
                    Dim AgePremierVelage As Integer = (DtPremierVelage.Month - DtNaiss.Month) + (12 * (DtPremierVelage.Year - DtNaiss.Year))

                    ' Both values are Integers formatted straight into the SQL text rather than
                    ' passed as parameters, so each queued statement is self-contained. One
                    ' statement is queued per qualifying bovin.
                    Enqueue("UPDATE ede.MANELV_BOVINS SET AgePremierVelage={0} WHERE IdBovin={1};".ToFormatInvariant(AgePremierVelage, IdBovin))

                Next
            End If
        End Sub

    End Class

End Namespace
