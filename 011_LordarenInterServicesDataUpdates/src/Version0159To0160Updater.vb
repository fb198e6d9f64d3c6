Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Upgrade step that takes the InterServices schema from version 159 to 160. It only redefines
    ''' two sync procedures and changes no tables, so octave.OPPORTUNITY and octave.BAF must already
    ''' have every column the procedures name. A missing column on an existing table makes the
    ''' procedure creation fail, and this step fails with it.
    ''' </summary>
    Friend NotInheritable Class Version0159To0160Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance is set up the same way: the worker comes from
        ''' InterServicesDataWorker.NewInstance, and each updater creates its own
        ''' InterServicesDataChecker. Both are passed straight to the base class. The class declares
        ''' no fields, so all of its state lives in the base updater.
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the source and target schema versions. They must match
            ' the class name and chain with the neighbouring steps, since the next updater starts
            ' from 160.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 159, 160)
        End Sub

        ''' <summary>
        ''' This method only builds the command queue. Both helpers pass SQL text to the base
        ''' class's Enqueue methods and run nothing here. After it returns, three Enqueue calls have
        ''' been made: the ALTER for sp_Sync_OPPORTUNITY, then the drop and the CREATE for
        ''' sp_Sync_BAF. To add another procedure, write another Maj_ method and call it from here,
        ''' because a method not called here queues nothing.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The two procedures do not reference each other, so nothing depends on the order of
            ' these two calls.
            Maj_OPPORTUNITY()
            ' Maj_BAF makes its two Enqueue calls back to back, so its drop and create stay next
            ' to each other in the queue, with nothing from Maj_OPPORTUNITY between them. If this
            ' call is moved or split, keep the drop ahead of the create.
            Maj_BAF()
        End Sub

        ''' <summary>
        ''' Redefines the insert-or-update procedure that copies one order row into
        ''' octave.OPPORTUNITY.
        ''' </summary>
        Private Sub Maj_OPPORTUNITY()
            ' ALTER keeps the existing procedure and its permissions, but it fails if
            ' octave.sp_Sync_OPPORTUNITY does not already exist. The body counts rows with the
            ' given OppId. If the count is zero, it inserts all 34 columns. Otherwise it
            ' overwrites the 33 other columns of every row with that OppId, including OppCreId and
            ' OppCrDt. The four date parameters are parsed with style 103, day before month, so a
            ' value beginning 05/03 means day 5 of month 3. A month-first value whose month is
            ' above 12 aborts the call. The three amounts are decimal(8,2), capped at 999999.99.
            Me.EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_OPPORTUNITY" + Environment.NewLine +
                               "    @oppid char(16)," + Environment.NewLine +
                               "    @opptitle varchar(50)," + Environment.NewLine +
                               "    @oppactid varchar(16)," + Environment.NewLine +
                               "    @oppdate varchar(20)," + Environment.NewLine +
                               "    @oppdatedevis_ varchar(20)," + Environment.NewLine +
                               "    @oppcreid char(16)," + Environment.NewLine +
                               "    @oppmodid char(16)," + Environment.NewLine +
                               "    @oppcrdt varchar(20)," + Environment.NewLine +
                               "    @oppupd varchar(20)," + Environment.NewLine +
                               "    @oppnumrefcmd_ varchar(20)," + Environment.NewLine +
                               "    @opptechadrfactiersid_ varchar(16)," + Environment.NewLine +
                               "    @oppentpay_ varchar(16)," + Environment.NewLine +
                               "    @oppperpay_ varchar(16)," + Environment.NewLine +
                               "    @oppperpayeurid_ varchar(16)," + Environment.NewLine +
                               "    @opptierspay_ varchar(16)," + Environment.NewLine +
                               "    @oppetabpay_ varchar(16)," + Environment.NewLine +
                               "    @oppentid varchar(16)," + Environment.NewLine +
                               "    @oppentfact_ varchar(16)," + Environment.NewLine +
                               "    @oppperid varchar(16)," + Environment.NewLine +
                               "    @oppetabbeneficiaireid_ varchar(16)," + Environment.NewLine +
                               "    @opplieugeobeneficiaireid_ varchar(16)," + Environment.NewLine +
                               "    @oppede_ varchar(16)," + Environment.NewLine +
                               "    @opplgnumede_ varchar(50)," + Environment.NewLine +
                               "    @oppstatut_ varchar(16)," + Environment.NewLine +
                               "    @StatutLibelle varchar(250)," + Environment.NewLine +
                               "    @oppprelevement_ bit," + Environment.NewLine +
                               "    @oppencours_ decimal(8, 2)," + Environment.NewLine +
                               "    @oppvalideurid_ varchar(16)," + Environment.NewLine +
                               "    @oppclerdo_ varchar(50)," + Environment.NewLine +
                               "    @oppmontanthorstaxe_ decimal(8, 2)," + Environment.NewLine +
                               "    @oppmontanttva_ decimal(8, 2)," + Environment.NewLine +
                               "    @oppmontantttc_ decimal(8, 2)," + Environment.NewLine +
                               "    @oppavoircommande_ varchar(16)," + Environment.NewLine +
                               "    @AvoirCommandeLibelle varchar(250)" + Environment.NewLine +
                               "AS" + Environment.NewLine +
                               "BEGIN" + Environment.NewLine +
                               Environment.NewLine +
                               "	IF ((SELECT COUNT(*) FROM octave.OPPORTUNITY WHERE OppId=@oppid) = 0)" + Environment.NewLine +
                               "    	INSERT INTO octave.OPPORTUNITY" + Environment.NewLine +
                               "    	(OppId," + Environment.NewLine +
                               "         OppTitle," + Environment.NewLine +
                               "         OppActId," + Environment.NewLine +
                               "         OppDate," + Environment.NewLine +
                               "         OppDateDevis," + Environment.NewLine +
                               "         OppCreId," + Environment.NewLine +
                               "         OppModId," + Environment.NewLine +
                               "         OppCrDt," + Environment.NewLine +
                               "         OppUpd," + Environment.NewLine +
                               "         OppNumRefCmd," + Environment.NewLine +
                               "         OppTechAdrFactTiersId," + Environment.NewLine +
                               "         OppEntPay," + Environment.NewLine +
                               "         OppPerPay," + Environment.NewLine +
                               "         OppPerPayeurId," + Environment.NewLine +
                               "         OppTiersPay," + Environment.NewLine +
                               "         OppEtabPay," + Environment.NewLine +
                               "         OppEntId," + Environment.NewLine +
                               "         OppEntFact," + Environment.NewLine +
                               "         OppPerId," + Environment.NewLine +
                               "         OppEtabBeneficiaireId," + Environment.NewLine +
                               "         OppLieuGeoBeneficiaireId," + Environment.NewLine +
                               "         OppEde," + Environment.NewLine +
                               "         OppLgNumEde," + Environment.NewLine +
                               "         OppStatut," + Environment.NewLine +
                               "         StatutLibelle," + Environment.NewLine +
                               "         OppPrelevement," + Environment.NewLine +
                               "         OppEnCours," + Environment.NewLine +
                               "         OppValideurId," + Environment.NewLine +
                               "         OppCleRdo," + Environment.NewLine +
                               "         OppMontantHT," + Environment.NewLine +
                               "         OppMontantTVA," + Environment.NewLine +
                               "         OppMontantTTC," + Environment.NewLine +
                               "         OppAvoirCommande," + Environment.NewLine +
                               "         AvoirCommandeLibelle)" + Environment.NewLine +
                               "    	VALUES" + Environment.NewLine +
                               "    	(@oppid," + Environment.NewLine +
                               "         @opptitle," + Environment.NewLine +
                               "         @oppactid," + Environment.NewLine +
                               "         CONVERT(datetime, @oppdate, 103)," + Environment.NewLine +
                               "         CONVERT(datetime, @oppdatedevis_, 103)," + Environment.NewLine +
                               "         @oppcreid," + Environment.NewLine +
                               "         @oppmodid," + Environment.NewLine +
                               "         CONVERT(datetime, @oppcrdt, 103)," + Environment.NewLine +
                               "         CONVERT(datetime, @oppupd, 103)," + Environment.NewLine +
                               "         @oppnumrefcmd_," + Environment.NewLine +
                               "         @opptechadrfactiersid_," + Environment.NewLine +
                               "         @oppentpay_," + Environment.NewLine +
                               "         @oppperpay_," + Environment.NewLine +
                               "         @oppperpayeurid_," + Environment.NewLine +
                               "         @opptierspay_," + Environment.NewLine +
                               "         @oppetabpay_," + Environment.NewLine +
                               "         @oppentid," + Environment.NewLine +
                               "         @oppentfact_," + Environment.NewLine +
                               "         @oppperid," + Environment.NewLine +
                               "         @oppetabbeneficiaireid_," + Environment.NewLine +
                               "         @opplieugeobeneficiaireid_," + Environment.NewLine +
                               "         @oppede_," + Environment.NewLine +
                               "         @opplgnumede_," + Environment.NewLine +
                               "         @oppstatut_," + Environment.NewLine +
                               "         @StatutLibelle," + Environment.NewLine +
                               "         @oppprelevement_," + Environment.NewLine +
                               "         @oppencours_," + Environment.NewLine +
                               "         @oppvalideurid_," + Environment.NewLine +
                               "         @oppclerdo_," + Environment.NewLine +
                               "         @oppmontanthorstaxe_," + Environment.NewLine +
                               "         @oppmontanttva_," + Environment.NewLine +
                               "         @oppmontantttc_," + Environment.NewLine +
                               "         @oppavoircommande_," + Environment.NewLine +
                               "         @AvoirCommandeLibelle)" + Environment.NewLine +
                               "    ELSE" + Environment.NewLine +
                               "    	UPDATE octave.OPPORTUNITY" + Environment.NewLine +
                               "    	SET OppTitle=@opptitle," + Environment.NewLine +
                               "            OppActId=@oppactid," + Environment.NewLine +
                               "            OppDate=CONVERT(datetime, @oppdate, 103)," + Environment.NewLine +
                               "            OppDateDevis=CONVERT(datetime, @oppdatedevis_, 103)," + Environment.NewLine +
                               "            OppCreId=@oppcreid," + Environment.NewLine +
                               "            OppModId=@oppmodid," + Environment.NewLine +
                               "            OppCrDt=CONVERT(datetime, @oppcrdt, 103)," + Environment.NewLine +
                               "            OppUpd=CONVERT(datetime, @oppupd, 103)," + Environment.NewLine +
                               "            OppNumRefCmd=@oppnumrefcmd_," + Environment.NewLine +
                               "            OppTechAdrFactTiersId=@opptechadrfactiersid_," + Environment.NewLine +
                               "            OppEntPay=@oppentpay_," + Environment.NewLine +
                               "            OppPerPay=@oppperpay_," + Environment.NewLine +
                               "            OppPerPayeurId=@oppperpayeurid_," + Environment.NewLine +
                               "            OppTiersPay=@opptierspay_," + Environment.NewLine +
                               "            OppEtabPay=@oppetabpay_," + Environment.NewLine +
                               "            OppEntId=@oppentid," + Environment.NewLine +
                               "            OppEntFact=@oppentfact_," + Environment.NewLine +
                               "            OppPerId=@oppperid," + Environment.NewLine +
                               "            OppEtabBeneficiaireId=@oppetabbeneficiaireid_," + Environment.NewLine +
                               "            OppLieuGeoBeneficiaireId=@opplieugeobeneficiaireid_," + Environment.NewLine +
                               "            OppEde=@oppede_," + Environment.NewLine +
                               "            OppLgNumEde=@opplgnumede_," + Environment.NewLine +
                               "            OppStatut=@oppstatut_," + Environment.NewLine +
                               "            StatutLibelle=@StatutLibelle," + Environment.NewLine +
                               "            OppPrelevement=@oppprelevement_," + Environment.NewLine +
                               "            OppEnCours=@oppencours_," + Environment.NewLine +
                               "            OppValideurId=@oppvalideurid_," + Environment.NewLine +
                               "            OppCleRdo=@oppclerdo_," + Environment.NewLine +
                               "            OppMontantHT=@oppmontanthorstaxe_," + Environment.NewLine +
                               "            OppMontantTVA=@oppmontanttva_," + Environment.NewLine +
                               "            OppMontantTTC=@oppmontantttc_," + Environment.NewLine +
                               "            OppAvoirCommande=@oppavoircommande_," + Environment.NewLine +
                               "            AvoirCommandeLibelle=@AvoirCommandeLibelle" + Environment.NewLine +
                               "        WHERE OppId=@oppid;" + Environment.NewLine +
                               Environment.NewLine +
                               "END")
        End Sub

        ''' <summary>
        ''' Replaces the insert-or-update procedure that copies one delivery record into octave.BAF.
        ''' </summary>
        Private Sub Maj_BAF()
            ' The drop is queued before the create because CREATE PROCEDURE fails when the name
            ' already exists. Recreating the procedure, unlike ALTER, discards any permissions
            ' granted on the previous definition.
            Me.EnqueueDropProcedure("octave.sp_Sync_BAF", True)

            ' This uses the same pattern as sp_Sync_OPPORTUNITY, keyed on BfId. A row is inserted
            ' when no row has that BfId; otherwise every other column is replaced, including
            ' BfCreId and BfCrDt. @bf_crdt, @bf_upd, @bf_datecrbl, @bf_datesaisie and @bf_datemaj
            ' are all parsed as dd/mm/yyyy with style 103, and a value in another layout aborts
            ' the call. The four amounts are decimal(8,2) and cannot exceed 999999.99. @bf_numbaf
            ' is an int, so a caller must send a whole number. Keep the INSERT column list and the
            ' VALUES list in the same order, because they are paired by position only.
            Me.EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_BAF" + Environment.NewLine +
                               "    @bf_id char(16)," + Environment.NewLine +
                               "    @bf_creid char(16)," + Environment.NewLine +
                               "    @bf_modid char(16)," + Environment.NewLine +
                               "    @bf_crdt varchar(20)," + Environment.NewLine +
                               "    @bf_upd varchar(20)," + Environment.NewLine +
                               "    @bf_codeid varchar(25)," + Environment.NewLine +
                               "    @bf_numcde varchar(16)," + Environment.NewLine +
                               "    @bf_datecrbl varchar(20)," + Environment.NewLine +
                               "    @bf_statutid varchar(16)," + Environment.NewLine +
                               "    @statutlibelle varchar(250)," + Environment.NewLine +
                               "    @bf_montantht decimal(8,2)," + Environment.NewLine +
                               "    @bf_montantttc decimal(8,2)," + Environment.NewLine +
                               "    @bf_datesaisie varchar(20)," + Environment.NewLine +
                               "    @bf_datemaj varchar(20)," + Environment.NewLine +
                               "    @bf_montantrecette decimal(8,2)," + Environment.NewLine +
                               "    @bf_montantencaissement decimal(8,2)," + Environment.NewLine +
                               "    @bf_encours decimal(8,2)," + Environment.NewLine +
                               "    @bf_numbaf int," + Environment.NewLine +
                               "    @bf_edep varchar(50)," + Environment.NewLine +
                               "    @bf_numref varchar(50)," + Environment.NewLine +
                               "    @bf_modepmt varchar(16)," + Environment.NewLine +
                               "    @modepmtlibelle varchar(250)," + Environment.NewLine +
                               "    @bf_codetpent varchar(16)," + Environment.NewLine +
                               "    @bf_codetpper varchar(16)" + Environment.NewLine +
                               "AS" + Environment.NewLine +
                               "BEGIN" + Environment.NewLine +
                               Environment.NewLine +
                               "	IF ((SELECT COUNT(*) FROM octave.BAF WHERE BfId=@bf_id) = 0)" + Environment.NewLine +
                               "    	INSERT INTO octave.BAF" + Environment.NewLine +
                               "    	(BfId," + Environment.NewLine +
                               "         BfCreId," + Environment.NewLine +
                               "         BfModId," + Environment.NewLine +
                               "         BfCrDt," + Environment.NewLine +
                               "         BfUpd," + Environment.NewLine +
                               "         BfCodeId," + Environment.NewLine +
                               "         BfNumCde," + Environment.NewLine +
                               "         BfDateCrBl," + Environment.NewLine +
                               "         BfStatutId," + Environment.NewLine +
                               "         StatutLibelle," + Environment.NewLine +
                               "         BfMontantHT," + Environment.NewLine +
                               "         BfMontantTTC," + Environment.NewLine +
                               "         BfDateSaisie," + Environment.NewLine +
                               "         BfDateMaj," + Environment.NewLine +
                               "         BfMontantRecette," + Environment.NewLine +
                               "         BfMontantEncaissement," + Environment.NewLine +
                               "         BfEnCours," + Environment.NewLine +
                               "         BfNumBaf," + Environment.NewLine +
                               "         BfEdeP," + Environment.NewLine +
                               "         BfNumRef," + Environment.NewLine +
                               "         BfModePmt," + Environment.NewLine +
                               "         ModePmtLibelle," + Environment.NewLine +
                               "         BfCodeTpEnt," + Environment.NewLine +
                               "         BfCodeTpPer)" + Environment.NewLine +
                               "    	VALUES" + Environment.NewLine +
                               "    	(@bf_id," + Environment.NewLine +
                               "         @bf_creid," + Environment.NewLine +
                               "         @bf_modid," + Environment.NewLine +
                               "         CONVERT(datetime, @bf_crdt, 103)," + Environment.NewLine +
                               "         CONVERT(datetime, @bf_upd, 103)," + Environment.NewLine +
                               "         @bf_codeid," + Environment.NewLine +
                               "         @bf_numcde," + Environment.NewLine +
                               "         CONVERT(datetime, @bf_datecrbl, 103)," + Environment.NewLine +
                               "         @bf_statutid," + Environment.NewLine +
                               "         @statutlibelle," + Environment.NewLine +
                               "         @bf_montantht," + Environment.NewLine +
                               "         @bf_montantttc," + Environment.NewLine +
                               "         CONVERT(datetime, @bf_datesaisie, 103)," + Environment.NewLine +
                               "         CONVERT(datetime, @bf_datemaj, 103)," + Environment.NewLine +
                               "         @bf_montantrecette," + Environment.NewLine +
                               "         @bf_montantencaissement," + Environment.NewLine +
                               "         @bf_encours," + Environment.NewLine +
                               "         @bf_numbaf," + Environment.NewLine +
                               "         @bf_edep," + Environment.NewLine +
                               "         @bf_numref," + Environment.NewLine +
                               "         @bf_modepmt," + Environment.NewLine +
                               "         @modepmtlibelle," + Environment.NewLine +
                               "         @bf_codetpent," + Environment.NewLine +
                               "         @bf_codetpper)" + Environment.NewLine +
                               "    ELSE" + Environment.NewLine +
                               "    	UPDATE octave.BAF" + Environment.NewLine +
                               "    	SET BfCreId=@bf_creid," + Environment.NewLine +
                               "            BfModId=@bf_modid," + Environment.NewLine +
                               "            BfCrDt=CONVERT(datetime, @bf_crdt, 103)," + Environment.NewLine +
                               "            BfUpd=CONVERT(datetime, @bf_upd, 103)," + Environment.NewLine +
                               "            BfCodeId=@bf_codeid," + Environment.NewLine +
                               "            BfNumCde=@bf_numcde," + Environment.NewLine +
                               "            BfDateCrBl=CONVERT(datetime, @bf_datecrbl, 103)," + Environment.NewLine +
                               "            BfStatutId=@bf_statutid," + Environment.NewLine +
                               "            StatutLibelle=@statutlibelle," + Environment.NewLine +
                               "            BfMontantHT=@bf_montantht," + Environment.NewLine +
                               "            BfMontantTTC=@bf_montantttc," + Environment.NewLine +
                               "            BfDateSaisie=CONVERT(datetime, @bf_datesaisie, 103)," + Environment.NewLine +
                               "            BfDateMaj=CONVERT(datetime, @bf_datemaj, 103)," + Environment.NewLine +
                               "            BfMontantRecette=@bf_montantrecette," + Environment.NewLine +
                               "            BfMontantEncaissement=@bf_montantencaissement," + Environment.NewLine +
                               "            BfEnCours=@bf_encours," + Environment.NewLine +
                               "            BfNumBaf=@bf_numbaf," + Environment.NewLine +
                               "            BfEdeP=@bf_edep," + Environment.NewLine +
                               "            BfNumRef=@bf_numref," + Environment.NewLine +
                               "            BfModePmt=@bf_modepmt," + Environment.NewLine +
                               "            ModePmtLibelle=@modepmtlibelle," + Environment.NewLine +
                               "            BfCodeTpEnt=@bf_codetpent," + Environment.NewLine +
                               "            BfCodeTpPer=@bf_codetpper" + Environment.NewLine +
                               "        WHERE BfId=@bf_id;" + Environment.NewLine +
                               Environment.NewLine +
                               "END")
        End Sub

    End Class

End Namespace
