' Moves the FESTIVAL_BOVIN schema forward one step by passing a fixed series of SQL statements to
' the base updater. The schema-bound view over the table is dropped first. The table is then
' changed: one column is resized and three are added. Two read procedures are created, the
' insert/update/delete procedure is rewritten to carry the new columns, and the view is rebuilt
' with them. CREATE PROCEDURE, ALTER PROCEDURE and CREATE VIEW must each open their own batch in
' SQL Server, so each definition is passed as its own string.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Met à jour la base de données de la version 0.0.26 vers la version 0.0.27.
    ''' </summary>
    Friend NotInheritable Class Version0026To0027Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so code that builds the updater supplies nothing. The worker comes
        ''' from EdeDataWorker.NewInstance and the checker is constructed here, then both go
        ''' straight to the base constructor.
        ''' </summary>
        Public Sub New()
            ' The last two arguments, 26 and 27, match the versions named in the summary. The next
            ' updater passes 27 and 28, so each updater's second number is the following one's
            ' first, and this is how the classes line up as a chain of steps.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 26, 27)
        End Sub

        ''' <summary>
        ''' Executes nothing itself. It only calls Enqueue for one-line statements and
        ''' EnqueueWithInfo for the multi-line definitions, and the call order here is the order in
        ''' which the text is handed over. That order matters in three places. The view drop has to
        ''' come before the ALTER COLUMN on NumOrdre. The new columns have to exist before
        ''' Action_FESTIVAL_BOVIN and the view name them, because SQL Server rejects a column that
        ''' does not exist on an existing table. The view has to be created last. The multi-line
        ''' strings are joined with Environment.NewLine, so the stored definitions keep their line
        ''' layout.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The view is created WITH SCHEMABINDING, and SQL Server refuses to alter any column
            ' such a view references. Dropping it here is therefore what lets the next statement
            ' succeed, and the last statement of this method recreates it. DROP VIEW has no IF
            ' EXISTS, so the view has to be present when this step runs.
            Me.Enqueue("DROP VIEW ede.V_FESTIVAL_BOVIN_DONNEES;")
            ' The new length agrees with the @NumOrdre varchar(4) parameter of the rewritten
            ' procedure. If a stored value is longer than four characters, SQL Server stops the
            ' ALTER with a truncation error instead of cutting the data. A longer value later
            ' passed to the procedure parameter is cut to four characters silently.
            Me.Enqueue("ALTER TABLE [ede].[FESTIVAL_BOVIN] ALTER COLUMN [NumOrdre] varchar(4) COLLATE French_CI_AS;")
            ' Same varchar(10) width and French_CI_AS collation as the @Nom, @NomMere and @NomPere
            ' parameters. Columns added by ALTER TABLE go at the end of the table, so SELECT * in
            ' the two new read procedures returns it after the older columns.
            Me.Enqueue("ALTER TABLE [ede].[FESTIVAL_BOVIN] ADD [NomGrandPereMaternel] varchar(10) COLLATE French_CI_AS;")
            ' Declared NULL with no default, so rows already in the table receive NULL and the
            ' ALTER works on a table that holds data. The rewritten procedure writes @DtDerniereIA
            ' into this column on both insert and update. A caller with no date passes NULL.
            Me.Enqueue("ALTER TABLE [ede].[FESTIVAL_BOVIN] ADD [DtDerniereIA] datetime NULL;")
            ' Same pattern as DtDerniereIA: a nullable datetime that is NULL in existing rows.
            ' datetime only holds years 1753 to 9999, rounded to about three milliseconds. A .NET
            ' DateTime outside that range fails when sent as a parameter.
            Me.Enqueue("ALTER TABLE [ede].[FESTIVAL_BOVIN] ADD [DtDernierVelage] datetime NULL;")

            ' Returns every column of each row whose IDBovin equals the argument. An unknown id
            ' gives an empty result set, not an error. SELECT * makes the three new columns come
            ' back without touching this text, so callers that read fields by position depend on
            ' the table's column order. Because this is CREATE rather than ALTER, it errors if the
            ' procedure already exists, and the step cannot be replayed on a database that already
            ' has it.
            Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_FESTIVAL_BOVIN" & _
                               Environment.NewLine & "       @IDBovin int" & _
                               Environment.NewLine & "AS" & _
                               Environment.NewLine & "BEGIN" & _
                               Environment.NewLine & "     SELECT *" & _
                               Environment.NewLine & "     FROM ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "     WHERE IDBovin=@IDBovin" & _
                               Environment.NewLine & "END")

            ' Finds rows by CpBovin and Bovin within one CdFestival, with all three tests ANDed
            ' equalities. A NULL argument therefore matches nothing, since a comparison with NULL
            ' is never true. The parameter widths match those of Action_FESTIVAL_BOVIN. A Bovin
            ' longer than twelve characters is cut to twelve before the comparison, so it can
            ' match a row with that truncated value. Nothing in the procedure limits the result to
            ' one row: every matching row is returned.
            Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_FESTIVAL_BOVIN_Manif" & _
                               Environment.NewLine & "       @CpBovin char(2)," & _
                               Environment.NewLine & "       @Bovin varchar(12)," & _
                               Environment.NewLine & "       @CdFestival int" & _
                               Environment.NewLine & "AS" & _
                               Environment.NewLine & "BEGIN" & _
                               Environment.NewLine & "     SELECT *" & _
                               Environment.NewLine & "     FROM ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "     WHERE ((CpBovin=@CpBovin) AND (Bovin=@Bovin) AND (CdFestival=@CdFestival))" & _
                               Environment.NewLine & "END")

            ' ALTER requires the procedure to exist already. @MODE picks the action. 'I' inserts a
            ' row and sets the OUTPUT @IDBovin from SCOPE_IDENTITY(), which sees only the identity
            ' made in this scope. 'U' overwrites every column of the row with that id, so callers
            ' must resend current values for fields they keep. 'D' deletes by id. Any other mode
            ' does nothing and raises no error. No parameter has a default, so every call must
            ' supply all of them, the three new ones included, even as NULL.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.Action_FESTIVAL_BOVIN" & _
                               Environment.NewLine & "      @MODE char(1)," & _
                               Environment.NewLine & "      @IDBovin int OUTPUT," & _
                               Environment.NewLine & "      @CdFestival int," & _
                               Environment.NewLine & "      @CdSection int," & _
                               Environment.NewLine & "      @NumOrdre varchar(4)," & _
                               Environment.NewLine & "      @CpBovin char(2)," & _
                               Environment.NewLine & "      @Bovin varchar(12)," & _
                               Environment.NewLine & "      @Categorie char(1)," & _
                               Environment.NewLine & "      @Sexe char(1)," & _
                               Environment.NewLine & "      @DtNaiss datetime," & _
                               Environment.NewLine & "      @Nom varchar(10)," & _
                               Environment.NewLine & "      @RaceSujet char(2)," & _
                               Environment.NewLine & "      @CpMere char(2)," & _
                               Environment.NewLine & "      @NumMere varchar(12)," & _
                               Environment.NewLine & "      @NomMere varchar(10)," & _
                               Environment.NewLine & "      @RaceMere char(2)," & _
                               Environment.NewLine & "      @CpPere char(2)," & _
                               Environment.NewLine & "      @NumPere varchar(12)," & _
                               Environment.NewLine & "      @NomPere varchar(10)," & _
                               Environment.NewLine & "      @RacePere char(2)," & _
                               Environment.NewLine & "      @NomGrandPereMaternel varchar(10)," & _
                               Environment.NewLine & "      @DtDerniereIA datetime," & _
                               Environment.NewLine & "      @DtDernierVelage datetime," & _
                               Environment.NewLine & "      @CpChepDet char(2)," & _
                               Environment.NewLine & "      @NumChepDet char(8)," & _
                               Environment.NewLine & "      @NomChepDet varchar(60)," & _
                               Environment.NewLine & "      @VilleChepDet varchar(60)," & _
                               Environment.NewLine & "      @AgeMois int," & _
                               Environment.NewLine & "      @Adr1ChepDet varchar(60)," & _
                               Environment.NewLine & "      @Adr2ChepDet varchar(60)," & _
                               Environment.NewLine & "      @CPostChepDet char(5)," & _
                               Environment.NewLine & "      @PrimipareMeilleurLait int," & _
                               Environment.NewLine & "      @PrimipareDateCtl datetime," & _
                               Environment.NewLine & "      @PrimipareAvecLait bit," & _
                               Environment.NewLine & "      @LactMereNumLact smallint," & _
                               Environment.NewLine & "      @LactMereDureeLact smallint," & _
                               Environment.NewLine & "      @LactMereLait305j int," & _
                               Environment.NewLine & "      @LactMereTB305j smallint," & _
                               Environment.NewLine & "      @LactMereTA305j smallint," & _
                               Environment.NewLine & "      @LactSujetNumLact smallint," & _
                               Environment.NewLine & "      @LactSujetDureeLact smallint," & _
                               Environment.NewLine & "      @LactSujetLait305j int," & _
                               Environment.NewLine & "      @LactSujetTB305j smallint," & _
                               Environment.NewLine & "      @LactSujetTA305j smallint," & _
                               Environment.NewLine & "      @LactSujetNumLactEnCours smallint" _
                               & Environment.NewLine & Environment.NewLine & "AS" & _
                               Environment.NewLine & "BEGIN" & _
                               Environment.NewLine & Environment.NewLine & "    IF (@MODE='I')" & _
                               Environment.NewLine & "    BEGIN" & _
                               Environment.NewLine & "           INSERT INTO ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "                  (CdFestival," & _
                               Environment.NewLine & "                   CdSection," & _
                               Environment.NewLine & "                   NumOrdre," & _
                               Environment.NewLine & "                   CpBovin," & _
                               Environment.NewLine & "                   Bovin," & _
                               Environment.NewLine & "                   Categorie," & _
                               Environment.NewLine & "                   Sexe," & _
                               Environment.NewLine & "                   DtNaiss," & _
                               Environment.NewLine & "                   Nom," & _
                               Environment.NewLine & "                   RaceSujet," & _
                               Environment.NewLine & "                   CpMere," & _
                               Environment.NewLine & "                   NumMere," & _
                               Environment.NewLine & "                   NomMere," & _
                               Environment.NewLine & "                   RaceMere," & _
                               Environment.NewLine & "                   CpPere," & _
                               Environment.NewLine & "                   NumPere," & _
                               Environment.NewLine & "                   NomPere," & _
                               Environment.NewLine & "                   RacePere," & _
                               Environment.NewLine & "                   NomGrandPereMaternel," & _
                               Environment.NewLine & "                   DtDerniereIA," & _
                               Environment.NewLine & "                   DtDernierVelage," & _
                               Environment.NewLine & "                   CpChepDet," & _
                               Environment.NewLine & "                   NumChepDet," & _
                               Environment.NewLine & "                   NomChepDet," & _
                               Environment.NewLine & "                   VilleChepDet," & _
                               Environment.NewLine & "                   AgeMois," & _
                               Environment.NewLine & "                   Adr1ChepDet," & _
                               Environment.NewLine & "                   Adr2ChepDet," & _
                               Environment.NewLine & "                   CPostChepDet," & _
                               Environment.NewLine & "                   PrimipareMeilleurLait," & _
                               Environment.NewLine & "                   PrimipareDateCtl," & _
                               Environment.NewLine & "                   PrimipareAvecLait," & _
                               Environment.NewLine & "                   LactMereNumLact," & _
                               Environment.NewLine & "                   LactMereDureeLact," & _
                               Environment.NewLine & "                   LactMereLait305j," & _
                               Environment.NewLine & "                   LactMereTB305j," & _
                               Environment.NewLine & "                   LactMereTA305j," & _
                               Environment.NewLine & "                   LactSujetNumLact," & _
                               Environment.NewLine & "                   LactSujetDureeLact," & _
                               Environment.NewLine & "                   LactSujetLait305j," & _
                               Environment.NewLine & "                   LactSujetTB305j," & _
                               Environment.NewLine & "                   LactSujetTA305j," & _
                               Environment.NewLine & "                   LactSujetNumLactEnCours)" & _
                               Environment.NewLine & "           VALUES" & _
                               Environment.NewLine & "                  (@CdFestival," & _
                               Environment.NewLine & "                   @CdSection," & _
                               Environment.NewLine & "                   @NumOrdre," & _
                               Environment.NewLine & "                   @CpBovin," & _
                               Environment.NewLine & "                   @Bovin," & _
                               Environment.NewLine & "                   @Categorie," & _
                               Environment.NewLine & "                   @Sexe," & _
                               Environment.NewLine & "                   @DtNaiss," & _
                               Environment.NewLine & "                   @Nom," & _
                               Environment.NewLine & "                   @RaceSujet," & _
                               Environment.NewLine & "                   @CpMere," & _
                               Environment.NewLine & "                   @NumMere," & _
                               Environment.NewLine & "                   @NomMere," & _
                               Environment.NewLine & "                   @RaceMere," & _
                               Environment.NewLine & "                   @CpPere," & _
                               Environment.NewLine & "                   @NumPere," & _
                               Environment.NewLine & "                   @NomPere," & _
                               Environment.NewLine & "                   @RacePere," & _
                               Environment.NewLine & "                   @NomGrandPereMaternel," & _
                               Environment.NewLine & "                   @DtDerniereIA," & _
                               Environment.NewLine & "                   @DtDernierVelage," & _
                               Environment.NewLine & "                   @CpChepDet," & _
                               Environment.NewLine & "                   @NumChepDet," & _
                               Environment.NewLine & "                   @NomChepDet," & _
                               Environment.NewLine & "                   @VilleChepDet," & _
                               Environment.NewLine & "                   @AgeMois," & _
                               Environment.NewLine & "                   @Adr1ChepDet," & _
                               Environment.NewLine & "                   @Adr2ChepDet," & _
                               Environment.NewLine & "                   @CPostChepDet," & _
                               Environment.NewLine & "                   @PrimipareMeilleurLait," & _
                               Environment.NewLine & "                   @PrimipareDateCtl," & _
                               Environment.NewLine & "                   @PrimipareAvecLait," & _
                               Environment.NewLine & "                   @LactMereNumLact," & _
                               Environment.NewLine & "                   @LactMereDureeLact," & _
                               Environment.NewLine & "                   @LactMereLait305j," & _
                               Environment.NewLine & "                   @LactMereTB305j," & _
                               Environment.NewLine & "                   @LactMereTA305j," & _
                               Environment.NewLine & "                   @LactSujetNumLact," & _
                               Environment.NewLine & "                   @LactSujetDureeLact," & _
                               Environment.NewLine & "                   @LactSujetLait305j," & _
                               Environment.NewLine & "                   @LactSujetTB305j," & _
                               Environment.NewLine & "                   @LactSujetTA305j," & _
                               Environment.NewLine & "                   @LactSujetNumLactEnCours);" & _
                               Environment.NewLine & "           SET @IDBovin = SCOPE_IDENTITY();" & _
                               Environment.NewLine & "    END" & _
                               Environment.NewLine & Environment.NewLine & "    IF (@MODE='U')" & _
                               Environment.NewLine & "           UPDATE ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "           SET CdFestival=@CdFestival," & _
                               Environment.NewLine & "               CdSection=@CdSection," & _
                               Environment.NewLine & "               NumOrdre=@NumOrdre," & _
                               Environment.NewLine & "               CpBovin=@CpBovin," & _
                               Environment.NewLine & "               Bovin=@Bovin," & _
                               Environment.NewLine & "               Categorie=@Categorie," & _
                               Environment.NewLine & "               Sexe=@Sexe," & _
                               Environment.NewLine & "               DtNaiss=@DtNaiss," & _
                               Environment.NewLine & "               Nom=@Nom," & _
                               Environment.NewLine & "               RaceSujet=@RaceSujet," & _
                               Environment.NewLine & "               CpMere=@CpMere," & _
                               Environment.NewLine & "               NumMere=@NumMere," & _
                               Environment.NewLine & "               NomMere=@NomMere," & _
                               Environment.NewLine & "               RaceMere=@RaceMere," & _
                               Environment.NewLine & "               CpPere=@CpPere," & _
                               Environment.NewLine & "               NumPere=@NumPere," & _
                               Environment.NewLine & "               NomPere=@NomPere," & _
                               Environment.NewLine & "               RacePere=@RacePere," & _
                               Environment.NewLine & "               NomGrandPereMaternel=@NomGrandPereMaternel," & _
                               Environment.NewLine & "               DtDerniereIA=@DtDerniereIA," & _
                               Environment.NewLine & "               DtDernierVelage=@DtDernierVelage," & _
                               Environment.NewLine & "               CpChepDet=@CpChepDet," & _
                               Environment.NewLine & "               NumChepDet=@NumChepDet," & _
                               Environment.NewLine & "               NomChepDet=@NomChepDet," & _
                               Environment.NewLine & "               VilleChepDet=@VilleChepDet," & _
                               Environment.NewLine & "               AgeMois=@AgeMois," & _
                               Environment.NewLine & "               Adr1ChepDet=@Adr1ChepDet," & _
                               Environment.NewLine & "               Adr2ChepDet=@Adr2ChepDet," & _
                               Environment.NewLine & "               CPostChepDet=@CPostChepDet," & _
                               Environment.NewLine & "               PrimipareMeilleurLait=@PrimipareMeilleurLait," & _
                               Environment.NewLine & "               PrimipareDateCtl=@PrimipareDateCtl," & _
                               Environment.NewLine & "               PrimipareAvecLait=@PrimipareAvecLait," & _
                               Environment.NewLine & "               LactMereNumLact=@LactMereNumLact," & _
                               Environment.NewLine & "               LactMereDureeLact=@LactMereDureeLact," & _
                               Environment.NewLine & "               LactMereLait305j=@LactMereLait305j," & _
                               Environment.NewLine & "               LactMereTB305j=@LactMereTB305j," & _
                               Environment.NewLine & "               LactMereTA305j=@LactMereTA305j," & _
                               Environment.NewLine & "               LactSujetNumLact=@LactSujetNumLact," & _
                               Environment.NewLine & "               LactSujetDureeLact=@LactSujetDureeLact," & _
                               Environment.NewLine & "               LactSujetLait305j=@LactSujetLait305j," & _
                               Environment.NewLine & "               LactSujetTB305j=@LactSujetTB305j," & _
                               Environment.NewLine & "               LactSujetTA305j=@LactSujetTA305j," & _
                               Environment.NewLine & "               LactSujetNumLactEnCours=@LactSujetNumLactEnCours" & _
                               Environment.NewLine & "           WHERE IDBovin = @IDBovin;" & _
                               Environment.NewLine & Environment.NewLine & "    IF (@MODE='D')" & _
                               Environment.NewLine & "           DELETE FROM ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "           WHERE IDBovin = @IDBovin;" & _
                               Environment.NewLine & Environment.NewLine & "END")

            ' Recreates the view dropped at the start, now including NomGrandPereMaternel,
            ' DtDerniereIA and DtDernierVelage. SCHEMABINDING forbids SELECT * and requires
            ' two-part names, which is why every column is spelled out with its ede. prefix.
            ' SectionNumOrdre is aliased because a view cannot expose two columns named NumOrdre.
            ' Both joins are LEFT OUTER, so a bovin with no section or an unknown Categorie still
            ' appears, with NULL label columns. If REF_DIVERS holds two 'FEBOCA' rows with the
            ' same ValRef, the matching bovin row appears twice.
            Me.EnqueueWithInfo("CREATE VIEW ede.V_FESTIVAL_BOVIN_DONNEES" & _
                               Environment.NewLine & "WITH SCHEMABINDING" & _
                               Environment.NewLine & "AS" & _
                               Environment.NewLine & "SELECT ede.FESTIVAL_BOVIN.IDBovin," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CdFestival," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CdSection," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NumOrdre," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CpBovin," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Bovin," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Categorie," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Sexe," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.DtNaiss," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Nom," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.RaceSujet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CpMere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NumMere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NomMere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.RaceMere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CpPere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NumPere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NomPere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.RacePere," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NomGrandPereMaternel," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.AgeMois," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CpChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NumChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.NomChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Adr1ChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.Adr2ChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.CPostChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.VilleChepDet," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.DtDerniereIA," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.DtDernierVelage," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactMereNumLact," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactMereDureeLact," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactMereLait305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactMereTB305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactMereTA305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetNumLact," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetDureeLact," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetLait305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetTB305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetTA305j," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.LactSujetNumLactEnCours," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.PrimipareDateCtl," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.PrimipareAvecLait," & _
                               Environment.NewLine & "    ede.FESTIVAL_BOVIN.PrimipareMeilleurLait," & _
                               Environment.NewLine & "    ede.FESTIVAL_SECTION.NumOrdre AS SectionNumOrdre," & _
                               Environment.NewLine & "    ede.FESTIVAL_SECTION.Description AS SectionDescription," & _
                               Environment.NewLine & "    RefCategorie.LibRef AS LibCategorie" & _
                               Environment.NewLine & "FROM ede.FESTIVAL_BOVIN" & _
                               Environment.NewLine & "    LEFT OUTER JOIN ede.FESTIVAL_SECTION ON ede.FESTIVAL_BOVIN.CdSection =" & _
                               Environment.NewLine & "    ede.FESTIVAL_SECTION.IDSection" & _
                               Environment.NewLine & "    LEFT OUTER JOIN" & _
                               Environment.NewLine & "    (SELECT ValRef, LibRef FROM ref.REF_DIVERS WHERE (CodeRef = 'FEBOCA')) AS" & _
                               Environment.NewLine & "    RefCategorie ON ede.FESTIVAL_BOVIN.Categorie = RefCategorie.ValRef;")
        End Sub
    End Class

End Namespace
