Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Upgrade step that takes the schema from version 72 to version 73. The work is in
    ''' FillSqlCommands, which only queues SQL statements; it runs none of them itself.
    ''' </summary>
    Friend NotInheritable Class Version0072To0073Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments. The data worker, the checker and the two version numbers are all
        ''' fixed here, so each instance describes the same single step.
        ''' </summary>
        Public Sub New()
            ' The 72 and 73 are the version this step expects to find and the version it leaves
            ' behind. They must stay in line with the class name, or the step would be matched to
            ' the wrong schema state.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       72, 73)
        End Sub

        ''' <summary>
        ''' Queue order matters. Inside each Maj_ method, any table change is queued before the
        ''' procedure that uses it. The unique indexes come last, after all procedure rewrites.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' This widens DiffMontantMuse before the save procedure is rewritten to take a
            ' decimal(15, 3) for it. The column and the parameter then hold the same range.
            Maj_FacMuseTitre()
            ' This adds the TitreArticleFacultatif column and then rewrites the save procedure to
            ' read and write it.
            Maj_FacTypeCotisation()
            ' This only replaces the procedure body. No table or column changes here.
            Maj_ExtractCotisVolaille()
            ' A cotisation type can then hold at most one article row per ModeDecompte. Creating
            ' the index fails if the table already holds two rows with the same CdTypeCotisation
            ' and ModeDecompte. SQL Server unique indexes treat NULLs as equal, so two rows with
            ' the same type and a NULL ModeDecompte also count as duplicates.
            EnqueueCreateUniqueIndex("FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_uq", "CdTypeCotisation, ModeDecompte", "PRIMARY")
            ' A second, separate rule: a cotisation type may reference the same CdTarifArticle
            ' only once. It is checked apart from the index above. A row can pass one and still
            ' break the other, and any existing duplicate pair stops the index from being created.
            EnqueueCreateUniqueIndex("FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_uq2", "CdTypeCotisation, CdTarifArticle", "PRIMARY")
        End Sub

        ''' <summary>
        ''' Widens DiffMontantMuse and rewrites Action_FAC_MUSE_TITRE so its parameter takes the
        ''' same decimal(15, 3). The ALTER TABLE comes first. If the column were narrower than the
        ''' parameter, a value with more integer digits than the column allows would raise an
        ''' arithmetic overflow on insert or update. Extra decimal places would be rounded away
        ''' without error.
        ''' </summary>
        Private Sub Maj_FacMuseTitre()
            ' decimal(15, 3) keeps 12 digits before the point and 3 after. The largest value it
            ' holds is 999999999999.999, and 12.3456 is stored as 12.346.
            EnqueueWithInfo("ALTER TABLE dbo.FAC_MUSE_TITRE ALTER COLUMN DiffMontantMuse decimal(15, 3)")
            ' @MODE picks the action. 'I' inserts and returns the new key through @IdMuseTitre
            ' from SCOPE_IDENTITY(). 'U' rewrites the row with that key, 'D' deletes it, and any
            ' other value changes nothing. DtMaj has no parameter, because both the INSERT and the
            ' UPDATE stamp it with the server's GETDATE(). No parameter has a default, so every
            ' caller must pass all of them. The UPDATE sets every column, so callers must resend
            ' the fields they leave unchanged. @TotalHT and @TotalTTC stay decimal(8, 2), which
            ' tops out at 999999.99, while @ResteAPayer is decimal(15, 2).
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_MUSE_TITRE" & Environment.NewLine &
                            "      @MODE char(1)," & Environment.NewLine &
                            "      @IdMuseTitre int OUTPUT," & Environment.NewLine &
                            "      @CdComptabilite varchar(3)," & Environment.NewLine &
                            "  	  @TypeFacture char(1)," & Environment.NewLine &
                            "  	  @Exercice char(4)," & Environment.NewLine &
                            "      @NumTitre int," & Environment.NewLine &
                            "      @DtTitre datetime," & Environment.NewLine &
                            "      @TotalHT decimal(8, 2)," & Environment.NewLine &
                            "      @TotalTTC decimal(8, 2)," & Environment.NewLine &
                            "      @ResteAPayer decimal(15, 2)," & Environment.NewLine &
                            "      @NiveauRelance varchar(2)," & Environment.NewLine &
                            "      @DtDerniereRelance datetime ," & Environment.NewLine &
                            "      @IndicateurSynchroMuse tinyint," & Environment.NewLine &
                            "      @DiffMontantMuse decimal(15, 3)," & Environment.NewLine &
                            "      @TitreRecent bit," & Environment.NewLine &
                            "      @PaiementValideService bit," & Environment.NewLine &
                            "      @COETAB varchar(5)," & Environment.NewLine &
                            "      @COCOMP varchar(2)," & Environment.NewLine &
                            "      @TYLIQU varchar(2)," & Environment.NewLine &
                            "      @EXERCI smallint ," & Environment.NewLine &
                            "      @JOLIQU varchar(2)," & Environment.NewLine &
                            "      @NULIQU int," & Environment.NewLine &
                            "      @NUBORD varchar(15)," & Environment.NewLine &
                            "      @DASAIS datetime ," & Environment.NewLine &
                            "      @NUPRMA int," & Environment.NewLine &
                            "      @NUMAND int," & Environment.NewLine &
                            "      @REMAND int," & Environment.NewLine &
                            "      @COBILA varchar(10)," & Environment.NewLine &
                            "      @NATIER varchar(1)," & Environment.NewLine &
                            "      @COTIER varchar(15)," & Environment.NewLine &
                            "      @ANREMA smallint," & Environment.NewLine &
                            "      @TYMARC varchar(1)," & Environment.NewLine &
                            "      @NUMARC int," & Environment.NewLine &
                            "      @NUFACT varchar(20)," & Environment.NewLine &
                            "      @DAFACT datetime ," & Environment.NewLine &
                            "      @MONTTC decimal(15, 3) ," & Environment.NewLine &
                            "      @CODEVI varchar(3)," & Environment.NewLine &
                            "      @TACHAN decimal(10, 6) ," & Environment.NewLine &
                            "      @MOTTEU decimal(14, 2) ," & Environment.NewLine &
                            "      @DAECHE datetime," & Environment.NewLine &
                            "      @ZOUTI1 varchar(20)," & Environment.NewLine &
                            "      @ZOUTI2 varchar(20)," & Environment.NewLine &
                            "      @ZOUTI3 varchar(20)," & Environment.NewLine &
                            "      @STLIQU varchar(3)," & Environment.NewLine &
                            "      @AVANCE varchar(1)," & Environment.NewLine &
                            "      @DENULI smallint," & Environment.NewLine &
                            "      @NOLIGN smallint," & Environment.NewLine &
                            "      @MOHTLI decimal(15, 3) ," & Environment.NewLine &
                            "      @MOTTLI decimal(15, 3) ," & Environment.NewLine &
                            "      @MORETE decimal(15, 3) ," & Environment.NewLine &
                            "      @ZOCOCH varchar(1)," & Environment.NewLine &
                            "      @CLLIQU varchar(13)," & Environment.NewLine &
                            "      @TYCOMM varchar(2)," & Environment.NewLine &
                            "      @NUCOMM int," & Environment.NewLine &
                            "      @REOPRE varchar(15)," & Environment.NewLine &
                            "      @NUTIPA smallint ," & Environment.NewLine &
                            "      @TYTIRE varchar(2)," & Environment.NewLine &
                            "      @ARFACT datetime ," & Environment.NewLine &
                            "      @COBUDG varchar(15)," & Environment.NewLine &
                            "      @NUPIVE int," & Environment.NewLine &
                            "      @COREPA varchar(1)," & Environment.NewLine &
                            "      @DESTIN varchar(40)," & Environment.NewLine &
                            "      @LIBEL1 varchar(80)," & Environment.NewLine &
                            "      @LIBEL2 varchar(80)," & Environment.NewLine &
                            "      @LIBEL3 varchar(80)," & Environment.NewLine &
                            "      @LIBEL4 varchar(80)," & Environment.NewLine &
                            "      @LIBEL5 varchar(80)," & Environment.NewLine &
                            "      @CHPAPR tinyint," & Environment.NewLine &
                            "      @COCOEX varchar(10)," & Environment.NewLine &
                            "      @PIREEX tinyint," & Environment.NewLine &
                            "      @PODEST tinyint," & Environment.NewLine &
                            "      @PRINTE tinyint," & Environment.NewLine &
                            "      @DASEFA datetime," & Environment.NewLine &
                            "      @OBSERV varchar(80)," & Environment.NewLine &
                            "      @DELAI1 smallint," & Environment.NewLine &
                            "      @LIINMO tinyint," & Environment.NewLine &
                            "      @NUMAIM int," & Environment.NewLine &
                            "      @LIVIRE varchar(40)," & Environment.NewLine &
                            "      @NUCHEP varchar(8)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_MUSE_TITRE" & Environment.NewLine &
                            "                   (CdComptabilite," & Environment.NewLine &
                            "  	  				TypeFacture," & Environment.NewLine &
                            "  	  				Exercice," & Environment.NewLine &
                            "      				NumTitre," & Environment.NewLine &
                            "     	 			DtTitre," & Environment.NewLine &
                            "      				TotalHT," & Environment.NewLine &
                            "      				TotalTTC," & Environment.NewLine &
                            "      				ResteAPayer," & Environment.NewLine &
                            "      				NiveauRelance," & Environment.NewLine &
                            "      				DtDerniereRelance," & Environment.NewLine &
                            "      				IndicateurSynchroMuse," & Environment.NewLine &
                            "      				DiffMontantMuse," & Environment.NewLine &
                            "      				TitreRecent," & Environment.NewLine &
                            "      				PaiementValideService," & Environment.NewLine &
                            "      				DtMaj," & Environment.NewLine &
                            "      				COETAB," & Environment.NewLine &
                            "      				COCOMP," & Environment.NewLine &
                            "      				TYLIQU," & Environment.NewLine &
                            "      				EXERCI," & Environment.NewLine &
                            "      				JOLIQU," & Environment.NewLine &
                            "      				NULIQU," & Environment.NewLine &
                            "      				NUBORD," & Environment.NewLine &
                            "      				DASAIS," & Environment.NewLine &
                            "      				NUPRMA," & Environment.NewLine &
                            "      				NUMAND," & Environment.NewLine &
                            "      				REMAND," & Environment.NewLine &
                            "      				COBILA," & Environment.NewLine &
                            "      				NATIER," & Environment.NewLine &
                            "      				COTIER," & Environment.NewLine &
                            "      				ANREMA," & Environment.NewLine &
                            "      				TYMARC," & Environment.NewLine &
                            "      				NUMARC," & Environment.NewLine &
                            "      				NUFACT," & Environment.NewLine &
                            "      				DAFACT," & Environment.NewLine &
                            "      				MONTTC," & Environment.NewLine &
                            "      				CODEVI," & Environment.NewLine &
                            "      				TACHAN," & Environment.NewLine &
                            "      				MOTTEU," & Environment.NewLine &
                            "      				DAECHE," & Environment.NewLine &
                            "      				ZOUTI1," & Environment.NewLine &
                            "      				ZOUTI2," & Environment.NewLine &
                            "      				ZOUTI3," & Environment.NewLine &
                            "      				STLIQU," & Environment.NewLine &
                            "      				AVANCE," & Environment.NewLine &
                            "      				DENULI," & Environment.NewLine &
                            "      				NOLIGN," & Environment.NewLine &
                            "      				MOHTLI," & Environment.NewLine &
                            "      				MOTTLI," & Environment.NewLine &
                            "      				MORETE," & Environment.NewLine &
                            "      				ZOCOCH," & Environment.NewLine &
                            "      				CLLIQU," & Environment.NewLine &
                            "      				TYCOMM," & Environment.NewLine &
                            "      				NUCOMM," & Environment.NewLine &
                            "      				REOPRE," & Environment.NewLine &
                            "      				NUTIPA," & Environment.NewLine &
                            "      				TYTIRE," & Environment.NewLine &
                            "      				ARFACT," & Environment.NewLine &
                            "      				COBUDG," & Environment.NewLine &
                            "      				NUPIVE," & Environment.NewLine &
                            "      				COREPA," & Environment.NewLine &
                            "      				DESTIN," & Environment.NewLine &
                            "      				LIBEL1," & Environment.NewLine &
                            "      				LIBEL2," & Environment.NewLine &
                            "      				LIBEL3," & Environment.NewLine &
                            "      				LIBEL4," & Environment.NewLine &
                            "      				LIBEL5," & Environment.NewLine &
                            "      				CHPAPR," & Environment.NewLine &
                            "      				COCOEX," & Environment.NewLine &
                            "      				PIREEX," & Environment.NewLine &
                            "      				PODEST," & Environment.NewLine &
                            "      				PRINTE," & Environment.NewLine &
                            "      				DASEFA," & Environment.NewLine &
                            "      				OBSERV," & Environment.NewLine &
                            "      				DELAI1," & Environment.NewLine &
                            "      				LIINMO," & Environment.NewLine &
                            "      				NUMAIM," & Environment.NewLine &
                            "      				LIVIRE," & Environment.NewLine &
                            "      				NUCHEP)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdComptabilite," & Environment.NewLine &
                            "  	  				@TypeFacture," & Environment.NewLine &
                            "  	  				@Exercice," & Environment.NewLine &
                            "      				@NumTitre," & Environment.NewLine &
                            "     	 			@DtTitre," & Environment.NewLine &
                            "      				@TotalHT," & Environment.NewLine &
                            "      				@TotalTTC," & Environment.NewLine &
                            "      				@ResteAPayer," & Environment.NewLine &
                            "      				@NiveauRelance," & Environment.NewLine &
                            "      				@DtDerniereRelance," & Environment.NewLine &
                            "      				@IndicateurSynchroMuse," & Environment.NewLine &
                            "      				@DiffMontantMuse," & Environment.NewLine &
                            "      				@TitreRecent," & Environment.NewLine &
                            "      				@PaiementValideService," & Environment.NewLine &
                            "      				GETDATE()," & Environment.NewLine &
                            "      				@COETAB," & Environment.NewLine &
                            "      				@COCOMP," & Environment.NewLine &
                            "      				@TYLIQU," & Environment.NewLine &
                            "      				@EXERCI," & Environment.NewLine &
                            "      				@JOLIQU," & Environment.NewLine &
                            "      				@NULIQU," & Environment.NewLine &
                            "      				@NUBORD," & Environment.NewLine &
                            "      				@DASAIS," & Environment.NewLine &
                            "      				@NUPRMA," & Environment.NewLine &
                            "      				@NUMAND," & Environment.NewLine &
                            "      				@REMAND," & Environment.NewLine &
                            "      				@COBILA," & Environment.NewLine &
                            "      				@NATIER," & Environment.NewLine &
                            "      				@COTIER," & Environment.NewLine &
                            "      				@ANREMA," & Environment.NewLine &
                            "      				@TYMARC," & Environment.NewLine &
                            "      				@NUMARC," & Environment.NewLine &
                            "      				@NUFACT," & Environment.NewLine &
                            "      				@DAFACT," & Environment.NewLine &
                            "      				@MONTTC," & Environment.NewLine &
                            "      				@CODEVI," & Environment.NewLine &
                            "      				@TACHAN," & Environment.NewLine &
                            "      				@MOTTEU," & Environment.NewLine &
                            "      				@DAECHE," & Environment.NewLine &
                            "      				@ZOUTI1," & Environment.NewLine &
                            "      				@ZOUTI2," & Environment.NewLine &
                            "      				@ZOUTI3," & Environment.NewLine &
                            "      				@STLIQU," & Environment.NewLine &
                            "      				@AVANCE," & Environment.NewLine &
                            "      				@DENULI," & Environment.NewLine &
                            "      				@NOLIGN," & Environment.NewLine &
                            "      				@MOHTLI," & Environment.NewLine &
                            "      				@MOTTLI," & Environment.NewLine &
                            "      				@MORETE," & Environment.NewLine &
                            "      				@ZOCOCH," & Environment.NewLine &
                            "      				@CLLIQU," & Environment.NewLine &
                            "      				@TYCOMM," & Environment.NewLine &
                            "      				@NUCOMM," & Environment.NewLine &
                            "      				@REOPRE," & Environment.NewLine &
                            "      				@NUTIPA," & Environment.NewLine &
                            "      				@TYTIRE," & Environment.NewLine &
                            "      				@ARFACT," & Environment.NewLine &
                            "      				@COBUDG," & Environment.NewLine &
                            "      				@NUPIVE," & Environment.NewLine &
                            "      				@COREPA," & Environment.NewLine &
                            "      				@DESTIN," & Environment.NewLine &
                            "      				@LIBEL1," & Environment.NewLine &
                            "      				@LIBEL2," & Environment.NewLine &
                            "      				@LIBEL3," & Environment.NewLine &
                            "      				@LIBEL4," & Environment.NewLine &
                            "      				@LIBEL5," & Environment.NewLine &
                            "      				@CHPAPR," & Environment.NewLine &
                            "      				@COCOEX," & Environment.NewLine &
                            "      				@PIREEX," & Environment.NewLine &
                            "      				@PODEST," & Environment.NewLine &
                            "      				@PRINTE," & Environment.NewLine &
                            "      				@DASEFA," & Environment.NewLine &
                            "      				@OBSERV," & Environment.NewLine &
                            "      				@DELAI1," & Environment.NewLine &
                            "      				@LIINMO," & Environment.NewLine &
                            "      				@NUMAIM," & Environment.NewLine &
                            "      				@LIVIRE," & Environment.NewLine &
                            "      				@NUCHEP);" & Environment.NewLine &
                            "            SET @IdMuseTitre = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_MUSE_TITRE" & Environment.NewLine &
                            "            SET CdComptabilite=@CdComptabilite," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                Exercice=@Exercice," & Environment.NewLine &
                            "      			NumTitre=@NumTitre," & Environment.NewLine &
                            "     	 		DtTitre=@DtTitre," & Environment.NewLine &
                            "      			TotalHT=@TotalHT," & Environment.NewLine &
                            "      			TotalTTC=@TotalTTC," & Environment.NewLine &
                            "      			ResteAPayer=@ResteAPayer," & Environment.NewLine &
                            "      			NiveauRelance=@NiveauRelance," & Environment.NewLine &
                            "      			DtDerniereRelance=@DtDerniereRelance," & Environment.NewLine &
                            "      			IndicateurSynchroMuse=@IndicateurSynchroMuse," & Environment.NewLine &
                            "      			DiffMontantMuse=@DiffMontantMuse," & Environment.NewLine &
                            "      			TitreRecent=@TitreRecent," & Environment.NewLine &
                            "      			PaiementValideService=@PaiementValideService," & Environment.NewLine &
                            "      			DtMaj=GETDATE()," & Environment.NewLine &
                            "      			COETAB=@COETAB," & Environment.NewLine &
                            "      			COCOMP=@COCOMP," & Environment.NewLine &
                            "      			TYLIQU=@TYLIQU," & Environment.NewLine &
                            "      			EXERCI=@EXERCI," & Environment.NewLine &
                            "      			JOLIQU=@JOLIQU," & Environment.NewLine &
                            "      			NULIQU=@NULIQU," & Environment.NewLine &
                            "      			NUBORD=@NUBORD," & Environment.NewLine &
                            "      			DASAIS=@DASAIS," & Environment.NewLine &
                            "      			NUPRMA=@NUPRMA," & Environment.NewLine &
                            "      			NUMAND=@NUMAND," & Environment.NewLine &
                            "      			REMAND=@REMAND," & Environment.NewLine &
                            "      			COBILA=@COBILA," & Environment.NewLine &
                            "      			NATIER=@NATIER," & Environment.NewLine &
                            "      			COTIER=@COTIER," & Environment.NewLine &
                            "      			ANREMA=@ANREMA," & Environment.NewLine &
                            "      			TYMARC=@TYMARC," & Environment.NewLine &
                            "      			NUMARC=@NUMARC," & Environment.NewLine &
                            "      			NUFACT=@NUFACT," & Environment.NewLine &
                            "      			DAFACT=@DAFACT," & Environment.NewLine &
                            "      			MONTTC=@MONTTC," & Environment.NewLine &
                            "      			CODEVI=@CODEVI," & Environment.NewLine &
                            "      			TACHAN=@TACHAN," & Environment.NewLine &
                            "      			MOTTEU=@MOTTEU," & Environment.NewLine &
                            "      			DAECHE=@DAECHE," & Environment.NewLine &
                            "      			ZOUTI1=@ZOUTI1," & Environment.NewLine &
                            "      			ZOUTI2=@ZOUTI2," & Environment.NewLine &
                            "      			ZOUTI3=@ZOUTI3," & Environment.NewLine &
                            "      			STLIQU=@STLIQU," & Environment.NewLine &
                            "      			AVANCE=@AVANCE," & Environment.NewLine &
                            "      			DENULI=@DENULI," & Environment.NewLine &
                            "      			NOLIGN=@NOLIGN," & Environment.NewLine &
                            "      			MOHTLI=@MOHTLI," & Environment.NewLine &
                            "      			MOTTLI=@MOTTLI," & Environment.NewLine &
                            "      			MORETE=@MORETE," & Environment.NewLine &
                            "      			ZOCOCH=@ZOCOCH," & Environment.NewLine &
                            "      			CLLIQU=@CLLIQU," & Environment.NewLine &
                            "      			TYCOMM=@TYCOMM," & Environment.NewLine &
                            "      			NUCOMM=@NUCOMM," & Environment.NewLine &
                            "      			REOPRE=@REOPRE," & Environment.NewLine &
                            "      			NUTIPA=@NUTIPA," & Environment.NewLine &
                            "      			TYTIRE=@TYTIRE," & Environment.NewLine &
                            "      			ARFACT=@ARFACT," & Environment.NewLine &
                            "      			COBUDG=@COBUDG," & Environment.NewLine &
                            "      			NUPIVE=@NUPIVE," & Environment.NewLine &
                            "      			COREPA=@COREPA," & Environment.NewLine &
                            "      			DESTIN=@DESTIN," & Environment.NewLine &
                            "      			LIBEL1=@LIBEL1," & Environment.NewLine &
                            "      			LIBEL2=@LIBEL2," & Environment.NewLine &
                            "      			LIBEL3=@LIBEL3," & Environment.NewLine &
                            "      			LIBEL4=@LIBEL4," & Environment.NewLine &
                            "      			LIBEL5=@LIBEL5," & Environment.NewLine &
                            "      			CHPAPR=@CHPAPR," & Environment.NewLine &
                            "      			COCOEX=@COCOEX," & Environment.NewLine &
                            "      			PIREEX=@PIREEX," & Environment.NewLine &
                            "      			PODEST=@PODEST," & Environment.NewLine &
                            "      			PRINTE=@PRINTE," & Environment.NewLine &
                            "      			DASEFA=@DASEFA," & Environment.NewLine &
                            "      			OBSERV=@OBSERV," & Environment.NewLine &
                            "      			DELAI1=@DELAI1," & Environment.NewLine &
                            "      			LIINMO=@LIINMO," & Environment.NewLine &
                            "      			NUMAIM=@NUMAIM," & Environment.NewLine &
                            "      			LIVIRE=@LIVIRE," & Environment.NewLine &
                            "      			NUCHEP=@NUCHEP" & Environment.NewLine &
                            "            WHERE IdMuseTitre=@IdMuseTitre;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_MUSE_TITRE" & Environment.NewLine &
                            "            WHERE IdMuseTitre = @IdMuseTitre;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Adds the optional-article title to FAC_TYPE_COTISATION and makes the save procedure read
        ''' and write it. The column is created first because the rewritten INSERT and UPDATE name
        ''' it. SQL Server resolves the column names of an existing table when a procedure is
        ''' altered, so reversing the two steps would fail with an invalid column name.
        ''' </summary>
        Private Sub Maj_FacTypeCotisation()
            ' The new column is varchar(30), the same size as the @TitreArticleFacultatif
            ' parameter below. The two must change together.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "TitreArticleFacultatif", "varchar(30)", True)
            ' Like the invoice-title procedure, this one is rewritten in full. @MODE 'I' inserts
            ' and returns the key through @IdTypeCotisation, 'U' updates by that key, 'D' deletes
            ' by it, and any other value does nothing. @TitreArticleFacultatif is added last and
            ' has no default. Every caller must now pass it, as DBNull when there is no title, or
            ' the call fails with a missing-parameter error. A string longer than 30 characters
            ' passed to a varchar(30) parameter is cut to 30 by SQL Server rather than rejected.
            ' MinNbBovins and MaxNbBovins are decimal(8,2), so they accept up to 999999.99. The
            ' UPDATE sets every column from its parameter. A caller that means to change one field
            ' must still send the current values of all the others, or they are overwritten with
            ' whatever it passed, NULL included.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
                            "       @CdCampagne char(2)," & Environment.NewLine &
                            "       @Espece char(2)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
                            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                            "       @MinNbBovins decimal(8,2)," & Environment.NewLine &
                            "       @MaxNbBovins decimal(8,2)," & Environment.NewLine &
                            "       @Libelle varchar(100)," & Environment.NewLine &
                            "       @ModeSelection varchar(4)," & Environment.NewLine &
                            "       @DepartementSelection varchar(2)," & Environment.NewLine &
                            "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
                            "       @AvecRemboursementN98 bit," & Environment.NewLine &
                            "       @FranchiseRemboursementN98 int," & Environment.NewLine &
                            "       @DtRechActifOC datetime," & Environment.NewLine &
                            "       @OnlyActifsDtJour bit," & Environment.NewLine &
                            "       @AvecForfaitNotifElec bit," & Environment.NewLine &
                            "       @AvecCotisationCPB bit," & Environment.NewLine &
                            "       @AvecDocCircOC bit," & Environment.NewLine &
                            "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                            "       @AvecDetailVolaille bit," & Environment.NewLine &
                            "       @AvecFactBouclesN10 bit," & Environment.NewLine &
                            "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
                            "       @NbBovinsArrondi bit," & Environment.NewLine &
                            "       @AvecArticleFacultatif bit," & Environment.NewLine &
                            "       @CodeBarreVersion int," & Environment.NewLine &
                            "       @TitreArticleFacultatif varchar(30)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "                   (CdCampagne," & Environment.NewLine &
                            "                    Espece," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdPrestation," & Environment.NewLine &
                            "                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    MinNbBovins," & Environment.NewLine &
                            "                    MaxNbBovins," & Environment.NewLine &
                            "                    Libelle," & Environment.NewLine &
                            "                    ModeSelection," & Environment.NewLine &
                            "                    DepartementSelection," & Environment.NewLine &
                            "                    SousTypeCotisation," & Environment.NewLine &
                            "                    AvecRemboursementN98," & Environment.NewLine &
                            "                    FranchiseRemboursementN98," & Environment.NewLine &
                            "                    DtRechActifOC," & Environment.NewLine &
                            "                    OnlyActifsDtJour," & Environment.NewLine &
                            "                    AvecForfaitNotifElec," & Environment.NewLine &
                            "                    AvecCotisationCPB," & Environment.NewLine &
                            "                    AvecDocCircOC," & Environment.NewLine &
                            "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                    AvecDetailVolaille," & Environment.NewLine &
                            "                    AvecFactBouclesN10," & Environment.NewLine &
                            "                    AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                    NbBovinsArrondi," & Environment.NewLine &
                            "                    AvecArticleFacultatif," & Environment.NewLine &
                            "                    CodeBarreVersion," & Environment.NewLine &
                            "                    TitreArticleFacultatif)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdCampagne," & Environment.NewLine &
                            "                    @Espece," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdPrestation," & Environment.NewLine &
                            "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    @MinNbBovins," & Environment.NewLine &
                            "                    @MaxNbBovins," & Environment.NewLine &
                            "                    @Libelle," & Environment.NewLine &
                            "                    @ModeSelection," & Environment.NewLine &
                            "                    @DepartementSelection," & Environment.NewLine &
                            "                    @SousTypeCotisation," & Environment.NewLine &
                            "                    @AvecRemboursementN98," & Environment.NewLine &
                            "                    @FranchiseRemboursementN98," & Environment.NewLine &
                            "                    @DtRechActifOC," & Environment.NewLine &
                            "                    @OnlyActifsDtJour," & Environment.NewLine &
                            "                    @AvecForfaitNotifElec," & Environment.NewLine &
                            "                    @AvecCotisationCPB," & Environment.NewLine &
                            "                    @AvecDocCircOC," & Environment.NewLine &
                            "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                    @AvecDetailVolaille," & Environment.NewLine &
                            "                    @AvecFactBouclesN10," & Environment.NewLine &
                            "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                    @NbBovinsArrondi," & Environment.NewLine &
                            "                    @AvecArticleFacultatif," & Environment.NewLine &
                            "                    @CodeBarreVersion," & Environment.NewLine &
                            "                    @TitreArticleFacultatif);" & Environment.NewLine &
                            "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "            SET CdCampagne=@CdCampagne," & Environment.NewLine &
                            "                Espece=@Espece," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdPrestation=@CdPrestation," & Environment.NewLine &
                            "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                MinNbBovins=@MinNbBovins," & Environment.NewLine &
                            "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
                            "                Libelle=@Libelle," & Environment.NewLine &
                            "                ModeSelection=@ModeSelection," & Environment.NewLine &
                            "                DepartementSelection=@DepartementSelection," & Environment.NewLine &
                            "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
                            "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                            "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
                            "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
                            "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine &
                            "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine &
                            "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine &
                            "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                            "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                AvecDetailVolaille=@AvecDetailVolaille," & Environment.NewLine &
                            "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
                            "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                NbBovinsArrondi=@NbBovinsArrondi," & Environment.NewLine &
                            "                AvecArticleFacultatif=@AvecArticleFacultatif," & Environment.NewLine &
                            "                CodeBarreVersion=@CodeBarreVersion," & Environment.NewLine &
                            "                TitreArticleFacultatif=@TitreArticleFacultatif" & Environment.NewLine &
                            "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Rewrites the extraction that lists poultry herds due a contribution of a given type over
        ''' a period. The result is the rows of the EDE.belterex.V_CheptelAsTiers_DernierDet view for
        ''' the matching herds, sorted by NumTiers.
        ''' </summary>
        Private Sub Maj_ExtractCotisVolaille()
            ' A herd enters tmp_ListeVolaille when it has a row with Quantite above zero whose
            ' span overlaps the period: DtDebut on or before @DtMax, and DtFin empty or on or
            ' after @DtMin. For 1 Jan to 31 Mar, a row from 1 Dec to 15 Jan counts, but one
            ' starting 1 Apr does not. GROUP BY keeps one row per herd. With @AllowDoublon at 0,
            ' herds that already hold a FAC_COMPL_COTISATION row of this type drop out. With 1,
            ' the LEFT JOIN keeps such a herd once for each of those rows. A NULL @AllowDoublon or
            ' @FiltreCheptel returns no rows.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_extract_cheptel_for_cotisation_Volaille" & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @DtMin datetime," & Environment.NewLine &
                            "       @DtMax datetime," & Environment.NewLine &
                            "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                            "       @AllowDoublon bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_ListeVolaille /* Recherche éléments Cvo Volailles */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT v.Cheptel" & Environment.NewLine &
                            "         FROM dbo.CVO_LISTE_VOLAILLE v" & Environment.NewLine &
                            "         WHERE ((v.Quantite > 0)" & Environment.NewLine &
                            "            And (v.DtDebut<=@DtMax) AND ((v.DtFin IS NULL) OR (v.DtFin>=@DtMin)))" & Environment.NewLine &
                            "         GROUP BY v.Cheptel" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_ListeVolaille v" & Environment.NewLine &
                            "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & Environment.NewLine &
                            "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                            "         ON v.Cheptel=co.NumTiers" & Environment.NewLine &
                            "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                            "     SELECT c.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                            "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                            "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                            "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                            "     ORDER BY c.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
