Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Moves the schema from 60 to 61. It rescales PerfLaitTB305j and PerfLaitTA305j to one
    ''' decimal, caps PerfLaitDureeLact at 305, moves best-control production to its own column, and
    ''' rebuilds the animal data view.
    ''' </summary>
    Friend NotInheritable Class Version0060To0061Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructor"

        ''' <summary>
        ''' Builds nothing itself: the base constructor receives the worker from
        ''' EdeDataWorker.NewInstance, a checker created fresh for each updater, the schema version
        ''' this updater starts from (60) and the one it leaves (61). The SQL steps are not built
        ''' here but queued by FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' Versions 60 and 61 continue the chain started by the previous updaters.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 60, 61)
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Steps run in queue order, and several depend on it. The view must be dropped before any
        ''' column change and recreated after the last one, and each copy must come before the
        ''' clearing that follows it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' WITH SCHEMABINDING blocks ALTER COLUMN on the columns the view references, so the
            ' view is dropped before any change to MANELV_BOVINS. If this step moves later, the
            ' ALTER COLUMN statements fail.
            Me.EnqueueDropView("ede.V_MANELEV_BOVIN_DONNEES", True)

            ' Modification de la Production du Meilleur contrôle (si identifié en TypePerfLait du Bovin)
            ' Afin de pouvoir obtenir une plage de donnée plus spécifique (passage en pourcentage avec un chiffre virgule)

            ' Ajout colonne ede.MANELV_BOVINS.PerfLaitProdMeilleurCtle
            Me.EnqueueCreateColumn("ede", "MANELV_BOVINS", "PerfLaitProdMeilleurCtle", "decimal(3, 1)", True)

            ' Modification des colonnes:
            ' - ede.MANELV_BOVINS.PerfLaitTB305j
            ' - ede.MANELV_BOVINS.PerfLaitTA305j
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitTB305j decimal(4, 1);")
            ' The order is widen, divide, then narrow. A stored 412 becomes 412.0 in decimal(4,1),
            ' dividing gives 41.2, and that fits decimal(3,1). Narrowing first would overflow on
            ' 412. Any value of 1000 or more makes the widening fail.
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitTA305j decimal(4, 1);")

            ' Dividing after the type change keeps the tenth, and NULL rows stay as they are. A
            ' second run would turn 41.2 into 4.1, so this must execute only once per database.
            Me.Enqueue("UPDATE ede.MANELV_BOVINS SET PerfLaitTB305j=(PerfLaitTB305j/10) WHERE PerfLaitTB305j IS NOT NULL;")
            ' Each column gets its own UPDATE, so a row with a NULL TB but a set TA still has its
            ' TA rescaled (338 becomes 33.8). The divisor 10 is an int, but the column is already
            ' decimal(4,1), so the result stays decimal. Writing it back to one decimal rounds, so
            ' a stored 412.5 gives 41.25 and then 41.3. This must sit after both widenings and
            ' before the narrowing steps.
            Me.Enqueue("UPDATE ede.MANELV_BOVINS SET PerfLaitTA305j=(PerfLaitTA305j/10) WHERE PerfLaitTA305j IS NOT NULL;")

            ' decimal(3,1) holds at most 99.9. This fails if any rescaled value reached 100.0.
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitTB305j decimal(3, 1);")
            ' After this step both columns match the decimal(3,1) types of @PerfLaitTB305j and
            ' @PerfLaitTA305j in the procedure below, and the recreated view binds to this type.
            ' If the stored values were whole numbers, a value of at most 999 ends at 99.9 or
            ' lower here. Larger values were already rejected by the widening, so this narrowing
            ' can only fail on a fractional value that rounded up to 100.0.
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitTA305j decimal(3, 1);")

            ' For example, 320 becomes 305. NULL durations are untouched, because NULL>305 is
            ' never true.
            Me.Enqueue("UPDATE ede.MANELV_BOVINS SET PerfLaitDureeLact=305 WHERE PerfLaitDureeLact>305;")

            ' Cas Production de Meilleur Contrôle: 
            ' - Sauvegarde des données dans nouvelle colonne spécifique sous forme de pourcentage (si nécessaire)
            ' - passage colonne PerfLaitProd305j en Nullable et mise à valeur NULL si cas Meilleur Contrôle
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitProd305j decimal(6, 1);")
            ' The column was just made decimal(6,1) so that the division keeps a tenth: 875 gives
            ' 87.5. The target is decimal(3,1), so a best-control production of 1000 or more
            ' overflows and raises an error.
            Me.Enqueue("UPDATE ede.MANELV_BOVINS SET PerfLaitProdMeilleurCtle=(PerfLaitProd305j / 10) WHERE ((TypePerfLait like 'MC%') AND (PerfLaitProd305j IS NOT NULL));")
            ' Uses the same WHERE as the copy above, so exactly the copied rows are cleared;
            ' swapping the two steps would lose the values. Writing NULL needs the column to
            ' accept NULL. No ALTER COLUMN here states NULL or NOT NULL, so that follows the
            ' session's ANSI null default.
            Me.Enqueue("UPDATE ede.MANELV_BOVINS SET PerfLaitProd305j=NULL WHERE ((TypePerfLait like 'MC%') AND (PerfLaitProd305j IS NOT NULL));")
            ' Back to int to match the @PerfLaitProd305j int parameter below. Rows outside the MC
            ' types keep their production here, while best-control rows stay NULL.
            Me.Enqueue("ALTER TABLE ede.MANELV_BOVINS ALTER COLUMN PerfLaitProd305j int;")

            ' The procedure is redefined with @PerfLaitProdMeilleurCtle added as its last
            ' parameter. Nothing has a default, so every caller must pass all 44 parameters. @MODE
            ' 'I' inserts and returns the new key through @IdBovin via SCOPE_IDENTITY. 'U'
            ' overwrites every column by IdBovin, so a NULL argument clears that value, while DCRE
            ' and UCRE keep their insert values. 'D' deletes by IdBovin. Any other mode runs
            ' nothing. One @dMaj is used for both DCRE and DMAJ, so they are equal on insert. The
            ' column must already exist, which is why this follows EnqueueCreateColumn.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_BOVINS" & Environment.NewLine &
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
                               "      @PerfLaitProdMeilleurCtle decimal(3, 1)" & Environment.NewLine &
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
                               "                   PerfLaitProdMeilleurCtle)" & Environment.NewLine &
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
                               "                   @PerfLaitProdMeilleurCtle)" & Environment.NewLine &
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
                               "               PerfLaitProdMeilleurCtle=@PerfLaitProdMeilleurCtle" & Environment.NewLine &
                               "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                               Environment.NewLine &
                               "    IF (@MODE='D')" & Environment.NewLine &
                               "           DELETE FROM ede.MANELV_BOVINS" & Environment.NewLine &
                               "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

            ' Recreated after every column change so it binds the final types. SCHEMABINDING
            ' requires the two-part names and the explicit column list. The left joins keep
            ' animals with no section, or with a category missing from MAELCA, which then get NULL
            ' LibCategorie. Each ValRef must appear only once under MAELCA, as the reset in
            ' Version0057To0058Updater ensures; otherwise animal rows repeat.
            Me.EnqueueWithInfo("CREATE VIEW ede.V_MANELEV_BOVIN_DONNEES" & Environment.NewLine &
                               "WITH SCHEMABINDING" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "SELECT bo.IDBovin," & Environment.NewLine &
                               "    bo.CdEvenement," & Environment.NewLine &
                               "    bo.CdSection," & Environment.NewLine &
                               "    bo.NumOrdre," & Environment.NewLine &
                               "    bo.CpBovin," & Environment.NewLine &
                               "    bo.Bovin," & Environment.NewLine &
                               "    bo.Categorie," & Environment.NewLine &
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
                               "    bo.NumLactEnCours," & Environment.NewLine &
                               "    bo.TypePerfLait," & Environment.NewLine &
                               "    bo.PerfLaitNumLact," & Environment.NewLine &
                               "    bo.PerfLaitDureeLact," & Environment.NewLine &
                               "    bo.PerfLaitProd305j," & Environment.NewLine &
                               "    bo.PerfLaitTB305j," & Environment.NewLine &
                               "    bo.PerfLaitTA305j," & Environment.NewLine &
                               "    bo.PerfLaitDtControle," & Environment.NewLine &
                               "    bo.PerfLaitProdMeilleurCtle," & Environment.NewLine &
                               "    bo.DCRE," & Environment.NewLine &
                               "    bo.UCRE," & Environment.NewLine &
                               "    bo.DMAJ," & Environment.NewLine &
                               "    bo.UMAJ," & Environment.NewLine &
                               "    sct.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                               "    sct.Description AS SectionDescription," & Environment.NewLine &
                               "    RefCategorie.LibRef AS LibCategorie" & Environment.NewLine &
                               "FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
                               "    LEFT OUTER JOIN ede.MANELV_SECTION sct" & Environment.NewLine &
                               "    ON bo.CdSection = sct.IDSection" & Environment.NewLine &
                               "    LEFT OUTER JOIN (SELECT ValRef, LibRef" & Environment.NewLine &
                               "                     FROM ref.REF_DIVERS" & Environment.NewLine &
                               "                     WHERE (CodeRef = 'MAELCA')) AS RefCategorie" & Environment.NewLine &
                               "    ON bo.Categorie = RefCategorie.ValRef;")
        End Sub

#End Region

    End Class

End Namespace
