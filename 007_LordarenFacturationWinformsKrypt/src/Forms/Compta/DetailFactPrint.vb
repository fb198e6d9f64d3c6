' Lists the invoices of a billing request or of an ATM debt transfer slip, and prints one
' mail-merge document per selected invoice for the chosen document mode. Both constructors turn
' their source into a FactureCollection and hand it to InitValues, which filters, sorts and clears
' the selection; the Load handler then binds that collection to dBindFactures. Checkbox edits,
' SelectAll and SelectNone all end in CompteElements, which refreshes the counts and enables Print
' and the reset button. Printing groups consecutive invoices that share a bon template into one
' print run, and the reset button deletes the edition history record for the current mode.
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.Compta
Public NotInheritable Class DetailFactPrint
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

  Private Enum TypePiece
    NonDefini = 0
    DemandeFacturation = 1
    BordereauTransDetteAtm = 2
  End Enum

  Private _RefPiece As String
  ''' <summary>
  ''' Filtered, sorted collection shared by every handler; the Selected flag on its items drives
  ''' printing and reset. InitValues assigns it on every path, so it is never Nothing once a
  ''' constructor completes.
  ''' </summary>
  Private _Factures As FactureCollection
  ''' <summary>
  ''' Fixed at construction; it selects the filter, the sort, the date column, the banner texts and
  ''' which edition history is checked or deleted.
  ''' </summary>
  Private _Mode As TypeFactDoc
  ''' <summary>
  ''' Read only by InitValues, to choose the sort order in LettreAbandonCvo mode.
  ''' </summary>
  Private ReadOnly _Annee As GallaTor.Objets.References.Annee

  Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

  Public Sub New(ByVal demFacturation As DemandeFacturation, ByVal mode As TypeFactDoc, ByVal factureUIWorker As IEditionFactureUIWorker)

    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    If demFacturation Is Nothing Then Throw New ArgumentNullException("demFacturation")
    If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

    _FactureUIWorker = factureUIWorker

    _Annee = demFacturation.Annee

    ' InitValues runs after InitializeComponent because it sets radTous and grid column
    ' properties, which must already exist.
    InitValues(demFacturation.Factures, mode, demFacturation.LibelleNumeroDemandeComplet)

  End Sub


  Public Sub New(ByVal bordTransDetteAtm As BordereauTransDetteAtm, ByVal mode As TypeFactDoc, ByVal factureUIWorker As IEditionFactureUIWorker)

    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    If bordTransDetteAtm Is Nothing Then Throw New ArgumentNullException("bordTransDetteAtm")
    If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

    _FactureUIWorker = factureUIWorker

    ' Invoices are built one per cotisation. Entries for which LoadFromTrfAtm returns Nothing are
    ' dropped, so the collection can be shorter than Cotisations, or empty.
    Dim colFacture As FactureCollection = FactureCollection.NewInstance()

    For Each trfAtm As BilanCvoCotisation In bordTransDetteAtm.Cotisations

      Dim fact As Facture = Facture.LoadFromTrfAtm(trfAtm)

      If fact IsNot Nothing Then colFacture.Add(fact)

    Next

    ' The year comes from AnneeComptable here, while the billing-request constructor uses Annee.
    _Annee = bordTransDetteAtm.AnneeComptable

    InitValues(colFacture, mode, bordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet)

  End Sub

  ''' <summary>
  ''' Throws on a Nothing collection, but accepts an empty one: that path yields an empty _Factures
  ''' and leaves the column visibility at its designer value.
  ''' </summary>
  Private Sub InitValues(ByVal colFact As FactureCollection, ByVal mode As TypeFactDoc, ByVal sRefPiece As String)

    If colFact Is Nothing Then Throw New ArgumentNullException("colFact")

    _Mode = mode
    _RefPiece = sRefPiece

    radTous.Checked = True

    'Récupérer la liste des factures pouvant être imprimées
    Dim query As IEnumerable(Of Facture) = From fact In colFact Where (fact.HasTitre And Not _Mode = TypeFactDoc.LettreAbandonCvo) Or (fact.HasCvoRetiree And fact.HasDemandeFacturation And _Mode = TypeFactDoc.LettreAbandonCvo)

    ' In every mode except LettreAbandonCvo the filter keeps invoices with HasTitre. In
    ' LettreAbandonCvo it keeps only invoices that have both HasCvoRetiree and
    ' HasDemandeFacturation, so an invoice with a titre but no withdrawn CVO is excluded there. VB
    ' And and Or do not short-circuit, so all of these properties are read for every invoice.
    If Not query.Any Then

      _Factures = FactureCollection.NewInstance()
    Else
      ' The sort rule is taken from the first matching invoice's Prestation only, and the whole
      ' list is then sorted by that rule.
      Dim fact As Facture = query(0)
      Dim prest As Prestation = fact.Prestation

      ' Hidden by default here; only the LettreAbandonCvo branch for 2021 or later shows it again.
      colLettrageMuseDiminutionRecetteCVO.Visible = False

      Select Case prest.CodePrestation
        Case "CONT_LAIT"
          ' CONT_LAIT invoices are sorted by SecteurCL, then by tiers number, whatever the mode.
          _Factures = FactureCollection.NewInstance((From element In query Order By element.SecteurCL, element.NumeroTiers.Numero))

        Case Else

          If _Mode = TypeFactDoc.LettreAbandonCvo Then
            ' Example: for year 2020 the letters are sorted by NumeroTitre; for 2021 they are
            ' sorted by LettrageMuseDiminutionRecetteCVO and that column is shown.
            If _Annee < 2021 Then
              _Factures = FactureCollection.NewInstance((From element In query Order By element.NumeroTitre))

            Else
              _Factures = FactureCollection.NewInstance((From element In query Order By element.LettrageMuseDiminutionRecetteCVO))
              colLettrageMuseDiminutionRecetteCVO.Visible = True
            End If
          Else
            _Factures = FactureCollection.NewInstance((From element In query Order By element.NumeroTiers.Numero))
          End If

      End Select
    End If

    ' Every invoice starts unselected, so Print and reset stay disabled until the user checks
    ' something.
    _Factures.SelectNone()

    ' The date column is bound to the edition date that matches the mode, which lets the user see
    ' which invoices were already edited.
    If _Mode = TypeFactDoc.DetailTitre Then
      Col_LibelleDateFirstEditionFacture.DataPropertyName = "LibelleDateEditionCopieTitre"
    ElseIf _Mode = TypeFactDoc.AvisPrelevement Then
      Col_LibelleDateFirstEditionFacture.DataPropertyName = "LibelleDateEditionAvisPrelevement"
    ElseIf _Mode = TypeFactDoc.LettreAbandonCvo Then
      Col_LibelleDateFirstEditionFacture.DataPropertyName = "LibelleDateEditionLettreAbandonCvo"
    End If

  End Sub

  Private Sub For_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    If _Mode = TypeFactDoc.DetailTitre Then
      Me.Text = "Demande de facturation - Impression du detail des factures"
      Me.BanniereTitre = GallaTor.Extensions.StringExtensions.ToFormatInvariant("Impression du détail des factures relatives à la demande {0}", _RefPiece)
      Me.BanniereTexte = "Cette fenêtre vous permet d'imprimer un ou plusieurs détails de factures de cette demande de facturation à condition qu'il n'y ait pas encore eu d'édition et que le numéro de titre soit renseigné."
    ElseIf _Mode = TypeFactDoc.AvisPrelevement Then
      Me.Text = "Demande de facturation - Impression des avis de prélèvement"
      Me.BanniereTitre = GallaTor.Extensions.StringExtensions.ToFormatInvariant("Impression des avis de prélèvement relatifs à la demande {0}", _RefPiece)
      Me.BanniereTexte = "Cette fenêtre vous permet d'imprimer un ou plusieurs avis de prélèvement de cette demande de facturation à condition qu'il n'y ait pas encore eu d'édition et que le numéro de titre soit renseigné."
    ElseIf _Mode = TypeFactDoc.LettreAbandonCvo Then
      Me.Text = "Bordereau de transfert de dette ATM - Impression des lettres d'abandon de C.V.O"
      Me.BanniereTitre = GallaTor.Extensions.StringExtensions.ToFormatInvariant("Impression des lettres d'abandon de C.V.O relatifs à la demande {0}", _RefPiece)
      Me.BanniereTexte = "Cette fenêtre vous permet d'imprimer un ou plusieurs lettre d'abandon de C.V.O de ce bordereau à condition qu'il n'y ait pas encore eu d'édition."
    End If

    ' Binding is done at Load rather than in the constructor; CompteElements then shows the
    ' initial counts and the button states.
    dBindFactures.DataSource = _Factures

    CompteElements()

  End Sub

  Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click

    Me.Close()

  End Sub

  Private Sub Btn_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Print.Click

    If _Factures IsNot Nothing Then

      Dim nb As Int32
      Dim nbMaxLot As Int32

      ' Empty, non-numeric, zero or negative input means no limit. Example: "5" processes the
      ' first five selected invoices, while "abc" or "0" becomes Int32.MaxValue.
      If Not Int32.TryParse(txt_MaxLotImpression.Text, nbMaxLot) Then
        nbMaxLot = Int32.MaxValue
      End If

      If nbMaxLot <= 0 Then nbMaxLot = Int32.MaxValue

      If _Mode = TypeFactDoc.LettreAbandonCvo Then
        UserMessage.MessageInformation("ATTENTION", "Seules les factures qui n'ont pas encore été imprimées seront édités.")
      Else
        UserMessage.MessageInformation("ATTENTION", "Seules les factures avec un numéro de titre renseigné et qui n'ont pas encore été imprimées seront édités.")
      End If

      'Déselectionner les factures déjà imprimées en fonction du mode
      Dim evtArgs As ChoosePrinterEventArgs = Nothing

      Dim curBon As IBonPublipostage = Nothing
      Dim nextBon As IBonPublipostage = Nothing

      ' This first pass unselects invoices already edited in the current mode. In AvisPrelevement
      ' mode it also applies the SEPA radio buttons: radNewSepa keeps only IsFirstSepa invoices,
      ' radOldSepa keeps only the others, and radTous keeps both. It must finish before
      ' SelectedItems is read below.
      For Each fact As Facture In _Factures

        If fact.Selected Then
          If _Mode = TypeFactDoc.AvisPrelevement Then
            If fact.HasEditionAvisPrelevement Then
              fact.Selected = False
            End If
            If radNewSepa.Checked AndAlso Not fact.IsFirstSepa Then
              fact.Selected = False
            End If
            If radOldSepa.Checked AndAlso fact.IsFirstSepa Then
              fact.Selected = False
            End If

          ElseIf _Mode = TypeFactDoc.DetailTitre Then
            If fact.HasEditionCopieTitre Then
              fact.Selected = False
            End If

          ElseIf _Mode = TypeFactDoc.LettreAbandonCvo Then
            If fact.HasEditionLettreAbandonCvo Then
              fact.Selected = False
            End If
          End If
        End If

      Next

      'Lancer le publipostage
      nb = 0

      ' nb counts every selected invoice reached, including those skipped because they have no
      ' template, so skipped invoices still use up the batch limit.
      For Each fact As Facture In _Factures.SelectedItems

        If nb < nbMaxLot Then
          nextBon = fact.ModeleBon

          nb += 1

          'Choix de l'imprimante
          If evtArgs Is Nothing Then
            ' The printer is chosen once, on the first invoice reached, so no dialog appears when
            ' nothing remains selected. Progress is sized to the smaller of the selected count and
            ' the limit; for example, 12 selected with a limit of 5 gives 5.
            evtArgs = New ChoosePrinterEventArgs

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Imprime, "Choix de l'imprimante ...")

            ShowChoosePrinter(evtArgs)

            evtArgs.InitialisePrintProgressHandling(Math.Min(_Factures.SelectedItems.Count, nbMaxLot))
          End If

          ' An invoice without a ModeleBon is unselected and gets no document.
          If nextBon Is Nothing Then
            fact.Selected = False
          Else

            'Nouveau bon publipostage
            If (curBon Is Nothing) OrElse (curBon.UniqueId <> nextBon.UniqueId) Then

              ' On a template change, the previous bon is printed, its publipostage events are
              ' disconnected and it is reset before switching. Runs therefore hold only
              ' consecutive invoices with the same UniqueId. Because the list is sorted by other
              ' keys, templates A, A, B, A produce three runs.
              If curBon IsNot Nothing Then
                curBon.Print(evtArgs)

                DisconnectBaseFormEvents(curBon.Publipostage)
                curBon.ResetPublipostage()
              End If

              curBon = nextBon

              If _Mode = TypeFactDoc.DetailTitre Then
                curBon.LoadPublipostageDetailTitre(fact)
              ElseIf _Mode = TypeFactDoc.AvisPrelevement Then
                curBon.LoadPublipostageAvisPrelevement(fact)
              ElseIf _Mode = TypeFactDoc.LettreAbandonCvo Then
                curBon.LoadPublipostageLettreAbandonCvo(fact)
              End If

              'Le MUSE a renvoyé le fait de ne pas avoir trouvé de modèle de bon publi
              If curBon.Publipostage Is Nothing Then Exit Sub

              ' Reached only when loading produced a publipostage. Otherwise the handler has
              ' already returned, leaving the rest of the selection unprinted and the form open.
              ConnectBaseFormEvents(curBon.Publipostage)
            End If

            curBon.AjouterElement(fact)

          End If

        End If
      Next

      ' The loop flushes a run only on a template change, so the last run is printed here.
      If curBon IsNot Nothing AndAlso curBon.Publipostage IsNot Nothing Then
        curBon.Print(evtArgs)

        DisconnectBaseFormEvents(curBon.Publipostage)
        curBon.ResetPublipostage()
      End If

      Me.Close()

    End If

  End Sub

  Private Sub Btn_RemettreEnEdition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_RemettreEnEdition.Click

    If _Factures IsNot Nothing Then

      ' Nothing is deleted unless the user answers Yes.
      If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "ATTENTION", String.Concat("La remise en édition de certaines factures ne doit se faire qu'en cas de problèmes à l'impression.", Environment.NewLine, "Voulez-vous vraimer supprimer l'historique d'édition de ces factures ?")) = UserMessageResponse.Yes Then

        For Each fact In _Factures.SelectedItems

          If fact IsNot Nothing Then
            'supprimer l'historique d'édition
            If fact.HasEditions Then

              ' Only the history record for the current mode is deleted, even though HasEditions
              ' is the guard. The deletion is saved, and Reload refreshes the Has flags and the
              ' date column. Each processed invoice is then unselected.
              If _Mode = TypeFactDoc.DetailTitre Then
                fact.EditionCopieTitre.Delete()
                fact.EditionCopieTitre.SaveToDatabase()

              ElseIf _Mode = TypeFactDoc.AvisPrelevement Then
                fact.EditionAvisPrelevement.Delete()
                fact.EditionAvisPrelevement.SaveToDatabase()

              ElseIf _Mode = TypeFactDoc.LettreAbandonCvo Then
                fact.EditionLettreAbandonCvo.Delete()
                fact.EditionLettreAbandonCvo.SaveToDatabase()
              End If

              fact.Reload()

            End If

            fact.Selected = False
          End If

        Next

        dBindFactures.ResetBindings(False)

      End If

    End If

  End Sub
  Private Sub Btn_ViewDetail_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Btn_ViewDetail.Click
    Me.ViewFacture()

  End Sub

  ''' <summary>
  ''' Keeps the multi-select control, the status counts and the button states in step with the bound
  ''' list. It is called after every selection change.
  ''' </summary>
  Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

    MyBase.OnCompteElements(e)

    MultiSel_Liste.LinkedElementsCount = dBindFactures.Count

    If dBindFactures.Count = 0 Then
      StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, _
                    "Nb factures : {0} - Nb sélectionnées : {1}", 0, 0)

      Btn_Print.Enabled = False
      Btn_RemettreEnEdition.Enabled = False

    Else
      StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, _
                    "Nb factures : {0} - Nb sélectionnées : {1}", _
                    dBindFactures.Count, _Factures.NombreTotalSelectionne)

      Btn_Print.Enabled = (_Factures.NombreTotalSelectionne > 0)
      Btn_RemettreEnEdition.Enabled = (_Factures.NombreTotalSelectionne > 0)

    End If

    ' The SEPA radio buttons matter only to the AvisPrelevement filter in Btn_Print_Click, so they
    ' are shown only in that mode.
    If _Mode = TypeFactDoc.AvisPrelevement Then
      radTous.Visible = True
      radOldSepa.Visible = True
      radNewSepa.Visible = True
    Else
      radTous.Visible = False
      radOldSepa.Visible = False
      radNewSepa.Visible = False
    End If

  End Sub

  ''' <summary>
  ''' Opens the current row modally in MajFacture. The update handler is attached only for the
  ''' dialog's lifetime and is removed before the Using block disposes the dialog.
  ''' </summary>
  Private Sub ViewFacture()
    If dBindFactures.Current IsNot Nothing Then
      Me.CursorSetHourglass()
      Dim curFacture As Facture = dBindFactures.Current()

      Using fenFacture As New MajFacture(curFacture, _FactureUIWorker)

        AddHandler fenFacture.FactureUpdated, AddressOf MajFacture_FactureUpdated

        fenFacture.ShowDialog()

        RemoveHandler fenFacture.FactureUpdated, AddressOf MajFacture_FactureUpdated

      End Using
      Me.CursorSetDefaut()
    End If
  End Sub

  Private Sub dGrid_Factures_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dGrid_Factures.DoubleClick
    ViewFacture()
  End Sub

  Private Sub dGrid_Factures_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dGrid_Factures.CurrentCellDirtyStateChanged

    ' A checkbox edit is committed at once rather than when the cell is left, so the invoice's
    ' Selected flag, the counts and the buttons update on each click.
    If TypeOf DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
      dGrid_Factures.CommitEdit(DataGridViewDataErrorContexts.Commit)
      CompteElements()
      dBindFactures.ResetCurrentItem()
    End If

  End Sub

  Private Sub MajFacture_FactureUpdated(ByVal sender As Object, ByVal e As FactureUpdatedEventArgs)

    Try
      ' Aucune leaves the collection unchanged, but the grid is still refreshed. Null and
      ' collection-update errors are shown to the user instead of escaping the dialog's event.
      If e.Action <> GallaTor.Objets.Core.ActionRealiseSurObjet.Aucune Then
        _Factures.UpdateElement(e.CurrentFacture, e.Action)
      End If

      dBindFactures.ResetBindings(False)
    Catch ex As ArgumentNullException
      GallaTor.UI.Core.UserMessage.MessageException(ex)
    Catch ex As GallaTor.Objets.Core.UpdateEntityCollectionException(Of Facture)
      GallaTor.UI.Core.UserMessage.MessageException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Changes the Selected flag on every invoice, then recounts so the buttons follow.
  ''' </summary>
  Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
    _Factures.SelectAll()
    CompteElements()
  End Sub

  Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
    _Factures.SelectNone()
    CompteElements()
  End Sub

End Class
End Namespace
