Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Moves the schema from version 53 to 54 by rewriting the animal and alert procedures; both
    ''' use ALTER, so the procedures must already exist in the database.
    ''' </summary>
    Friend NotInheritable Class Version0053To0054Updater
        Inherits BaseSqlServerUpdater

        ' **** CONSTRUCTEUR **** 
        Public Sub New()
            ' 53 is the version this step expects and 54 the one it leaves; 54 must equal the
            ' starting version in Version0054To0055Updater so the steps chain.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 53, 54)
        End Sub

        ' **** REMPLISSAGE DE LA FILE **** 
        Protected Overrides Sub FillSqlCommands()
            ' Runs first in the step, ahead of the alert index and procedure. In the animal
            ' procedure GETDATE() is read once into @dMaj, so an 'I' call writes the same instant
            ' to DCRE and DMAJ and the same user to UCRE and UMAJ. A later 'U' rewrites only DMAJ
            ' and UMAJ and keeps the creation pair. For example, an insert at 10:00 by user A,
            ' then an update at 11:00 by user B, leaves DCRE=10:00/UCRE=A and DMAJ=11:00/UMAJ=B.
            ' 'U' assigns every business column, so a caller must resend all values, and any
            ' parameter passed as NULL clears that column.
            Maj_MANELV_BOVINS()
            ' The alert step also adds a unique index, which cannot be built while existing alert
            ' rows repeat a CdBovin and Code pair; the animal step has no such precondition.
            Maj_MANELV_ALERTES()
        End Sub


        ' /////////////////////////
        ' //  PROC. MANAGEMENT LE : TABLE MANELV_BOVINS // 
        ' /////////////////////////  
        Private Sub Maj_MANELV_BOVINS()
            ' @MODE selects the action: 'I' inserts and returns the new key in @IdBovin, 'U'
            ' rewrites the row whose IdBovin matches, and 'D' deletes it. Any other letter does
            ' nothing and raises no error, and a 'U' or 'D' on an unknown id silently changes no
            ' row.
            EnqueueWithInfo(
"ALTER PROCEDURE ede.Action_MANELV_BOVINS" & Environment.NewLine &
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
"      @PerfLaitTB305j smallint," & Environment.NewLine &
"      @PerfLaitTA305j smallint," & Environment.NewLine &
"      @PerfLaitDtControle datetime," & Environment.NewLine &
"      @CurrentUser varchar(10)" & Environment.NewLine &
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
"                   UMAJ)" & Environment.NewLine &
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
"                   @CurrentUser)" & Environment.NewLine &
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
"               UMAJ=@CurrentUser" & Environment.NewLine &
"           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
Environment.NewLine &
"    IF (@MODE='D')" & Environment.NewLine &
"           DELETE FROM ede.MANELV_BOVINS" & Environment.NewLine &
"           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
Environment.NewLine &
"END")
        End Sub


        ' /////////////////////////
        ' //  PROC. MANAGEMENT LE : TABLE MANELV_ALERTES // 
        ' /////////////////////////  
        Private Sub Maj_MANELV_ALERTES()
            ' Allows one alert per animal and code: a second 'I', or a 'U' onto an existing
            ' CdBovin and Code pair, is rejected with a duplicate-key error.
            EnqueueCreateUniqueIndex("ede.MANELV_ALERTES", "MANELV_ALERTES_uq", "CdBovin, Code", "EDE")

            ' Same 'I'/'U'/'D' contract as the animal procedure: unknown modes do nothing, and 'U'
            ' overwrites every column, so passing NULL for DtLevee and UserLevee on an update
            ' clears any recorded lifting.
            EnqueueWithInfo(
"ALTER PROCEDURE ede.Action_MANELV_ALERTES" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdAlerte int OUTPUT," & Environment.NewLine &
"       @CdBovin int," & Environment.NewLine &
"       @Code tinyint," & Environment.NewLine &
"       @Libelle varchar(255)," & Environment.NewLine &
"       @Commentaire varchar(250)," & Environment.NewLine &
"       @DtLevee datetime," & Environment.NewLine &
"       @UserLevee varchar(10)," & Environment.NewLine &
"       @CurrentUser varchar(10)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"	 DECLARE @dMaj datetime;" & Environment.NewLine &
"	 SET @dMaj=GETDATE();" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"     BEGIN" & Environment.NewLine &
"       INSERT INTO ede.MANELV_ALERTES" & Environment.NewLine &
"       	 (CdBovin," & Environment.NewLine &
"          Code," & Environment.NewLine &
"          Libelle," & Environment.NewLine &
"          Commentaire," & Environment.NewLine &
"          DtLevee," & Environment.NewLine &
"          UserLevee," & Environment.NewLine &
"          DCRE," & Environment.NewLine &
"          UCRE," & Environment.NewLine &
"          DMAJ," & Environment.NewLine &
"          UMAJ)" & Environment.NewLine &
"       VALUES" & Environment.NewLine &
"       	 (@CdBovin," & Environment.NewLine &
"          @Code," & Environment.NewLine &
"          @Libelle," & Environment.NewLine &
"          @Commentaire," & Environment.NewLine &
"          @DtLevee," & Environment.NewLine &
"          @UserLevee," & Environment.NewLine &
"          @dMaj," & Environment.NewLine &
"          @CurrentUser," & Environment.NewLine &
"          @dMaj," & Environment.NewLine &
"          @CurrentUser);" & Environment.NewLine &
"       SET @IdAlerte = SCOPE_IDENTITY();" & Environment.NewLine &
"     END" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"       UPDATE ede.MANELV_ALERTES" & Environment.NewLine &
"       SET CdBovin=@CdBovin," & Environment.NewLine &
"           Code=@Code," & Environment.NewLine &
"           Libelle=@Libelle," & Environment.NewLine &
"           Commentaire=@Commentaire," & Environment.NewLine &
"           DtLevee=@DtLevee," & Environment.NewLine &
"           UserLevee=@UserLevee," & Environment.NewLine &
"           DMAJ=@dMaj," & Environment.NewLine &
"           UMAJ=@CurrentUser" & Environment.NewLine &
"       WHERE IdAlerte=@IdAlerte;" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"       DELETE FROM ede.MANELV_ALERTES" & Environment.NewLine &
"       WHERE IdAlerte=@IdAlerte;" & Environment.NewLine &
Environment.NewLine &
"END")
        End Sub

    End Class

End Namespace
