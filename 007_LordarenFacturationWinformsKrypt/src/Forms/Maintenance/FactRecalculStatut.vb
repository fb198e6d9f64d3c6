' Lets the user choose an organisme, a year (or every year) and optionally a prestation, load the
' matching invoices, then recalculate and save each one in turn. Changing the organisme rebuilds
' the prestation combo. Changing the organisme, year, prestation or radio choice empties the
' invoice list, so the user must press the load button again before launching. OnCompteElements
' sets the status count and enables the launch button only for a non-empty list.
' _TraitementEnCours blocks a second run and closing the form while the save loop runs.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Forms
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Maintenance
Public NotInheritable Class FactRecalculStatut

  Private _Factures As FactureCollection
  ''' <summary>
  ''' True only during the save loop. Because that loop calls DoEvents, clicks and close requests
  ''' can still arrive mid-batch, so this flag guards them.
  ''' </summary>
  Private _TraitementEnCours As Boolean

  Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ctlAnnee.FillAnnees(2000, True)
    LoadCombos()
  End Sub

  Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
    Me.Close()
  End Sub

  Private Sub For_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Keeps the form open while invoices are still being saved.
    If _TraitementEnCours Then e.Cancel = True
  End Sub

  Private Sub btnLoadFactures_Click(sender As Object, e As EventArgs) Handles btnLoadFactures.Click
    LoadFactures()
    CompteElements()
  End Sub

  Private Sub Btn_LanceTraitement_Click(sender As Object, e As EventArgs) Handles Btn_LanceTraitement.Click

    If _TraitementEnCours Then Exit Sub
    ' Nothing and an empty collection both mean there is nothing to process.
    If _Factures Is Nothing OrElse _Factures.Count = 0 Then Exit Sub

    CursorSetHourglass()
    StatusSetInfo(FormIcons.Sablier, "Démarrage de la mise à jour des statuts ...")

    ProgressBarInitialize(_Factures.Count)
    ' Starts at 1 so the bar shows the invoice being processed: with 3 invoices it takes 1, 2, 3
    ' and ends full at Count.
    Dim Compteur As Integer = 1

    _TraitementEnCours = True
    Btn_LanceTraitement.Enabled = False
    Btn_Fermer.Enabled = False
    ' The Finally block resets the flag and re-enables Fermer even if a save throws. In that case
    ' the success message below is skipped.
    Try
    For Each F As Facture In _Factures
      StatusSetInfo(FormIcons.Processing, "Mise à jour - Facture n°{0} ...", F.IdFacture)
      ProgressBarSetValue(Compteur)
      ' Lets the status text and progress bar repaint between invoices.
      Application.DoEvents()
      F.RecalculTotaux()
      ' Totals are recalculated before saving, so the saved invoice carries the fresh values.
      F.SaveToDatabase()
      Compteur += 1
    Next
    Finally
      _TraitementEnCours = False
      Btn_Fermer.Enabled = True
      ' Re-enables the launch button only if invoices are still loaded.
      CompteElements()
    End Try

    ResetAllStatusInfo()
    UserMessage.MessageInformation("Mise à jour terminée !", "" &
     "La mise à jour du statut de ces factures s'est terminée correctement.")

  End Sub

  Protected Overrides Sub OnCompteElements(e As EventArgs)
    MyBase.OnCompteElements(e)
    If _Factures Is Nothing OrElse _Factures.Count = 0 Then
      StatusSetInfo(FormIcons.Information, "Nb factures à traiter : {0}", 0)
      Btn_LanceTraitement.Enabled = False
    Else
      StatusSetInfo(FormIcons.Information, "Nb factures à traiter : {0}", _Factures.Count)
      Btn_LanceTraitement.Enabled = True
    End If
  End Sub


  Private Sub LoadCombos()
    Dim Org As Lordaren.InterServices.Objets.Organisme = ctl_Organisme.Organisme

    ' Drops invoices loaded for the previous organisme before the prestations are rebuilt.
    ClearFactures()

    If Org Is Nothing Then
      cmbTypePrestation.Clear()
      Exit Sub
    End If

    Dim Prestations As New IntegerComboItemCollection

    For Each Prest As Prestation In PrestationCollection.Load(Org)
      Prestations.Add(Prest.IdPrestation, Prest.LibellePrestation, Prest)
    Next

    cmbTypePrestation.Initialize(Prestations)
  End Sub

  Private Sub ClearFactures()
    ' Uses an empty collection rather than Nothing. OnCompteElements treats both the same way.
    _Factures = FactureCollection.NewInstance
    CompteElements()
  End Sub

  Private Sub LoadFactures()
    ' Cleared first, so a missing year or prestation leaves nothing to launch on.
    _Factures = Nothing

    If ctlAnnee.Annee Is Nothing Then Exit Sub
    ' A prestation is required here even when the organisme mode is selected.
    If cmbTypePrestation.SelectedModel Is Nothing Then Exit Sub

    Dim Prestation As Prestation = cmbTypePrestation.SelectedModel
    Dim Organisme As Lordaren.InterServices.Objets.Organisme = ctl_Organisme.Organisme

    ResetActions()

    ' There are four load variants: all years or one year, crossed with filtering by prestation or
    ' by organisme.
    If ctlAnnee.Annee Is Annee.SpecialAllAnnee Then
      If radPrestation.Checked = True Then
        _Factures = FactureCollection.Load(True, Prestation, AddressOf HandleBaseFormEvents)
      Else
        _Factures = FactureCollection.Load(True, Organisme, AddressOf HandleBaseFormEvents)
      End If
    Else
      If radPrestation.Checked = True Then
        _Factures = FactureCollection.Load(True, ctlAnnee.Annee, Prestation, AddressOf HandleBaseFormEvents)
      Else
        _Factures = FactureCollection.Load(True, ctlAnnee.Annee, Organisme, AddressOf HandleBaseFormEvents)
      End If
    End If

  End Sub


  Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
    MyBase.BeginExecQueryAction(e)
    ' Status text for the query phase of the load.
    StatusSetInfo(FormIcons.Loupe, "Recherche des factures ...")
  End Sub

  Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
    MyBase.BeginLoadDataAction(e)
    StatusSetInfo(FormIcons.Import, "Chargement des factures ...")
  End Sub


  Private Sub cmbTypePrestation_ValueChanged(sender As Object, e As EventArgs) Handles cmbTypePrestation.ValueChanged
    _Factures = FactureCollection.NewInstance
    CompteElements()
  End Sub

  Private Sub ctl_Organisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctl_Organisme.OrganismeChanged
    LoadCombos()
  End Sub

  Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
    ClearFactures()
  End Sub

  Private Sub rad_CheckedChanged(sender As Object, e As EventArgs) Handles radTout.CheckedChanged, radPrestation.CheckedChanged
    ' The prestation list is only selectable in prestation mode. Switching modes also invalidates
    ' any loaded list.
    cmbTypePrestation.ListeEnabled = radPrestation.Checked
    ClearFactures()
  End Sub

End Class
End Namespace
