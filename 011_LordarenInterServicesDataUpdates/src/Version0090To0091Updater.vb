Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
	''' <summary>
	''' Moves the schema from version 90 to 91. It adds nine payer name and address columns to
	''' dbo.FAC_MUSE_TITRE and rewrites dbo.Action_FAC_MUSE_TITRE so that its insert and update
	''' paths carry them.
	''' </summary>
	Friend NotInheritable Class Version0090To0091Updater
		Inherits BaseSqlServerUpdater
		''' <summary>
		''' The worker and checker are built fresh for this step, so nothing is shared with other
		''' updaters through this constructor.
		''' </summary>
		Public Sub New()
			' The 90 and 91 are the schema versions this step goes from and to. Changing either
			' makes this step apply to a different database state than the SQL below was written
			' for.
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 90, 91)
		End Sub


		''' <summary>
		''' Only one block of work is queued here. Further changes for version 91 belong in this
		''' method, after the current call, if they depend on the new columns.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
            ' Maj_FAC_MUSE_TITRE queues nine column additions and then one procedure rewrite, and
            ' this override adds no other commands for version 91. Every EnqueueCreateColumn call
            ' in that method passes False as its last argument. A new column added to this step
            ' should pass the same False as the others unless it is meant to be created
            ' differently.
            Maj_FAC_MUSE_TITRE()
        End Sub

		''' <summary>
		''' The columns are queued before the procedure. The ALTER PROCEDURE names these columns in
		''' its INSERT and UPDATE, and SQL Server rejects a procedure that names a column missing
		''' from an existing table. If the order were swapped, the ALTER would fail with an invalid
		''' column name error.
		''' </summary>
		Private Sub Maj_FAC_MUSE_TITRE()
            ' Each width here must match the matching parameter in the procedure below, for
            ' example RASOTI varchar(30) and @RASOTI varchar(30). SQL Server silently cuts a
            ' longer string passed to a varchar parameter. If a parameter were narrower than its
            ' column, a 40-character address sent to a 35-character parameter would lose 5
            ' characters with no error. If a parameter were wider than its column, the insert
            ' would fail on truncation instead.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "RASOTI", "varchar(30)", False)
            ' ADTIE1 to ADTIE5 all share varchar(35). Widening one means changing both the column
            ' and @ADTIEn, and the matching code in the caller.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "ADTIE1", "varchar(35)", False)
            ' In the procedure's INSERT, ADTIE2 is matched to its value by position, not by name.
            ' It sits at the same place in the column list as @ADTIE2 does in the VALUES list, and
            ' the two lists must keep the same order. Because ADTIE1 to ADTIE5 share one type,
            ' swapping @ADTIE2 and @ADTIE3 in only the VALUES list would store each value in the
            ' other's column, and SQL Server would raise no error.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "ADTIE2", "varchar(35)", False)
            ' In the UPDATE branch, each column is paired with its parameter by name, as in
            ' ADTIE3=@ADTIE3, so the order of the SET entries does not matter. Only the INSERT
            ' branch depends on two lists lining up. A new column therefore needs an entry at the
            ' same place in both the INSERT column list and its VALUES list, and an entry anywhere
            ' in the SET list.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "ADTIE3", "varchar(35)", False)
            ' The DELETE branch needs no change for ADTIE4 or any other new column, because it
            ' removes the whole row chosen by @IdMuseTitre. A 'U' or 'D' call whose @IdMuseTitre
            ' matches no row affects zero rows and raises no error, so the caller cannot tell from
            ' the procedure alone that nothing happened.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "ADTIE4", "varchar(35)", False)
            ' The UPDATE branch writes ADTIE5 and the other new columns on every 'U' call, not
            ' only when a value is given. For example, passing NULL for @ADTIE5 while updating a
            ' row that has a fifth line stored clears that column. An update must therefore resend
            ' every value it wants to keep.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "ADTIE5", "varchar(35)", False)
            ' COPOTI is five characters wide, the same as @COPOTI below. A longer value is cut to
            ' five characters when it is passed in.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "COPOTI", "varchar(5)", False)
            ' None of the new parameters, @VITIER included, has a default in the procedure. Once
            ' this step runs, a call to dbo.Action_FAC_MUSE_TITRE that does not supply all nine of
            ' them fails with a parameter-not-supplied error. The code that calls the procedure
            ' has to change together with this schema step.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "VITIER", "varchar(25)", False)
            ' PATIER is the last column, so in the procedure text it is the one entry without a
            ' trailing comma in four places. In the parameter list, @PATIER is followed by AS. In
            ' the INSERT, the column list and the VALUES list each close with a parenthesis after
            ' it. In the SET list, it is followed by WHERE. Adding a column after PATIER means
            ' adding a comma after it in all four places. Missing any one of them makes the ALTER
            ' PROCEDURE fail with a syntax error.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "PATIER", "varchar(20)", False)

            ' ALTER PROCEDURE replaces the whole stored body, so this text restates every
            ' parameter and all three branches, not only the new parts. Leaving out the 'D' branch
            ' here would remove deletion from the procedure. ALTER fails if the procedure does not
            ' exist yet, and it must be the first statement of its batch, so the string starts
            ' with it and holds nothing else. @MODE picks the branch. 'I' inserts a row and
            ' returns its new key in @IdMuseTitre through SCOPE_IDENTITY. 'U' and 'D' act on the
            ' row with that IdMuseTitre. Any other letter changes nothing. DtMaj is not a
            ' parameter; both 'I' and 'U' set it from the server clock with GETDATE().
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
           "      @NUCHEP varchar(8)," & Environment.NewLine &
           "      @RASOTI varchar(30)," & Environment.NewLine &
           "      @ADTIE1 varchar(35)," & Environment.NewLine &
           "      @ADTIE2 varchar(35)," & Environment.NewLine &
           "      @ADTIE3 varchar(35)," & Environment.NewLine &
           "      @ADTIE4 varchar(35)," & Environment.NewLine &
           "      @ADTIE5 varchar(35)," & Environment.NewLine &
           "      @COPOTI varchar(5)," & Environment.NewLine &
           "      @VITIER varchar(25)," & Environment.NewLine &
           "      @PATIER varchar(20)" & Environment.NewLine &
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
           "      				NUCHEP," & Environment.NewLine &
           "                    RASOTI," & Environment.NewLine &
           "                    ADTIE1," & Environment.NewLine &
           "                    ADTIE2," & Environment.NewLine &
           "                    ADTIE3," & Environment.NewLine &
           "                    ADTIE4," & Environment.NewLine &
           "                    ADTIE5," & Environment.NewLine &
           "                    COPOTI," & Environment.NewLine &
           "                    VITIER," & Environment.NewLine &
           "                    PATIER)" & Environment.NewLine &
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
           "      				@NUCHEP," & Environment.NewLine &
           "                    @RASOTI," & Environment.NewLine &
           "                    @ADTIE1," & Environment.NewLine &
           "                    @ADTIE2," & Environment.NewLine &
           "                    @ADTIE3," & Environment.NewLine &
           "                    @ADTIE4," & Environment.NewLine &
           "                    @ADTIE5," & Environment.NewLine &
           "                    @COPOTI," & Environment.NewLine &
           "                    @VITIER," & Environment.NewLine &
           "                    @PATIER);" & Environment.NewLine &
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
           "      			NUCHEP=@NUCHEP," & Environment.NewLine &
           "                RASOTI=@RASOTI," & Environment.NewLine &
           "                ADTIE1=@ADTIE1," & Environment.NewLine &
           "                ADTIE2=@ADTIE2," & Environment.NewLine &
           "                ADTIE3=@ADTIE3," & Environment.NewLine &
           "                ADTIE4=@ADTIE4," & Environment.NewLine &
           "                ADTIE5=@ADTIE5," & Environment.NewLine &
           "                COPOTI=@COPOTI," & Environment.NewLine &
           "                VITIER=@VITIER," & Environment.NewLine &
           "                PATIER=@PATIER" & Environment.NewLine &
           "            WHERE IdMuseTitre=@IdMuseTitre;" & Environment.NewLine &
           Environment.NewLine &
           "     IF (@MODE='D')" & Environment.NewLine &
           "            DELETE FROM dbo.FAC_MUSE_TITRE" & Environment.NewLine &
           "            WHERE IdMuseTitre = @IdMuseTitre;" & Environment.NewLine &
           Environment.NewLine &
           "END")
        End Sub
	End Class
End Namespace
