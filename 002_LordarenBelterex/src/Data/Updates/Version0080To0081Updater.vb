Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Schema step from version 80 to 81. It only redefines the calf birth insert procedure and
    ''' leaves the tables unchanged.
    ''' </summary>
    Friend NotInheritable Class Version0080To0081Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructeur"
        ''' <summary>
        ''' Takes no arguments and fixes the whole setup of the step here: a data worker from
        ''' BelterexDataWorker.NewInstance, a newly built BelterexDataChecker and the version pair
        ''' 80 and 81. Each construction passes its own new checker object to the base class, so two
        ''' instances of this step never share a checker. What the step changes in the database
        ''' comes only from the commands that FillSqlCommands adds.
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the schema versions this step starts from and ends at.
            ' They must stay in line with the class name and with the neighbouring steps, so the
            ' chain of steps has no gap or overlap.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 80, 81)
        End Sub
#End Region ' Constructeur

#Region "Remplir la liste des commmandes"
        ''' <summary>
        ''' Overrides the base class hook that collects this step's SQL. It delegates to Maj_GEN
        ''' alone, so the step's only effect is one ALTER PROCEDURE statement, and no table changes.
        ''' Any further change for this version pair would be one more call here. The order of those
        ''' calls fixes the order in which their statements are added.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Inside the procedure, a null @CTranspl, @CAvort or @CJume is stored as '0', while a
            ' null @CondVel stays null. An @IndPoidsNais of '1' becomes 'P' and '0' becomes 'E',
            ' and any other value, null included, is stored unchanged. @TDNaiss is text turned
            ' into datetime with style 102, the yyyy.mm.dd form, and text that does not convert
            ' raises an error. @Bovin is right-trimmed on insert. SQL Server ignores trailing
            ' blanks when comparing strings with =, so a later call passing 'AB12  ' still matches
            ' a stored 'AB12' and is skipped.
            Maj_GEN()
        End Sub
#End Region ' Remplir la liste des commmandes

#Region "Evolutions de la version 5.15"
        ''' <summary>
        ''' This uses ALTER rather than CREATE, so belterex.sp_SPTBCH_VS_GEN must already exist when
        ''' the step runs. On a database where no earlier step created it, the step fails.
        ''' </summary>
        Private Sub Maj_GEN()
            ' The insert is skipped when a row with the same CPBovin and Bovin already exists. A
            ' repeated call for that animal neither fails nor updates the stored record, so
            ' corrected data for a calf already in GEN is silently dropped here.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_GEN" & System.Environment.NewLine &
                               "       @CTranspl char(1)," & System.Environment.NewLine &
                               "       @TDNaiss varchar(10)," & System.Environment.NewLine &
                               "       @CAvort char(1)," & System.Environment.NewLine &
                               "       @CondVel char(1)," & System.Environment.NewLine &
                               "       @CJume char(1)," & System.Environment.NewLine &
                               "       @PoidNais smallint," & System.Environment.NewLine &
                               "       @CodRacInit1 char(2)," & System.Environment.NewLine &
                               "       @PdsRacInit1 smallint," & System.Environment.NewLine &
                               "       @CodRacInit2 char(2)," & System.Environment.NewLine &
                               "       @PdsRacInit2 smallint," & System.Environment.NewLine &
                               "       @NomMerePor varchar(10)," & System.Environment.NewLine &
                               "       @NomMere varchar(10)," & System.Environment.NewLine &
                               "       @NomPere varchar(10)," & System.Environment.NewLine &
                               "       @CPNumMerePor varchar(2)," & System.Environment.NewLine &
                               "       @NumMerePor varchar(12)," & System.Environment.NewLine &
                               "       @CPNumMere varchar(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)," & System.Environment.NewLine &
                               "       @CPNumPere varchar(2)," & System.Environment.NewLine &
                               "       @NumPere varchar(12)," & System.Environment.NewLine &
                               "       @CPBovin char(2)," & System.Environment.NewLine &
                               "       @Bovin varchar(12)," & System.Environment.NewLine &
                               "       @RacMerePor varchar(2)," & System.Environment.NewLine &
                               "       @RacPere varchar(2)," & System.Environment.NewLine &
                               "       @RgVel smallint," & System.Environment.NewLine &
                               "       @Race char(2)," & System.Environment.NewLine &
                               "       @Sexe char(1)," & System.Environment.NewLine &
                               "       @CPNaisseur varchar(2)," & System.Environment.NewLine &
                               "       @Naisseur varchar(12)," & System.Environment.NewLine &
                               "       @IndEcbCert varchar(1)," & System.Environment.NewLine &
                               "       @CodOrga char(4)," & System.Environment.NewLine &
                               "       @CPGPM varchar(2)," & System.Environment.NewLine &
                               "       @NumGPM varchar(12)," & System.Environment.NewLine &
                               "       @NomGPM varchar(10)," & System.Environment.NewLine &
                               "       @Nom varchar(10)," & System.Environment.NewLine &
                               "       @IndPoidsNais varchar(1)," & System.Environment.NewLine &
                               "       @TourPoitrine smallint" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "     IF (@CTranspl is null) SET @CTranspl='0';" & System.Environment.NewLine &
                               "     IF (@CAvort is null) SET @CAvort='0';" & System.Environment.NewLine &
                               "     IF (@CJume is null) SET @CJume='0';" & System.Environment.NewLine &
                               "     IF (@IndPoidsNais='1') SET @IndPoidsNais='P';" & System.Environment.NewLine &
                               "     IF (@IndPoidsNais='0') SET @IndPoidsNais='E';" & System.Environment.NewLine & System.Environment.NewLine &
                               "     IF NOT EXISTS(SELECT * FROM belterex.GEN" & System.Environment.NewLine &
                               "                   WHERE Bovin=@Bovin" & System.Environment.NewLine &
                               "                     AND CPBovin=@CPBovin)" & System.Environment.NewLine &
                               "     BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "       INSERT INTO belterex.GEN" & System.Environment.NewLine &
                               "           (CTranspl," & System.Environment.NewLine &
                               "            TDNaiss," & System.Environment.NewLine &
                               "            CAvort," & System.Environment.NewLine &
                               "            CondVel," & System.Environment.NewLine &
                               "            CJume," & System.Environment.NewLine &
                               "            PoidNais," & System.Environment.NewLine &
                               "            CodRacInit1," & System.Environment.NewLine &
                               "            PdsRacInit1," & System.Environment.NewLine &
                               "            CodRacInit2," & System.Environment.NewLine &
                               "            PdsRacInit2," & System.Environment.NewLine &
                               "            NomMerePor," & System.Environment.NewLine &
                               "            NomMere," & System.Environment.NewLine &
                               "            NomPere," & System.Environment.NewLine &
                               "            CPNumMerePor," & System.Environment.NewLine &
                               "            NumMerePor," & System.Environment.NewLine &
                               "            CPNumMere," & System.Environment.NewLine &
                               "            NumMere," & System.Environment.NewLine &
                               "            CPNumPere," & System.Environment.NewLine &
                               "            NumPere," & System.Environment.NewLine &
                               "            CPBovin," & System.Environment.NewLine &
                               "            Bovin," & System.Environment.NewLine &
                               "            RacMerePor," & System.Environment.NewLine &
                               "            RacPere," & System.Environment.NewLine &
                               "            RgVel," & System.Environment.NewLine &
                               "            Race," & System.Environment.NewLine &
                               "            Sexe," & System.Environment.NewLine &
                               "            CPNaisseur," & System.Environment.NewLine &
                               "            Naisseur," & System.Environment.NewLine &
                               "            IndEcbCert," & System.Environment.NewLine &
                               "            CodOrga," & System.Environment.NewLine &
                               "            CPGPM," & System.Environment.NewLine &
                               "            NumGPM," & System.Environment.NewLine &
                               "            NomGPM," & System.Environment.NewLine &
                               "            Nom," & System.Environment.NewLine &
                               "            IndPoidsNais," & System.Environment.NewLine &
                               "            TourPoitrine)" & System.Environment.NewLine &
                               "       VALUES" & System.Environment.NewLine &
                               "           (@CTranspl," & System.Environment.NewLine &
                               "            CONVERT(datetime, @TDNaiss, 102)," & System.Environment.NewLine &
                               "            @CAvort," & System.Environment.NewLine &
                               "            @CondVel," & System.Environment.NewLine &
                               "            @CJume," & System.Environment.NewLine &
                               "            @PoidNais," & System.Environment.NewLine &
                               "            @CodRacInit1," & System.Environment.NewLine &
                               "            @PdsRacInit1," & System.Environment.NewLine &
                               "            @CodRacInit2," & System.Environment.NewLine &
                               "            @PdsRacInit2," & System.Environment.NewLine &
                               "            @NomMerePor," & System.Environment.NewLine &
                               "            @NomMere," & System.Environment.NewLine &
                               "            @NomPere," & System.Environment.NewLine &
                               "            @CPNumMerePor," & System.Environment.NewLine &
                               "            @NumMerePor," & System.Environment.NewLine &
                               "            @CPNumMere," & System.Environment.NewLine &
                               "            @NumMere," & System.Environment.NewLine &
                               "            @CPNumPere," & System.Environment.NewLine &
                               "            @NumPere," & System.Environment.NewLine &
                               "            @CPBovin," & System.Environment.NewLine &
                               "            RTRIM(@Bovin)," & System.Environment.NewLine &
                               "            @RacMerePor," & System.Environment.NewLine &
                               "            @RacPere," & System.Environment.NewLine &
                               "            @RgVel," & System.Environment.NewLine &
                               "            @Race," & System.Environment.NewLine &
                               "            @Sexe," & System.Environment.NewLine &
                               "            @CPNaisseur," & System.Environment.NewLine &
                               "            @Naisseur," & System.Environment.NewLine &
                               "            @IndEcbCert," & System.Environment.NewLine &
                               "            @CodOrga," & System.Environment.NewLine &
                               "            @CPGPM," & System.Environment.NewLine &
                               "            @NumGPM," & System.Environment.NewLine &
                               "            @NomGPM," & System.Environment.NewLine &
                               "            @Nom," & System.Environment.NewLine &
                               "            @IndPoidsNais," & System.Environment.NewLine &
                               "            @TourPoitrine);" & System.Environment.NewLine & System.Environment.NewLine &
                               "	END" & System.Environment.NewLine & System.Environment.NewLine &
                               "END")
        End Sub
#End Region ' Evolutions de la version 5.15

    End Class
End Namespace
