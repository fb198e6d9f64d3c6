Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Upgrade step from schema 31 to 32. It makes the four name columns of ede.FESTIVAL_BOVIN
    ''' nullable, then recreates the view and the save procedure that expose those columns.
    ''' </summary>
    Friend NotInheritable Class Version0031To0032Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor takes no arguments and builds everything it gives the base class itself:
        ''' a worker from EdeDataWorker.NewInstance, a new EdeDataChecker, and a fixed version pair.
        ''' FillSqlCommands builds its SQL only from string literals and Environment.NewLine and
        ''' reads no state set here, so every instance queues the same statements.
        ''' </summary>
        Public Sub New()
            ' 31 and 32 match the version pair in the class name. Version0032To0033Updater starts
            ' at 32, which keeps the chain unbroken, so changing either number breaks that link.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 31, 32)
        End Sub

        ''' <summary>
        ''' The order of these steps matters. The schema-bound view must be dropped before any
        ''' column it references can be altered. It can only be recreated once the columns have
        ''' their final definition. If the drop is moved after the ALTER statements, SQL Server
        ''' rejects them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' SQL Server refuses ALTER COLUMN on a column used by a view created WITH
            ' SCHEMABINDING, and this view selects all four name columns.
            EnqueueDropView("ede.V_FESTIVAL_BOVIN_DONNEES", False)

            ' ALTER COLUMN redefines the whole column, so the type and length are stated again.
            ' Keeping varchar(20) leaves stored names as they are and matches the @Nom parameter
            ' of ede.Action_FESTIVAL_BOVIN. A shorter length here would fail or truncate on rows
            ' holding longer names.
            Enqueue("ALTER TABLE ede.FESTIVAL_BOVIN ALTER COLUMN Nom varchar(20) NULL;")
            ' The same rule applies to the dam's name, which pairs with @NomMere varchar(20).
            Enqueue("ALTER TABLE ede.FESTIVAL_BOVIN ALTER COLUMN NomMere varchar(20) NULL;")
            ' The same rule applies to the sire's name, which pairs with @NomPere varchar(20).
            Enqueue("ALTER TABLE ede.FESTIVAL_BOVIN ALTER COLUMN NomPere varchar(20) NULL;")
            ' The same rule applies to the maternal grandsire's name, which pairs with
            ' @NomGrandPereMaternel varchar(20).
            Enqueue("ALTER TABLE ede.FESTIVAL_BOVIN ALTER COLUMN NomGrandPereMaternel varchar(20) NULL;")

            ' The view is recreated WITH SCHEMABINDING. That is why every object carries its
            ' schema name and every column is listed: a schema-bound view rejects SELECT * and
            ' one-part names. It also means any later change to these columns must drop and
            ' recreate the view in the same way. Both joins are LEFT OUTER, so a bovin with no
            ' section, or with a category missing from the reference list, still appears. For such
            ' a bovin, SectionNumOrdre, SectionDescription or LibCategorie come back NULL. Each
            ' ValRef under CodeRef 'FEBOCA' must be unique, and so must each IDSection. Otherwise
            ' the same bovin is returned once per matching reference or section row.
            EnqueueWithInfo("CREATE VIEW ede.V_FESTIVAL_BOVIN_DONNEES" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "SELECT ede.FESTIVAL_BOVIN.IDBovin," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CdFestival," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CdSection," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NumOrdre," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CpBovin," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Bovin," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Categorie," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Sexe," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.DtNaiss," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Nom," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.RaceSujet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CpMere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NumMere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NomMere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.RaceMere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CpPere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NumPere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NomPere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.RacePere," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NomGrandPereMaternel," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.AgeMois," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CpChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NumChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.NomChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Adr1ChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.Adr2ChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.CPostChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.VilleChepDet," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.DtDerniereIA," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.DtDernierVelage," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactMereNumLact," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactMereDureeLact," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactMereLait305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactMereTB305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactMereTA305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetNumLact," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetDureeLact," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetLait305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetTB305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetTA305j," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.LactSujetNumLactEnCours," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.PrimipareDateCtl," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.PrimipareAvecLait," & Environment.NewLine &
                        "    ede.FESTIVAL_BOVIN.PrimipareMeilleurLait," & Environment.NewLine &
                        "    ede.FESTIVAL_SECTION.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                        "    ede.FESTIVAL_SECTION.Description AS SectionDescription," & Environment.NewLine &
                        "    RefCategorie.LibRef AS LibCategorie" & Environment.NewLine &
                        "FROM ede.FESTIVAL_BOVIN" & Environment.NewLine &
                        "    LEFT OUTER JOIN ede.FESTIVAL_SECTION ON ede.FESTIVAL_BOVIN.CdSection =" & Environment.NewLine &
                        "    ede.FESTIVAL_SECTION.IDSection" & Environment.NewLine &
                        "    LEFT OUTER JOIN" & Environment.NewLine &
                        "    (SELECT ValRef, LibRef FROM ref.REF_DIVERS WHERE (CodeRef = 'FEBOCA')) AS" & Environment.NewLine &
                        "    RefCategorie ON ede.FESTIVAL_BOVIN.Categorie = RefCategorie.ValRef;")

            ' ALTER requires the procedure to exist already. @MODE selects the action. 'I' inserts
            ' a row and returns its key through @IDBovin using SCOPE_IDENTITY, which ignores
            ' identities created by triggers; any incoming @IDBovin is not used. 'U' overwrites
            ' every column of the row with that @IDBovin, so callers must send the full row or
            ' omitted values are lost. 'D' deletes the row. Any other mode does nothing and raises
            ' no error. An @IDBovin that matches no row makes 'U' or 'D' affect zero rows without
            ' an error. No parameter has a default, so every call must pass all of them, even a
            ' delete. The four name parameters may now carry NULL, which the table accepts after
            ' the ALTER COLUMN steps above.
            EnqueueWithInfo("ALTER PROCEDURE ede.Action_FESTIVAL_BOVIN" & Environment.NewLine &
                        "      @MODE char(1)," & Environment.NewLine &
                        "      @IDBovin int OUTPUT," & Environment.NewLine &
                        "      @CdFestival int," & Environment.NewLine &
                        "      @CdSection int," & Environment.NewLine &
                        "      @NumOrdre varchar(4)," & Environment.NewLine &
                        "      @CpBovin char(2)," & Environment.NewLine &
                        "      @Bovin varchar(12)," & Environment.NewLine &
                        "      @Categorie char(1)," & Environment.NewLine &
                        "      @Sexe char(1)," & Environment.NewLine &
                        "      @DtNaiss datetime," & Environment.NewLine &
                        "      @Nom varchar(20)," & Environment.NewLine &
                        "      @RaceSujet char(2)," & Environment.NewLine &
                        "      @CpMere char(2)," & Environment.NewLine &
                        "      @NumMere varchar(12)," & Environment.NewLine &
                        "      @NomMere varchar(20)," & Environment.NewLine &
                        "      @RaceMere char(2)," & Environment.NewLine &
                        "      @CpPere char(2)," & Environment.NewLine &
                        "      @NumPere varchar(12)," & Environment.NewLine &
                        "      @NomPere varchar(20)," & Environment.NewLine &
                        "      @RacePere char(2)," & Environment.NewLine &
                        "      @NomGrandPereMaternel varchar(20)," & Environment.NewLine &
                        "      @DtDerniereIA datetime," & Environment.NewLine &
                        "      @DtDernierVelage datetime," & Environment.NewLine &
                        "      @CpChepDet char(2)," & Environment.NewLine &
                        "      @NumChepDet char(8)," & Environment.NewLine &
                        "      @NomChepDet varchar(60)," & Environment.NewLine &
                        "      @VilleChepDet varchar(60)," & Environment.NewLine &
                        "      @AgeMois int," & Environment.NewLine &
                        "      @Adr1ChepDet varchar(60)," & Environment.NewLine &
                        "      @Adr2ChepDet varchar(60)," & Environment.NewLine &
                        "      @CPostChepDet char(5)," & Environment.NewLine &
                        "      @PrimipareMeilleurLait int," & Environment.NewLine &
                        "      @PrimipareDateCtl datetime," & Environment.NewLine &
                        "      @PrimipareAvecLait bit," & Environment.NewLine &
                        "      @LactMereNumLact smallint," & Environment.NewLine &
                        "      @LactMereDureeLact smallint," & Environment.NewLine &
                        "      @LactMereLait305j int," & Environment.NewLine &
                        "      @LactMereTB305j smallint," & Environment.NewLine &
                        "      @LactMereTA305j smallint," & Environment.NewLine &
                        "      @LactSujetNumLact smallint," & Environment.NewLine &
                        "      @LactSujetDureeLact smallint," & Environment.NewLine &
                        "      @LactSujetLait305j int," & Environment.NewLine &
                        "      @LactSujetTB305j smallint," & Environment.NewLine &
                        "      @LactSujetTA305j smallint," & Environment.NewLine &
                        "      @LactSujetNumLactEnCours smallint" & Environment.NewLine &
                        Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "    IF (@MODE='I')" & Environment.NewLine &
                        "    BEGIN" & Environment.NewLine &
                        "           INSERT INTO ede.FESTIVAL_BOVIN" & Environment.NewLine &
                        "                  (CdFestival," & Environment.NewLine &
                        "                   CdSection," & Environment.NewLine &
                        "                   NumOrdre," & Environment.NewLine &
                        "                   CpBovin," & Environment.NewLine &
                        "                   Bovin," & Environment.NewLine &
                        "                   Categorie," & Environment.NewLine &
                        "                   Sexe," & Environment.NewLine &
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
                        "                   CpChepDet," & Environment.NewLine &
                        "                   NumChepDet," & Environment.NewLine &
                        "                   NomChepDet," & Environment.NewLine &
                        "                   VilleChepDet," & Environment.NewLine &
                        "                   AgeMois," & Environment.NewLine &
                        "                   Adr1ChepDet," & Environment.NewLine &
                        "                   Adr2ChepDet," & Environment.NewLine &
                        "                   CPostChepDet," & Environment.NewLine &
                        "                   PrimipareMeilleurLait," & Environment.NewLine &
                        "                   PrimipareDateCtl," & Environment.NewLine &
                        "                   PrimipareAvecLait," & Environment.NewLine &
                        "                   LactMereNumLact," & Environment.NewLine &
                        "                   LactMereDureeLact," & Environment.NewLine &
                        "                   LactMereLait305j," & Environment.NewLine &
                        "                   LactMereTB305j," & Environment.NewLine &
                        "                   LactMereTA305j," & Environment.NewLine &
                        "                   LactSujetNumLact," & Environment.NewLine &
                        "                   LactSujetDureeLact," & Environment.NewLine &
                        "                   LactSujetLait305j," & Environment.NewLine &
                        "                   LactSujetTB305j," & Environment.NewLine &
                        "                   LactSujetTA305j," & Environment.NewLine &
                        "                   LactSujetNumLactEnCours)" & Environment.NewLine &
                        "           VALUES" & Environment.NewLine &
                        "                  (@CdFestival," & Environment.NewLine &
                        "                   @CdSection," & Environment.NewLine &
                        "                   @NumOrdre," & Environment.NewLine &
                        "                   @CpBovin," & Environment.NewLine &
                        "                   @Bovin," & Environment.NewLine &
                        "                   @Categorie," & Environment.NewLine &
                        "                   @Sexe," & Environment.NewLine &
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
                        "                   @CpChepDet," & Environment.NewLine &
                        "                   @NumChepDet," & Environment.NewLine &
                        "                   @NomChepDet," & Environment.NewLine &
                        "                   @VilleChepDet," & Environment.NewLine &
                        "                   @AgeMois," & Environment.NewLine &
                        "                   @Adr1ChepDet," & Environment.NewLine &
                        "                   @Adr2ChepDet," & Environment.NewLine &
                        "                   @CPostChepDet," & Environment.NewLine &
                        "                   @PrimipareMeilleurLait," & Environment.NewLine &
                        "                   @PrimipareDateCtl," & Environment.NewLine &
                        "                   @PrimipareAvecLait," & Environment.NewLine &
                        "                   @LactMereNumLact," & Environment.NewLine &
                        "                   @LactMereDureeLact," & Environment.NewLine &
                        "                   @LactMereLait305j," & Environment.NewLine &
                        "                   @LactMereTB305j," & Environment.NewLine &
                        "                   @LactMereTA305j," & Environment.NewLine &
                        "                   @LactSujetNumLact," & Environment.NewLine &
                        "                   @LactSujetDureeLact," & Environment.NewLine &
                        "                   @LactSujetLait305j," & Environment.NewLine &
                        "                   @LactSujetTB305j," & Environment.NewLine &
                        "                   @LactSujetTA305j," & Environment.NewLine &
                        "                   @LactSujetNumLactEnCours);" & Environment.NewLine &
                        "           SET @IDBovin = SCOPE_IDENTITY();" & Environment.NewLine &
                        "    END" & Environment.NewLine &
                        Environment.NewLine &
                        "    IF (@MODE='U')" & Environment.NewLine &
                        "           UPDATE ede.FESTIVAL_BOVIN" & Environment.NewLine &
                        "           SET CdFestival=@CdFestival," & Environment.NewLine &
                        "               CdSection=@CdSection," & Environment.NewLine &
                        "               NumOrdre=@NumOrdre," & Environment.NewLine &
                        "               CpBovin=@CpBovin," & Environment.NewLine &
                        "               Bovin=@Bovin," & Environment.NewLine &
                        "               Categorie=@Categorie," & Environment.NewLine &
                        "               Sexe=@Sexe," & Environment.NewLine &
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
                        "               CpChepDet=@CpChepDet," & Environment.NewLine &
                        "               NumChepDet=@NumChepDet," & Environment.NewLine &
                        "               NomChepDet=@NomChepDet," & Environment.NewLine &
                        "               VilleChepDet=@VilleChepDet," & Environment.NewLine &
                        "               AgeMois=@AgeMois," & Environment.NewLine &
                        "               Adr1ChepDet=@Adr1ChepDet," & Environment.NewLine &
                        "               Adr2ChepDet=@Adr2ChepDet," & Environment.NewLine &
                        "               CPostChepDet=@CPostChepDet," & Environment.NewLine &
                        "               PrimipareMeilleurLait=@PrimipareMeilleurLait," & Environment.NewLine &
                        "               PrimipareDateCtl=@PrimipareDateCtl," & Environment.NewLine &
                        "               PrimipareAvecLait=@PrimipareAvecLait," & Environment.NewLine &
                        "               LactMereNumLact=@LactMereNumLact," & Environment.NewLine &
                        "               LactMereDureeLact=@LactMereDureeLact," & Environment.NewLine &
                        "               LactMereLait305j=@LactMereLait305j," & Environment.NewLine &
                        "               LactMereTB305j=@LactMereTB305j," & Environment.NewLine &
                        "               LactMereTA305j=@LactMereTA305j," & Environment.NewLine &
                        "               LactSujetNumLact=@LactSujetNumLact," & Environment.NewLine &
                        "               LactSujetDureeLact=@LactSujetDureeLact," & Environment.NewLine &
                        "               LactSujetLait305j=@LactSujetLait305j," & Environment.NewLine &
                        "               LactSujetTB305j=@LactSujetTB305j," & Environment.NewLine &
                        "               LactSujetTA305j=@LactSujetTA305j," & Environment.NewLine &
                        "               LactSujetNumLactEnCours=@LactSujetNumLactEnCours" & Environment.NewLine &
                        "           WHERE IDBovin = @IDBovin;" & Environment.NewLine &
                        Environment.NewLine &
                        "    IF (@MODE='D')" & Environment.NewLine &
                        "           DELETE FROM ede.FESTIVAL_BOVIN" & Environment.NewLine &
                        "           WHERE IDBovin = @IDBovin;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

        End Sub

    End Class

End Namespace
