Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Update step from schema 155 to 156. It relabels reference values, applies one-off invoice
    ''' corrections, resets title synchronisation flags, drops FAC_MUSE_TITRE.TotalDiminutions and
    ''' redefines dbo.Action_FAC_MUSE_TITRE.
    ''' </summary>
    Friend NotInheritable Class Version0155To0156Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments and fixes all of the step's setup here. The base updater gets a
        ''' worker from InterServicesDataWorker.NewInstance(), a new InterServicesDataChecker, and
        ''' the source and target schema versions. This class never reads the worker or the checker
        ''' itself. It only queues SQL text through Enqueue, EnqueueWithInfo and EnqueueDropColumn,
        ''' which it calls but does not define. The queued commands are added by FillSqlCommands,
        ''' not by this constructor.
        ''' </summary>
        Public Sub New()
            ' The last two arguments, 155 and 156, match the versions in the class name.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 155, 156)
        End Sub

        ''' <summary>
        ''' Statements are added in the order of these calls, and within each method in the order
        ''' written. The ordering rules noted below each fall within a single method.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Runs first. It touches only dbo.REF_DIVERS, and neither later step reads or writes
            ' that table, so moving this call would not change what the others do. Its two INSERTs
            ' have no existence check. Running this step again on a database that already has the
            ' FASTAC and FASTAL rows for TL adds duplicates, or stops the update if a unique key
            ' covers those columns.
            MajTbRef()
            ' Runs before MajMuseTitre. Payments updated here still go through that step's
            ' clearing of DtConstatIncidentPaiement whenever their Origine is not SERV; payments
            ' deleted here are simply gone before it runs. The temporary procedure in this step is
            ' created, executed and dropped before the method returns. Its CREATE PROCEDURE names
            ' the tmp schema, so that schema must already exist on the target database. All ids
            ' are fixed values, so on another database these statements change nothing or hit
            ' unrelated rows.
            CorrectionFacturesIndividuelles()
            ' Must stay last. It drops FAC_MUSE_TITRE.TotalDiminutions and ends by redefining
            ' dbo.Action_FAC_MUSE_TITRE without that column or parameter. Any statement queued
            ' after this call that names TotalDiminutions would fail on an unknown column. Once
            ' this step has run, a caller of the procedure that still passes @TotalDiminutions
            ' gets an error from SQL Server, because the procedure no longer declares that
            ' parameter.
            MajMuseTitre()
        End Sub

#Region "Mise à jour des tables et valeurs de référence"

        ''' <summary>
        ''' Reference labels in dbo.REF_DIVERS, identified by the pair CodeRef and ValRef.
        ''' </summary>
        Private Sub MajTbRef()

            ' Matches on both CodeRef and ValRef. If no such row exists, nothing is relabelled and
            ' no error is raised.
            Enqueue("UPDATE dbo.REF_DIVERS SET LibRef='Diminution recette' WHERE ((CodeRef='FATYPA') AND (ValRef='Z'));")

            ' No existence check guards this insert. If a FASTAC row with value TL is already
            ' present, this adds a second one, or fails if a unique key covers those columns.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','TL','Tit. part. payé et rel.');")

            ' Same value TL as the FASTAC row above, with the label written out in full; if one
            ' wording changes, change the other to match.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','TL','Titre payé partiellement et relancé');")

        End Sub

#End Region

#Region "Corrections factures individuelles"

        ''' <summary>
        ''' Each statement fixes the invoice named in the comment above it and is keyed on fixed
        ''' ids, so it only fits the database those ids come from. An UPDATE or DELETE whose id is
        ''' absent changes nothing and reports no error. The INSERTs inside the temporary procedure
        ''' have no existence check and add rows every time they run.
        ''' </summary>
        Private Sub CorrectionFacturesIndividuelles()

            'Facture 1304/0808 (1757)
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=92.4 WHERE IdPaiement=659;")

            'Facture 1811/1051 (19780)
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=31.1 WHERE IdPaiement=75942;")

            'Facture 1910/1612 (26368)
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=84 WHERE IdPaiement=1238;")

            'Facture 1910/1904 (26368)
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=62.19 WHERE IdPaiement=75944;")

            'Facture 2101/3222 (51965)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=172229;")

            'Facture 2103/2574 (52273)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=172226;")

            'Facture 2103/2884 (52273)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=138111;")

            'Facture 2103/2888 (52273)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=172228;")

            'Facture 2103/3183 (52273)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=172227;")

            'Facture 2103/3186 (52273)
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=172225;")

            'Facture 2105/1134 (54332)
            Enqueue("EXEC dbo.Action_FAC_CATEGORIE_ARTICLE @MODE = 'I', @IdCategorie = 'REGUL', @CdOrganisme = 'CARAE', @LibCategorie = 'Produits de régularisation'")

            'Facture 2105/1134 (54332)
            Enqueue("EXEC dbo.Action_FAC_REFERENCE_ARTICLES @MODE = 'I', @IdReference = 'TVA_OC', @CdCategorie = 'REGUL', @CdOrganisme = 'CARAE', @LibReference = 'Régularisation TVA - Ovins/Caprins', @RefFournisseur = NULL, @TypeSpecial = NULL, @EstArticleCotisation = 1, @CdOffreService = NULL, @CodeExterne = NULL")

            'Facture 2105/1134 (54332)
            Enqueue("EXEC dbo.Action_FAC_TARIF_ARTICLE @MODE = 'I', @IdTarifArticle = NULL, @CdOrganisme = 'CARAE', @Libelle = 'Régularisation TVA - Ovins/Caprins', @MontantUnitHT = 0.01, @DtDebValidite = '01-01-2013', @DtFinValidite = '31-12-2013', @CdCategorie = 'REGUL', @CdReference = 'TVA_OC', @Remisable = 0, @CdCompteBudgetaire = 46, @CdCompteAnalytique = 64, @CdSecteurTva = 9, @IdentifiantTechnique = NULL, @RythmeFacturation = 'P'")

            'Facture 2105/1134 (54332)
            EnqueueWithInfo("CREATE PROCEDURE tmp.sp_AddTypeCotisArticle" & Environment.NewLine &
                                "AS" & Environment.NewLine &
                                "BEGIN" & Environment.NewLine &
                                Environment.NewLine &
                                "  DECLARE @IdTarif int;" & Environment.NewLine &
                                Environment.NewLine &
                                "  SET @IdTarif = (SELECT IdTarifArticle" & Environment.NewLine &
                                "                  FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                                "                  WHERE ((CdOrganisme='CARAE') AND (CdCategorie='REGUL') AND (CdReference='TVA_OC')));" & Environment.NewLine &
                                Environment.NewLine &
                                "  INSERT INTO dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                                "  	(CdTypeCotisation," & Environment.NewLine &
                                "     ModeDecompte," & Environment.NewLine &
                                "     CdTarifArticle," & Environment.NewLine &
                                "     QuantiteFixe," & Environment.NewLine &
                                "     Facultatif," & Environment.NewLine &
                                "     FacultatifActive)" & Environment.NewLine &
                                "  VALUES" & Environment.NewLine &
                                "    (59," & Environment.NewLine &
                                "     'REMI'," & Environment.NewLine &
                                "     @IdTarif," & Environment.NewLine &
                                "     NULL," & Environment.NewLine &
                                "     0," & Environment.NewLine &
                                "     0);" & Environment.NewLine &
                                Environment.NewLine &
                                "  INSERT INTO dbo.FAC_ARTICLE" & Environment.NewLine &
                                "    (CdFacture," & Environment.NewLine &
                                "     NbElement," & Environment.NewLine &
                                "     CdTarifArticle," & Environment.NewLine &
                                "     Observations," & Environment.NewLine &
                                "     TauxRemise)" & Environment.NewLine &
                                "  VALUES" & Environment.NewLine &
                                "    (114797," & Environment.NewLine &
                                "     4," & Environment.NewLine &
                                "     @IdTarif," & Environment.NewLine &
                                "     NULL," & Environment.NewLine &
                                "     0);" & Environment.NewLine &
                                Environment.NewLine &
                                "END")
            ' The temporary procedure looks up the IdTarifArticle just assigned to the CARAE /
            ' REGUL / TVA_OC tarif. The EXEC above passes @IdTarifArticle = NULL, so that id is
            ' not known in advance. CREATE PROCEDURE has to be the first statement of its batch,
            ' which is why it is its own command before this EXEC. If the lookup finds no row,
            ' @IdTarif is NULL and both inserts receive NULL; if it finds several, the SET raises
            ' an error. The category, reference and tarif EXECs above each use the code set up by
            ' the previous one (REGUL, then TVA_OC), so keep them in that order and before this
            ' call.
            Enqueue("EXEC tmp.sp_AddTypeCotisArticle;")
            ' Dropped right after use. While the procedure still exists in tmp, a second run of
            ' its CREATE would fail.
            Enqueue("DROP PROCEDURE tmp.sp_AddTypeCotisArticle;")
            ' The quantity 4 matches the NbElement of 4 in the FAC_ARTICLE row inserted by the
            ' temporary procedure, so change both together. At the tarif's unit price of 0.01, 4
            ' units come to 0.04 excluding tax.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecRemise=1, QuantiteRemise=4  WHERE IdComplCotisation=69541;")

            'Facture 2105/3142 (54813)
            Enqueue("DELETE FROM dbo.FAC_DIMINUTION WHERE IdDiminution=39;")
            ' Second of the two statements for invoice 2105/3142; the first removes the diminution
            ' with id 39. Each DELETE is keyed on its own id, so one can succeed while the other
            ' finds no row. This is the last statement the method queues. Any correction appended
            ' below it still runs before the title resets and before TotalDiminutions is dropped
            ' in MajMuseTitre.
            Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=176124;")

        End Sub

#End Region

#Region "Mise à jour de FAC_MUSE_TITRE"

        ''' <summary>
        ''' Flags titles for resynchronisation, clears the related invoice adjustments and payment
        ''' incident dates, then removes TotalDiminutions from the table and from its procedure.
        ''' </summary>
        Private Sub MajMuseTitre()

            ' A NULL TotalDiminutions does not satisfy <> 0, so those titles keep their current
            ' flag.
            Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE TotalDiminutions <> 0;")
            ' Resets titles whose difference exceeds half a unit either way. 0.51 and -0.6 are
            ' reset; 0.5, -0.5 and NULL are not. Rows already set to 0 by the line above are
            ' simply written again.
            Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE ((DiffMontantMuse > 0.5) OR (DiffMontantMuse < -0.5));")
            ' Clears AjustementSuiteTitre on invoices linked to any title now flagged 0, including
            ' titles that were already 0 before this step. It must therefore follow the two resets
            ' above. The inner join leaves invoices with a NULL or unmatched CdMuseTitre
            ' untouched.
            Enqueue("UPDATE dbo.FAC_FACTURE SET AjustementSuiteTitre=NULL FROM dbo.FAC_FACTURE f INNER JOIN dbo.FAC_MUSE_TITRE t ON (t.IdMuseTitre = f.CdMuseTitre)  WHERE t.IndicateurSynchroMuse=0;")
            ' Origine <> 'SERV' also skips rows whose Origine is NULL, so those keep their
            ' DtConstatIncidentPaiement.
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET DtConstatIncidentPaiement=NULL WHERE Origine<>'SERV';")
            ' Must stay after the UPDATE that filters on TotalDiminutions, which reads the column
            ' before it is removed. In the other order that UPDATE would fail on an unknown
            ' column.
            EnqueueDropColumn("dbo", "FAC_MUSE_TITRE", "TotalDiminutions", True)

            ' Redefines the procedure with TotalDiminutions left out of every list. Once the
            ' column is dropped above, naming it or a parameter for it here would make the ALTER
            ' fail. No parameter has a default, so every caller must pass them all. MODE 'U'
            ' overwrites every column, so a caller changing one field must still pass the current
            ' values of all the others. DtMaj never comes from the caller: both insert and update
            ' set it to GETDATE(). After an insert, @IdMuseTitre returns SCOPE_IDENTITY(), the
            ' identity produced in this procedure's own scope, so identities generated by triggers
            ' do not leak into it. A MODE other than 'I', 'U' or 'D' does nothing and raises no
            ' error. The same is true of an update or delete whose id matches no row. The declared
            ' sizes bound the amounts: @TotalHT and @TotalTTC as decimal(8, 2) hold at most
            ' 999999.99, so 1000000.00 fails with an arithmetic overflow, while @ResteAPayer at
            ' decimal(15, 2) takes far larger values.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_MUSE_TITRE" & Environment.NewLine & _
                                "      @MODE char(1)," & Environment.NewLine & _
                                "      @IdMuseTitre int OUTPUT," & Environment.NewLine & _
                                "      @CdComptabilite varchar(3)," & Environment.NewLine & _
                                "  	  @TypeFacture char(1)," & Environment.NewLine & _
                                "  	  @Exercice char(4)," & Environment.NewLine & _
                                "      @NumTitre int," & Environment.NewLine & _
                                "      @DtTitre datetime," & Environment.NewLine & _
                                "      @TotalHT decimal(8, 2)," & Environment.NewLine & _
                                "      @TotalTTC decimal(8, 2)," & Environment.NewLine & _
                                "      @ResteAPayer decimal(15, 2)," & Environment.NewLine & _
                                "      @NiveauRelance varchar(2)," & Environment.NewLine & _
                                "      @DtDerniereRelance datetime ," & Environment.NewLine & _
                                "      @IndicateurSynchroMuse tinyint," & Environment.NewLine & _
                                "      @DiffMontantMuse decimal(15, 3)," & Environment.NewLine & _
                                "      @TitreRecent bit," & Environment.NewLine & _
                                "      @PaiementValideService bit," & Environment.NewLine & _
                                "      @COETAB varchar(5)," & Environment.NewLine & _
                                "      @COCOMP varchar(2)," & Environment.NewLine & _
                                "      @TYLIQU varchar(2)," & Environment.NewLine & _
                                "      @EXERCI smallint ," & Environment.NewLine & _
                                "      @JOLIQU varchar(2)," & Environment.NewLine & _
                                "      @NULIQU int," & Environment.NewLine & _
                                "      @NUBORD varchar(15)," & Environment.NewLine & _
                                "      @DASAIS datetime ," & Environment.NewLine & _
                                "      @NUPRMA int," & Environment.NewLine & _
                                "      @NUMAND int," & Environment.NewLine & _
                                "      @REMAND int," & Environment.NewLine & _
                                "      @COBILA varchar(10)," & Environment.NewLine & _
                                "      @NATIER varchar(1)," & Environment.NewLine & _
                                "      @COTIER varchar(15)," & Environment.NewLine & _
                                "      @ANREMA smallint," & Environment.NewLine & _
                                "      @TYMARC varchar(1)," & Environment.NewLine & _
                                "      @NUMARC int," & Environment.NewLine & _
                                "      @NUFACT varchar(20)," & Environment.NewLine & _
                                "      @DAFACT datetime ," & Environment.NewLine & _
                                "      @MONTTC decimal(15, 3) ," & Environment.NewLine & _
                                "      @CODEVI varchar(3)," & Environment.NewLine & _
                                "      @TACHAN decimal(10, 6) ," & Environment.NewLine & _
                                "      @MOTTEU decimal(14, 2) ," & Environment.NewLine & _
                                "      @DAECHE datetime," & Environment.NewLine & _
                                "      @ZOUTI1 varchar(20)," & Environment.NewLine & _
                                "      @ZOUTI2 varchar(20)," & Environment.NewLine & _
                                "      @ZOUTI3 varchar(20)," & Environment.NewLine & _
                                "      @STLIQU varchar(3)," & Environment.NewLine & _
                                "      @AVANCE varchar(1)," & Environment.NewLine & _
                                "      @DENULI smallint," & Environment.NewLine & _
                                "      @NOLIGN smallint," & Environment.NewLine & _
                                "      @MOHTLI decimal(15, 3) ," & Environment.NewLine & _
                                "      @MOTTLI decimal(15, 3) ," & Environment.NewLine & _
                                "      @MORETE decimal(15, 3) ," & Environment.NewLine & _
                                "      @ZOCOCH varchar(1)," & Environment.NewLine & _
                                "      @CLLIQU varchar(13)," & Environment.NewLine & _
                                "      @TYCOMM varchar(2)," & Environment.NewLine & _
                                "      @NUCOMM int," & Environment.NewLine & _
                                "      @REOPRE varchar(15)," & Environment.NewLine & _
                                "      @NUTIPA smallint ," & Environment.NewLine & _
                                "      @TYTIRE varchar(2)," & Environment.NewLine & _
                                "      @ARFACT datetime ," & Environment.NewLine & _
                                "      @COBUDG varchar(15)," & Environment.NewLine & _
                                "      @NUPIVE int," & Environment.NewLine & _
                                "      @COREPA varchar(1)," & Environment.NewLine & _
                                "      @DESTIN varchar(40)," & Environment.NewLine & _
                                "      @LIBEL1 varchar(80)," & Environment.NewLine & _
                                "      @LIBEL2 varchar(80)," & Environment.NewLine & _
                                "      @LIBEL3 varchar(80)," & Environment.NewLine & _
                                "      @LIBEL4 varchar(80)," & Environment.NewLine & _
                                "      @LIBEL5 varchar(80)," & Environment.NewLine & _
                                "      @CHPAPR tinyint," & Environment.NewLine & _
                                "      @COCOEX varchar(10)," & Environment.NewLine & _
                                "      @PIREEX tinyint," & Environment.NewLine & _
                                "      @PODEST tinyint," & Environment.NewLine & _
                                "      @PRINTE tinyint," & Environment.NewLine & _
                                "      @DASEFA datetime," & Environment.NewLine & _
                                "      @OBSERV varchar(80)," & Environment.NewLine & _
                                "      @DELAI1 smallint," & Environment.NewLine & _
                                "      @LIINMO tinyint," & Environment.NewLine & _
                                "      @NUMAIM int," & Environment.NewLine & _
                                "      @LIVIRE varchar(40)," & Environment.NewLine & _
                                "      @NUCHEP varchar(8)," & Environment.NewLine & _
                                "      @RASOTI varchar(30)," & Environment.NewLine & _
                                "      @ADTIE1 varchar(35)," & Environment.NewLine & _
                                "      @ADTIE2 varchar(35)," & Environment.NewLine & _
                                "      @ADTIE3 varchar(35)," & Environment.NewLine & _
                                "      @ADTIE4 varchar(35)," & Environment.NewLine & _
                                "      @ADTIE5 varchar(35)," & Environment.NewLine & _
                                "      @COPOTI varchar(5)," & Environment.NewLine & _
                                "      @VITIER varchar(25)," & Environment.NewLine & _
                                "      @PATIER varchar(20)" & Environment.NewLine & _
                                "AS" & Environment.NewLine & _
                                "BEGIN" & Environment.NewLine & _
                                "     IF (@MODE='I')" & Environment.NewLine & _
                                "            BEGIN" & Environment.NewLine & _
                                "            INSERT INTO dbo.FAC_MUSE_TITRE" & Environment.NewLine & _
                                "                   (CdComptabilite," & Environment.NewLine & _
                                "  	  				TypeFacture," & Environment.NewLine & _
                                "  	  				Exercice," & Environment.NewLine & _
                                "      				NumTitre," & Environment.NewLine & _
                                "     	 			DtTitre," & Environment.NewLine & _
                                "      				TotalHT," & Environment.NewLine & _
                                "      				TotalTTC," & Environment.NewLine & _
                                "      				ResteAPayer," & Environment.NewLine & _
                                "      				NiveauRelance," & Environment.NewLine & _
                                "      				DtDerniereRelance," & Environment.NewLine & _
                                "      				IndicateurSynchroMuse," & Environment.NewLine & _
                                "      				DiffMontantMuse," & Environment.NewLine & _
                                "      				TitreRecent," & Environment.NewLine & _
                                "      				PaiementValideService," & Environment.NewLine & _
                                "      				DtMaj," & Environment.NewLine & _
                                "      				COETAB," & Environment.NewLine & _
                                "      				COCOMP," & Environment.NewLine & _
                                "      				TYLIQU," & Environment.NewLine & _
                                "      				EXERCI," & Environment.NewLine & _
                                "      				JOLIQU," & Environment.NewLine & _
                                "      				NULIQU," & Environment.NewLine & _
                                "      				NUBORD," & Environment.NewLine & _
                                "      				DASAIS," & Environment.NewLine & _
                                "      				NUPRMA," & Environment.NewLine & _
                                "      				NUMAND," & Environment.NewLine & _
                                "      				REMAND," & Environment.NewLine & _
                                "      				COBILA," & Environment.NewLine & _
                                "      				NATIER," & Environment.NewLine & _
                                "      				COTIER," & Environment.NewLine & _
                                "      				ANREMA," & Environment.NewLine & _
                                "      				TYMARC," & Environment.NewLine & _
                                "      				NUMARC," & Environment.NewLine & _
                                "      				NUFACT," & Environment.NewLine & _
                                "      				DAFACT," & Environment.NewLine & _
                                "      				MONTTC," & Environment.NewLine & _
                                "      				CODEVI," & Environment.NewLine & _
                                "      				TACHAN," & Environment.NewLine & _
                                "      				MOTTEU," & Environment.NewLine & _
                                "      				DAECHE," & Environment.NewLine & _
                                "      				ZOUTI1," & Environment.NewLine & _
                                "      				ZOUTI2," & Environment.NewLine & _
                                "      				ZOUTI3," & Environment.NewLine & _
                                "      				STLIQU," & Environment.NewLine & _
                                "      				AVANCE," & Environment.NewLine & _
                                "      				DENULI," & Environment.NewLine & _
                                "      				NOLIGN," & Environment.NewLine & _
                                "      				MOHTLI," & Environment.NewLine & _
                                "      				MOTTLI," & Environment.NewLine & _
                                "      				MORETE," & Environment.NewLine & _
                                "      				ZOCOCH," & Environment.NewLine & _
                                "      				CLLIQU," & Environment.NewLine & _
                                "      				TYCOMM," & Environment.NewLine & _
                                "      				NUCOMM," & Environment.NewLine & _
                                "      				REOPRE," & Environment.NewLine & _
                                "      				NUTIPA," & Environment.NewLine & _
                                "      				TYTIRE," & Environment.NewLine & _
                                "      				ARFACT," & Environment.NewLine & _
                                "      				COBUDG," & Environment.NewLine & _
                                "      				NUPIVE," & Environment.NewLine & _
                                "      				COREPA," & Environment.NewLine & _
                                "      				DESTIN," & Environment.NewLine & _
                                "      				LIBEL1," & Environment.NewLine & _
                                "      				LIBEL2," & Environment.NewLine & _
                                "      				LIBEL3," & Environment.NewLine & _
                                "      				LIBEL4," & Environment.NewLine & _
                                "      				LIBEL5," & Environment.NewLine & _
                                "      				CHPAPR," & Environment.NewLine & _
                                "      				COCOEX," & Environment.NewLine & _
                                "      				PIREEX," & Environment.NewLine & _
                                "      				PODEST," & Environment.NewLine & _
                                "      				PRINTE," & Environment.NewLine & _
                                "      				DASEFA," & Environment.NewLine & _
                                "      				OBSERV," & Environment.NewLine & _
                                "      				DELAI1," & Environment.NewLine & _
                                "      				LIINMO," & Environment.NewLine & _
                                "      				NUMAIM," & Environment.NewLine & _
                                "      				LIVIRE," & Environment.NewLine & _
                                "      				NUCHEP," & Environment.NewLine & _
                                "                    RASOTI," & Environment.NewLine & _
                                "                    ADTIE1," & Environment.NewLine & _
                                "                    ADTIE2," & Environment.NewLine & _
                                "                    ADTIE3," & Environment.NewLine & _
                                "                    ADTIE4," & Environment.NewLine & _
                                "                    ADTIE5," & Environment.NewLine & _
                                "                    COPOTI," & Environment.NewLine & _
                                "                    VITIER," & Environment.NewLine & _
                                "                    PATIER)" & Environment.NewLine & _
                                "            VALUES" & Environment.NewLine & _
                                "                   (@CdComptabilite," & Environment.NewLine & _
                                "  	  				@TypeFacture," & Environment.NewLine & _
                                "  	  				@Exercice," & Environment.NewLine & _
                                "      				@NumTitre," & Environment.NewLine & _
                                "     	 			@DtTitre," & Environment.NewLine & _
                                "      				@TotalHT," & Environment.NewLine & _
                                "      				@TotalTTC," & Environment.NewLine & _
                                "      				@ResteAPayer," & Environment.NewLine & _
                                "      				@NiveauRelance," & Environment.NewLine & _
                                "      				@DtDerniereRelance," & Environment.NewLine & _
                                "      				@IndicateurSynchroMuse," & Environment.NewLine & _
                                "      				@DiffMontantMuse," & Environment.NewLine & _
                                "      				@TitreRecent," & Environment.NewLine & _
                                "      				@PaiementValideService," & Environment.NewLine & _
                                "      				GETDATE()," & Environment.NewLine & _
                                "      				@COETAB," & Environment.NewLine & _
                                "      				@COCOMP," & Environment.NewLine & _
                                "      				@TYLIQU," & Environment.NewLine & _
                                "      				@EXERCI," & Environment.NewLine & _
                                "      				@JOLIQU," & Environment.NewLine & _
                                "      				@NULIQU," & Environment.NewLine & _
                                "      				@NUBORD," & Environment.NewLine & _
                                "      				@DASAIS," & Environment.NewLine & _
                                "      				@NUPRMA," & Environment.NewLine & _
                                "      				@NUMAND," & Environment.NewLine & _
                                "      				@REMAND," & Environment.NewLine & _
                                "      				@COBILA," & Environment.NewLine & _
                                "      				@NATIER," & Environment.NewLine & _
                                "      				@COTIER," & Environment.NewLine & _
                                "      				@ANREMA," & Environment.NewLine & _
                                "      				@TYMARC," & Environment.NewLine & _
                                "      				@NUMARC," & Environment.NewLine & _
                                "      				@NUFACT," & Environment.NewLine & _
                                "      				@DAFACT," & Environment.NewLine & _
                                "      				@MONTTC," & Environment.NewLine & _
                                "      				@CODEVI," & Environment.NewLine & _
                                "      				@TACHAN," & Environment.NewLine & _
                                "      				@MOTTEU," & Environment.NewLine & _
                                "      				@DAECHE," & Environment.NewLine & _
                                "      				@ZOUTI1," & Environment.NewLine & _
                                "      				@ZOUTI2," & Environment.NewLine & _
                                "      				@ZOUTI3," & Environment.NewLine & _
                                "      				@STLIQU," & Environment.NewLine & _
                                "      				@AVANCE," & Environment.NewLine & _
                                "      				@DENULI," & Environment.NewLine & _
                                "      				@NOLIGN," & Environment.NewLine & _
                                "      				@MOHTLI," & Environment.NewLine & _
                                "      				@MOTTLI," & Environment.NewLine & _
                                "      				@MORETE," & Environment.NewLine & _
                                "      				@ZOCOCH," & Environment.NewLine & _
                                "      				@CLLIQU," & Environment.NewLine & _
                                "      				@TYCOMM," & Environment.NewLine & _
                                "      				@NUCOMM," & Environment.NewLine & _
                                "      				@REOPRE," & Environment.NewLine & _
                                "      				@NUTIPA," & Environment.NewLine & _
                                "      				@TYTIRE," & Environment.NewLine & _
                                "      				@ARFACT," & Environment.NewLine & _
                                "      				@COBUDG," & Environment.NewLine & _
                                "      				@NUPIVE," & Environment.NewLine & _
                                "      				@COREPA," & Environment.NewLine & _
                                "      				@DESTIN," & Environment.NewLine & _
                                "      				@LIBEL1," & Environment.NewLine & _
                                "      				@LIBEL2," & Environment.NewLine & _
                                "      				@LIBEL3," & Environment.NewLine & _
                                "      				@LIBEL4," & Environment.NewLine & _
                                "      				@LIBEL5," & Environment.NewLine & _
                                "      				@CHPAPR," & Environment.NewLine & _
                                "      				@COCOEX," & Environment.NewLine & _
                                "      				@PIREEX," & Environment.NewLine & _
                                "      				@PODEST," & Environment.NewLine & _
                                "      				@PRINTE," & Environment.NewLine & _
                                "      				@DASEFA," & Environment.NewLine & _
                                "      				@OBSERV," & Environment.NewLine & _
                                "      				@DELAI1," & Environment.NewLine & _
                                "      				@LIINMO," & Environment.NewLine & _
                                "      				@NUMAIM," & Environment.NewLine & _
                                "      				@LIVIRE," & Environment.NewLine & _
                                "      				@NUCHEP," & Environment.NewLine & _
                                "                    @RASOTI," & Environment.NewLine & _
                                "                    @ADTIE1," & Environment.NewLine & _
                                "                    @ADTIE2," & Environment.NewLine & _
                                "                    @ADTIE3," & Environment.NewLine & _
                                "                    @ADTIE4," & Environment.NewLine & _
                                "                    @ADTIE5," & Environment.NewLine & _
                                "                    @COPOTI," & Environment.NewLine & _
                                "                    @VITIER," & Environment.NewLine & _
                                "                    @PATIER);" & Environment.NewLine & _
                                "            SET @IdMuseTitre = SCOPE_IDENTITY();" & Environment.NewLine & _
                                "            END" & Environment.NewLine & _
                                Environment.NewLine & _
                                "     IF (@MODE='U')" & Environment.NewLine & _
                                "            UPDATE dbo.FAC_MUSE_TITRE" & Environment.NewLine & _
                                "            SET CdComptabilite=@CdComptabilite," & Environment.NewLine & _
                                "                TypeFacture=@TypeFacture," & Environment.NewLine & _
                                "                Exercice=@Exercice," & Environment.NewLine & _
                                "      			NumTitre=@NumTitre," & Environment.NewLine & _
                                "     	 		DtTitre=@DtTitre," & Environment.NewLine & _
                                "      			TotalHT=@TotalHT," & Environment.NewLine & _
                                "      			TotalTTC=@TotalTTC," & Environment.NewLine & _
                                "      			ResteAPayer=@ResteAPayer," & Environment.NewLine & _
                                "      			NiveauRelance=@NiveauRelance," & Environment.NewLine & _
                                "      			DtDerniereRelance=@DtDerniereRelance," & Environment.NewLine & _
                                "      			IndicateurSynchroMuse=@IndicateurSynchroMuse," & Environment.NewLine & _
                                "      			DiffMontantMuse=@DiffMontantMuse," & Environment.NewLine & _
                                "      			TitreRecent=@TitreRecent," & Environment.NewLine & _
                                "      			PaiementValideService=@PaiementValideService," & Environment.NewLine & _
                                "      			DtMaj=GETDATE()," & Environment.NewLine & _
                                "      			COETAB=@COETAB," & Environment.NewLine & _
                                "      			COCOMP=@COCOMP," & Environment.NewLine & _
                                "      			TYLIQU=@TYLIQU," & Environment.NewLine & _
                                "      			EXERCI=@EXERCI," & Environment.NewLine & _
                                "      			JOLIQU=@JOLIQU," & Environment.NewLine & _
                                "      			NULIQU=@NULIQU," & Environment.NewLine & _
                                "      			NUBORD=@NUBORD," & Environment.NewLine & _
                                "      			DASAIS=@DASAIS," & Environment.NewLine & _
                                "      			NUPRMA=@NUPRMA," & Environment.NewLine & _
                                "      			NUMAND=@NUMAND," & Environment.NewLine & _
                                "      			REMAND=@REMAND," & Environment.NewLine & _
                                "      			COBILA=@COBILA," & Environment.NewLine & _
                                "      			NATIER=@NATIER," & Environment.NewLine & _
                                "      			COTIER=@COTIER," & Environment.NewLine & _
                                "      			ANREMA=@ANREMA," & Environment.NewLine & _
                                "      			TYMARC=@TYMARC," & Environment.NewLine & _
                                "      			NUMARC=@NUMARC," & Environment.NewLine & _
                                "      			NUFACT=@NUFACT," & Environment.NewLine & _
                                "      			DAFACT=@DAFACT," & Environment.NewLine & _
                                "      			MONTTC=@MONTTC," & Environment.NewLine & _
                                "      			CODEVI=@CODEVI," & Environment.NewLine & _
                                "      			TACHAN=@TACHAN," & Environment.NewLine & _
                                "      			MOTTEU=@MOTTEU," & Environment.NewLine & _
                                "      			DAECHE=@DAECHE," & Environment.NewLine & _
                                "      			ZOUTI1=@ZOUTI1," & Environment.NewLine & _
                                "      			ZOUTI2=@ZOUTI2," & Environment.NewLine & _
                                "      			ZOUTI3=@ZOUTI3," & Environment.NewLine & _
                                "      			STLIQU=@STLIQU," & Environment.NewLine & _
                                "      			AVANCE=@AVANCE," & Environment.NewLine & _
                                "      			DENULI=@DENULI," & Environment.NewLine & _
                                "      			NOLIGN=@NOLIGN," & Environment.NewLine & _
                                "      			MOHTLI=@MOHTLI," & Environment.NewLine & _
                                "      			MOTTLI=@MOTTLI," & Environment.NewLine & _
                                "      			MORETE=@MORETE," & Environment.NewLine & _
                                "      			ZOCOCH=@ZOCOCH," & Environment.NewLine & _
                                "      			CLLIQU=@CLLIQU," & Environment.NewLine & _
                                "      			TYCOMM=@TYCOMM," & Environment.NewLine & _
                                "      			NUCOMM=@NUCOMM," & Environment.NewLine & _
                                "      			REOPRE=@REOPRE," & Environment.NewLine & _
                                "      			NUTIPA=@NUTIPA," & Environment.NewLine & _
                                "      			TYTIRE=@TYTIRE," & Environment.NewLine & _
                                "      			ARFACT=@ARFACT," & Environment.NewLine & _
                                "      			COBUDG=@COBUDG," & Environment.NewLine & _
                                "      			NUPIVE=@NUPIVE," & Environment.NewLine & _
                                "      			COREPA=@COREPA," & Environment.NewLine & _
                                "      			DESTIN=@DESTIN," & Environment.NewLine & _
                                "      			LIBEL1=@LIBEL1," & Environment.NewLine & _
                                "      			LIBEL2=@LIBEL2," & Environment.NewLine & _
                                "      			LIBEL3=@LIBEL3," & Environment.NewLine & _
                                "      			LIBEL4=@LIBEL4," & Environment.NewLine & _
                                "      			LIBEL5=@LIBEL5," & Environment.NewLine & _
                                "      			CHPAPR=@CHPAPR," & Environment.NewLine & _
                                "      			COCOEX=@COCOEX," & Environment.NewLine & _
                                "      			PIREEX=@PIREEX," & Environment.NewLine & _
                                "      			PODEST=@PODEST," & Environment.NewLine & _
                                "      			PRINTE=@PRINTE," & Environment.NewLine & _
                                "      			DASEFA=@DASEFA," & Environment.NewLine & _
                                "      			OBSERV=@OBSERV," & Environment.NewLine & _
                                "      			DELAI1=@DELAI1," & Environment.NewLine & _
                                "      			LIINMO=@LIINMO," & Environment.NewLine & _
                                "      			NUMAIM=@NUMAIM," & Environment.NewLine & _
                                "      			LIVIRE=@LIVIRE," & Environment.NewLine & _
                                "      			NUCHEP=@NUCHEP," & Environment.NewLine & _
                                "                RASOTI=@RASOTI," & Environment.NewLine & _
                                "                ADTIE1=@ADTIE1," & Environment.NewLine & _
                                "                ADTIE2=@ADTIE2," & Environment.NewLine & _
                                "                ADTIE3=@ADTIE3," & Environment.NewLine & _
                                "                ADTIE4=@ADTIE4," & Environment.NewLine & _
                                "                ADTIE5=@ADTIE5," & Environment.NewLine & _
                                "                COPOTI=@COPOTI," & Environment.NewLine & _
                                "                VITIER=@VITIER," & Environment.NewLine & _
                                "                PATIER=@PATIER" & Environment.NewLine & _
                                "            WHERE IdMuseTitre=@IdMuseTitre;" & Environment.NewLine & _
                                Environment.NewLine & _
                                "     IF (@MODE='D')" & Environment.NewLine & _
                                "            DELETE FROM dbo.FAC_MUSE_TITRE" & Environment.NewLine & _
                                "            WHERE IdMuseTitre = @IdMuseTitre;" & Environment.NewLine & _
                                Environment.NewLine & _
                                "END")

        End Sub

#End Region

    End Class

End Namespace
