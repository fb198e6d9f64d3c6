' Runs one-off maintenance batches from the maintenance form: recalculating totals on
' contributions, invoices and the three kinds of bordereau, moving active direct-debit
' authorisations to another organisme, and a multi-step invoice correction. Each batch follows the
' same shape: a query on an InterServicesDataWorker returns the ids, each id is loaded as a
' business object, recalculated, then validated and saved. Progress is shown through the form's
' progress bar and status bar, which must be reset before leaving. A failed save jumps to an
' ERREUR label that clears the status and shows a critical message, so anything saved before the
' failure stays saved.
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Maintenance

  Partial Public NotInheritable Class DiversTraitements
    Inherits BaseForm

    ''' <summary>
    ''' Runs up to five independent recalculation passes, each gated by its own yes/no question, and
    ''' reports updated versus total counts per pass. When onlyFromBilanCvo is True, ids come from
    ''' the foreign-key columns of FAC_BILAN_CVO; otherwise they come from the full source tables.
    ''' </summary>
    Private Sub Traitement16(ByVal onlyFromBilanCvo As Boolean)
      Dim objAIS As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim dt As DataTable = Nothing
      Dim idTrt As Integer
      ' Counters stay at zero for a declined pass, so the final message then reads "0 ... sur 0"
      ' for that line.
      Dim cntCotisTot As Integer = 0
      Dim cntCotisMaj As Integer = 0
      Dim cntBordTot As Integer = 0
      Dim cntBordMaj As Integer = 0
      Dim cntFactTot As Integer = 0
      Dim cntFactMaj As Integer = 0
      Dim cntBordReverTot As Integer = 0
      Dim cntBordReverMaj As Integer = 0
      Dim cntBordTranfTot As Integer = 0
      Dim cntBordTranfMaj As Integer = 0

      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer l'ensemble des cotisations ?") = UserMessageResponse.Oui Then
        ' Both queries alias the id column as ID_Cotis, so the loop reads the same column name
        ' whichever source was chosen.
        If onlyFromBilanCvo Then
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBilanCvo, CdComplCotisation AS ID_Cotis FROM dbo.FAC_BILAN_CVO WHERE CdComplCotisation IS NOT NULL;")
        Else
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdComplCotisation AS ID_Cotis FROM dbo.FAC_COMPL_COTISATION;")
        End If
        cntCotisTot = dt.Rows.Count
        cntCotisMaj = 0
        idTrt = 0
        ' The bar's maximum is the row count and idTrt runs from 1 to that count, so the bar ends
        ' full on the last row.
        ProgressBarInitialize(cntCotisTot)
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          Dim idComplCotisation As Integer = CType(dr.Item("ID_Cotis"), Integer)
          Dim objComplCotisation As Cotisation = Cotisation.Load(idComplCotisation)
          StatusSetInfo(FormIcons.Processing, "Traitement de la cotisation {0}", idComplCotisation)
          ProgressBarSetValue(idTrt)
          ' Totals are recalculated before validation so that IsDirty reflects any amount the
          ' recalculation changed.
          objComplCotisation.RecalculTotaux()
          ' Forcing the linked BilanCvo to modified makes it part of the save even when its own
          ' values did not change.
          objComplCotisation.BilanCvo.ForceModified()
          objComplCotisation.LockRegenererFacture()
          ' And, not AndAlso, evaluates both operands, so Validate runs for every object even when
          ' it is not dirty; only valid and dirty objects are saved and counted.
          If objComplCotisation.Validate() And objComplCotisation.IsDirty Then
            ' A failed save abandons the remaining rows and the later passes entirely; earlier
            ' saves are not rolled back.
            If Not objComplCotisation.SaveToDatabase() Then
              GoTo ERREUR
            Else
              cntCotisMaj += 1
            End If
          End If
        Next
        StatusClearInfo()
        ProgressBarReset()
      End If

      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer l'ensemble des factures ?") = UserMessageResponse.Oui Then
        If onlyFromBilanCvo Then
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBilanCvo, CdFacture AS ID_Fact FROM dbo.FAC_BILAN_CVO WHERE CdFacture IS NOT NULL;")
        Else
          ' Only invoices linked to a contribution are selected when the whole table is scanned.
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdFacture AS ID_Fact FROM dbo.FAC_FACTURE WHERE CdComplCotisation IS NOT NULL;")
        End If
        cntFactTot = dt.Rows.Count
        cntFactMaj = 0
        idTrt = 0
        ProgressBarInitialize(cntFactTot)
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          Dim idFacture As Integer = CType(dr.Item("ID_Fact"), Integer)
          Dim objFacture As Facture = Facture.Load(idFacture)
          StatusSetInfo(FormIcons.Processing, "Traitement de la facture {0}", idFacture)
          ProgressBarSetValue(idTrt)
          objFacture.RecalculTotaux()
          objFacture.BilanCvo.ForceModified()

          ' Pour forcer le réglement de certains problèmes que l'on ne reproduit pas facilement.
          Dim obs As String = objFacture.Observations
          ' Setting a different value and then the original leaves the text unchanged, so only the
          ' setter's side effects matter here.
          objFacture.Observations = _TXT_FICTIF
          objFacture.Observations = obs

          If objFacture.Validate() And objFacture.IsDirty Then
            If Not objFacture.SaveToDatabase() Then
              GoTo ERREUR
            Else
              cntFactMaj += 1
            End If
          End If
        Next
        StatusClearInfo()
        ProgressBarReset()
      End If

      ' Bordereaux use CalculerTotaux rather than RecalculTotaux; otherwise the loop follows the
      ' same validate-and-save pattern.
      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer l'ensemble des bordereaux ?") = UserMessageResponse.Oui Then
        If onlyFromBilanCvo Then
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBilanCvo, CdBordereau AS ID_Bord FROM dbo.FAC_BILAN_CVO WHERE CdBordereau IS NOT NULL;")
        Else
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBordereau AS ID_Bord FROM dbo.FAC_BORDEREAU;")
        End If

        cntBordTot = dt.Rows.Count
        cntBordMaj = 0
        idTrt = 0
        ProgressBarInitialize(cntBordTot)
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          Dim idBordereau As Integer = CType(dr.Item("ID_Bord"), Integer)
          Dim objBordereau As Bordereau = Bordereau.Load(idBordereau)
          StatusSetInfo(FormIcons.Processing, "Traitement du bordereau {0}", idBordereau)
          ProgressBarSetValue(idTrt)
          objBordereau.CalculerTotaux()
          objBordereau.BilanCvo.ForceModified()
          If objBordereau.Validate() And objBordereau.IsDirty Then
            If Not objBordereau.SaveToDatabase() Then
              GoTo ERREUR
            Else
              cntBordMaj += 1
            End If
          End If
        Next
        StatusClearInfo()
        ProgressBarReset()
      End If

      ' The ATM bordereau counts reuse the cntBordRever variables.
      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer l'ensemble des bordereaux ATM ?") = UserMessageResponse.Oui Then
        If onlyFromBilanCvo Then
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBilanCvo, CdBordereauATM AS ID_BordAtm FROM dbo.FAC_BILAN_CVO WHERE CdBordereauATM IS NOT NULL;")
        Else
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IDBordereauATM AS ID_BordAtm FROM dbo.FAC_BORDEREAU_ATM;")
        End If

        cntBordReverTot = dt.Rows.Count
        cntBordReverMaj = 0
        idTrt = 0
        ProgressBarInitialize(cntBordReverTot)
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          Dim idBordereau As Integer = CType(dr.Item("ID_BordAtm"), Integer)
          Dim objBordereau As BordereauAtm = BordereauAtm.Load(idBordereau)
          StatusSetInfo(FormIcons.Processing, "Traitement du bordereau ATM {0}", idBordereau)
          ProgressBarSetValue(idTrt)
          objBordereau.CalculerTotaux()
          objBordereau.BilanCvo.ForceModified()
          If objBordereau.Validate() And objBordereau.IsDirty Then
            If Not objBordereau.SaveToDatabase() Then
              GoTo ERREUR
            Else
              cntBordReverMaj += 1
            End If
          End If
        Next
        StatusClearInfo()
        ProgressBarReset()
      End If


      ' The transfer pass loads BordereauTransDetteAtm objects and fills the cntBordTranf
      ' counters.
      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer l'ensemble des bordereaux de transfert ATM ?") = UserMessageResponse.Oui Then
        If onlyFromBilanCvo Then
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdBilanCvo, CdTransfertDetteAtm AS ID_BordTrfAtm FROM dbo.FAC_BILAN_CVO WHERE CdTransfertDetteAtm IS NOT NULL;")
        Else
          dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
            "SELECT IdTransfertDetteAtm AS ID_BordTrfAtm FROM dbo.FAC_TRANSFERT_DETTE_ATM;")
        End If

        cntBordTranfTot = dt.Rows.Count
        cntBordTranfMaj = 0
        idTrt = 0
        ProgressBarInitialize(cntBordTranfTot)
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          Dim idBordereau As Integer = CType(dr.Item("ID_BordTrfAtm"), Integer)
          Dim objBordereau As BordereauTransDetteAtm = BordereauTransDetteAtm.Load(idBordereau)
          StatusSetInfo(FormIcons.Processing, "Traitement du bordereau de transfert de dette ATM {0}", idBordereau)
          ProgressBarSetValue(idTrt)
          objBordereau.CalculerTotaux()
          objBordereau.BilanCvo.ForceModified()
          If objBordereau.Validate() And objBordereau.IsDirty Then
            If Not objBordereau.SaveToDatabase() Then
              GoTo ERREUR
            Else
              cntBordTranfMaj += 1
            End If
          End If
        Next
        StatusClearInfo()
        ProgressBarReset()
      End If

      ' Placeholders {0} to {9} pair each updated count with its total in the argument order
      ' below.
      UserMessage.MessageInformation("Fin de traitement",
        "Le traitement s'est terminée avec succès. " &
        "L'opération a mis à jour :" &
        Environment.NewLine &
        "-> {0} cotisations sur {1}." &
        Environment.NewLine &
        "-> {2} factures sur {3}." &
        Environment.NewLine &
        "-> {4} bordereau sur {5}." &
        Environment.NewLine &
        "-> {6} bordereau ATM sur {7}." &
        Environment.NewLine &
        "-> {8} bordereau transfert ATM sur {9}.",
        cntCotisMaj, cntCotisTot, cntFactMaj, cntFactTot, cntBordMaj, cntBordTot, cntBordReverMaj, cntBordReverTot, cntBordTranfMaj, cntBordTranfTot)
      Exit Sub

' Reached only through GoTo from a failed save; the status and progress bar are cleared here
' because the loop's own cleanup was skipped.
ERREUR:
      StatusClearInfo()
      ProgressBarReset()
      UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")
      Exit Sub
    End Sub

    ''' <summary>
    ''' Recalculates invoices whose Statut begins with "D"; unlike Traitement16 it does not force
    ''' the BilanCvo, so an invoice is saved only when its recalculation changes something.
    ''' </summary>
    Private Sub Traitement18()
      Dim objAIS As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim dt As DataTable = Nothing
      Dim idTrt As Integer
      Dim cntFactTot As Integer = 0
      Dim cntFactMaj As Integer = 0

      ' Any answer other than Oui ends the routine before any query is run.
      If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, UserMessageTitles.QuestionTitle,
        "Voulez-vous recalculer le statut des cotisations transférées à l'ATM ?") <> UserMessageResponse.Oui Then
        Exit Sub
      End If

      dt = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
          "SELECT IdFacture FROM dbo.FAC_FACTURE WHERE Statut like 'D%';")
      cntFactTot = dt.Rows.Count
      cntFactMaj = 0
      idTrt = 0
      ProgressBarInitialize(cntFactTot)
      For Each dr As DataRow In dt.Rows
        idTrt += 1
        Dim idFacture As Integer = CType(dr.Item("IdFacture"), Integer)
        Dim objFacture As Facture = Facture.Load(idFacture)
        StatusSetInfo(FormIcons.Processing, "Traitement de la facture {0}", idFacture)
        ProgressBarSetValue(idTrt)
        objFacture.RecalculTotaux()
        ' Same rule as the other passes: both Validate and IsDirty are evaluated, and only valid,
        ' dirty invoices are saved and counted.
        If objFacture.Validate() And objFacture.IsDirty Then
          If Not objFacture.SaveToDatabase() Then
            GoTo ERREUR
          Else
            cntFactMaj += 1
          End If
        End If
      Next
      StatusClearInfo()
      ProgressBarReset()

      UserMessage.MessageInformation("Fin de traitement",
        "Le traitement s'est terminée avec succès. " &
        "L'opération a mis à jour :" &
        Environment.NewLine &
        "-> {0} factures sur {1}.", cntFactMaj, cntFactTot)
      Exit Sub

ERREUR:
      StatusClearInfo()
      ProgressBarReset()
      UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")
      Exit Sub
    End Sub

    ''' <summary>
    ''' The switch of organisme runs only after the verification succeeds; a False from either step
    ''' stops the sequence without the final message.
    ''' </summary>
    Private Sub Traitement19()
      If Not Traitement19_VerfificationAdhPrelActives() Then Exit Sub
      If Not Traitement19_BasculementAdhPrelActives() Then Exit Sub
      UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")
    End Sub

    ''' <summary>
    ''' Closes open authorisations of the first organisme whose tiers has an end-of-activity date,
    ''' so that they are not switched afterwards. Returns False when an authorisation cannot be
    ''' closed automatically or the save fails.
    ''' </summary>
    Private Function Traitement19_VerfificationAdhPrelActives() As Boolean
      ' The result starts as False and is set to True only after a successful save, because both
      ' outcomes run the same cleanup under ERREUR.
      Traitement19_VerfificationAdhPrelActives = False
      Dim objAIS As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      CursorSetHourglass()
      StatusSetInfo(FormIcons.Processing, "Recherche des autorisations de prélèvement actives pour CARAE")
      ' Selects authorisations with no end date for the source organisme code.
      Dim dt As DataTable = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
        "SELECT * " & _
        "FROM dbo.FAC_ADH_PREL_AUTO " & _
        "WHERE ((DtFinAutorisation IS NULL) AND (CdOrganisme='CARAE'))")

      Dim colAdhPrelAuto As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance()
      ' The collection is filled from the DataTable rather than loaded row by row.
      colAdhPrelAuto.Fill(True, dt)

      StatusSetInfo(FormIcons.Processing, "Vérification des autorisations de prélèvement actives pour CARAE")
      ProgressBarInitialize(colAdhPrelAuto.Count)

      Dim i As Int32 = 1
      For Each obj As AdhesionPrelAuto In colAdhPrelAuto
        Dim objTiers As Tiers = obj.Tiers
        ' A Date compared to Nothing in VB is compared to the default DateTime, so this branch
        ' runs only when an end-of-activity date is set.
        If objTiers.DateFinActivite <> Nothing Then
          ' Le cheptel n'est pas actif
          If obj.DateDebutAutorisation < objTiers.DateFinActivite Then
            obj.DateFinAutorisation = objTiers.DateFinActivite
          Else
            UserMessage.MessageCritical("Autorisation de prélèvement à rectifier manuellement",
                                        "Le cheptel {0} comporte des autorisations de prélèvement incohérentes qu'il faut corriger manuellement avant de poursuivre.",
                                        obj.FormattedNumeroTiers)
            ' One inconsistent record stops the whole check before anything is saved, so it must
            ' be corrected by hand first.
            GoTo ERREUR
          End If
        End If
        ProgressBarSetValue(i)
        i += 1
      Next
      ProgressBarReset()

      StatusSetInfo(FormIcons.Disquette, "Validation des mises à jour détectées")
      ' All end dates set in the loop are saved together by the collection.
      If Not colAdhPrelAuto.SaveToDatabase() Then
        UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
        GoTo ERREUR
      End If

      ' The success path falls through into ERREUR on purpose so the cursor and status are reset
      ' in both cases.
      Traitement19_VerfificationAdhPrelActives = True

ERREUR:
      ResetAllStatusInfo()
      CursorSetDefaut()
    End Function

    ''' <summary>
    ''' Ends every still-open authorisation of the source organisme at a fixed cutoff and creates a
    ''' matching authorisation for the target organisme "CAIAE" when the tiers remains active past
    ''' that cutoff. The originals are saved first, then the new ones.
    ''' </summary>
    Private Function Traitement19_BasculementAdhPrelActives() As Boolean
      Traitement19_BasculementAdhPrelActives = False
      Dim objAIS As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      CursorSetHourglass()
      StatusSetInfo(FormIcons.Processing, "Recherche des autorisations de prélèvement actives pour CARAE")
      ' Same filter as the verification; since Traitement19 runs the verification first,
      ' authorisations it closed should no longer match here.
      Dim dt As DataTable = objAIS.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text,
        "SELECT * " & _
        "FROM dbo.FAC_ADH_PREL_AUTO " & _
        "WHERE (DtFinAutorisation IS NULL) AND (CdOrganisme='CARAE')")

      Dim colAdhPrelAuto As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance()
      colAdhPrelAuto.Fill(True, dt)

      StatusSetInfo(FormIcons.Processing, "Basculement des autorisations de prélèvement actives pour CARAE vers CAIAE")
      ProgressBarInitialize(colAdhPrelAuto.Count)

      Dim i As Int32 = 1
      Dim isCreate As Boolean
      Dim colAdhPrelAutoCaiae As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance()
      ' isCreate is reset for each authorisation and cleared only when the tiers stopped before
      ' the cutoff.
      For Each obj As AdhesionPrelAuto In colAdhPrelAuto
        isCreate = True
        Dim objTiers As Tiers = obj.Tiers
        ' Three cases: no end of activity, so end at the cutoff and copy; end before the cutoff,
        ' so end at the tiers' end date with no copy; end on or after the cutoff, so end at the
        ' cutoff and copy.
        If objTiers.DateFinActivite = Nothing Then
          obj.DateFinAutorisation = New DateTime(2015, 12, 31)
        ElseIf objTiers.DateFinActivite < New DateTime(2015, 12, 31) Then
          obj.DateFinAutorisation = objTiers.DateFinActivite
          isCreate = False
        Else
          obj.DateFinAutorisation = New DateTime(2015, 12, 31)
        End If
        If isCreate Then
          Dim objCategorie As CategoriePrestation = _
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme("CAIAE"), obj.CodeCategoriePrestation)
          ' When the target organisme has no category with the same code, no copy is made, but the
          ' original has still been given its end date.
          If objCategorie IsNot Nothing Then
            Dim objAdhPrelAutoCaiae As New AdhesionPrelAuto(Organisme.GetOrganisme("CAIAE"), objCategorie, obj.NumeroTiers)
            objAdhPrelAutoCaiae.CodeBanque = obj.CodeBanque
            objAdhPrelAutoCaiae.CodeGuichet = obj.CodeGuichet
            objAdhPrelAutoCaiae.NumCompte = obj.NumCompte
            objAdhPrelAutoCaiae.CleRib = obj.CleRib
            objAdhPrelAutoCaiae.NomBanque = obj.NomBanque
            objAdhPrelAutoCaiae.Bic = obj.Bic
            objAdhPrelAutoCaiae.Observations = "Créé automatiquement par transfert de la CARA vers la CAIA."
            ' The IBAN is computed after all the bank fields have been copied.
            objAdhPrelAutoCaiae.CalculeIban()
            ' The new start date is the later of the tiers' start of activity and the old
            ' authorisation's start, then raised to the fixed floor date below if it falls
            ' earlier.
            Dim DateDebutAutorisation As DateTime = If(objTiers.DateDebutActivite < obj.DateDebutAutorisation, obj.DateDebutAutorisation, objTiers.DateDebutActivite)
            If DateDebutAutorisation < New DateTime(2015, 12, 1) Then
              DateDebutAutorisation = New DateTime(2015, 12, 1)
            End If
            objAdhPrelAutoCaiae.DateDebutAutorisation = DateDebutAutorisation
            ' The copy ends with the tiers' activity, which is the default DateTime when the tiers
            ' has no end date.
            objAdhPrelAutoCaiae.DateFinAutorisation = objTiers.DateFinActivite
            colAdhPrelAutoCaiae.Add(objAdhPrelAutoCaiae)
          End If
        End If
        ProgressBarSetValue(i)
        i += 1
      Next
      ProgressBarReset()

      StatusSetInfo(FormIcons.Disquette, "Validation des mises à jour détectées")
      ' If this save succeeds but the next one fails, the originals stay ended with no replacement
      ' saved.
      If Not colAdhPrelAuto.SaveToDatabase() Then
        UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
        GoTo ERREUR
      End If
      If Not colAdhPrelAutoCaiae.SaveToDatabase() Then
        UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
        GoTo ERREUR
      End If

      Traitement19_BasculementAdhPrelActives = True

' Both success and failure paths end here and reset the status, progress bar and cursor.
ERREUR:
      ResetAllStatusInfo()
      CursorSetDefaut()

    End Function


    ''' <summary>
    ''' Runs the correction steps in a fixed order on one shared worker, then resets synchronisation
    ''' data so the user can resynchronise before a second part.
    ''' </summary>
    Private Sub Traitement20()
      ' Using disposes the worker after the last query, including when an exception escapes.
      Using objAIS As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Traitement20_Facture_188282(objAIS)
        Traitement20_CorrectionSixCotisation2021(objAIS)

        ' This overload takes no event handler, unlike the queries in the other routines.
        Dim dt As DataTable = objAIS.GetDataTable(CommandType.Text, "SELECT IdFacture FROM dbo.FAC_FACTURE WHERE TypeFacture='O';")
        ProgressBarInitialize(dt.Rows.Count)
        Dim idTrt As Integer = 0
        For Each dr As DataRow In dt.Rows
          idTrt += 1
          ProgressBarSetValue(idTrt)
          Traitement20_TraiterFactureBellemex(objAIS, CType(dr.Item("IdFacture"), Integer))
        Next

        ' DISTINCT makes each invoice with several type "Z" payments appear once, so the helper
        ' runs once per invoice.
        Dim dt1 As DataTable = objAIS.GetDataTable(CommandType.Text, "SELECT DISTINCT CdFacture FROM dbo.FAC_PAIEMENT WHERE (CdTypePaiement='Z');")
        ProgressBarInitialize(dt1.Rows.Count)
        idTrt = 0
        For Each dr As DataRow In dt1.Rows
          idTrt += 1
          ProgressBarSetValue(idTrt)
          Traitement20_FacturesPaiementZ(objAIS, CType(dr.Item("CdFacture"), Integer))
        Next

        StatusSetInfo(FormIcons.Processing, "Phase 4/5 - Finalisation ...")
        ' The final step clears FAC_MUSE_RESTE and sets IndicateurSynchroMuse to 0 on titles that
        ' still have an amount to pay or are of type "O".
        objAIS.ExecuteNonQuery(CommandType.Text, "TRUNCATE TABLE dbo.FAC_MUSE_RESTE;")
        objAIS.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE ResteAPayer<>0;")
        objAIS.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE TypeFacture='O';")
      End Using

      ProgressBarReset()
      StatusClearInfo()
      ' The message tells the user to synchronise the titres again and process the latest
      ' remainders before starting the second part.
      UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée." & Environment.NewLine & Environment.NewLine & "Veuillez refaire une synchronisation des titres suivie d'un traitement du dernier état des restes avant de lancer la 2ème partie de ce traitement.")
    End Sub

  End Class

End Namespace
