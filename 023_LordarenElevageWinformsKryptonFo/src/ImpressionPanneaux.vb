' Builds a list of cattle presented at an event, either one animal at a time or a whole group and
' section at once, and then prints panels or saves them as Word files for the rows ticked as
' selected. The list `_Bovins` is bound to the grid, and `_DicBovins` holds its animal ids to
' block duplicates, so every add, remove and clear updates both. The year, event, group and
' section selectors cascade through their change handlers, and changing the event empties the
' list. After a print or save run, the RecordPrinted handler drops the processed records, and
' `SortBovins` rebinds and recounts.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.ManifElevage
Imports System.ComponentModel
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Public Class ImpressionPanneaux
#Region " Code généré par le Concepteur Windows Form "

  ''' <summary>
  ''' The empty collection is created here, after InitializeComponent, so that For_Load has a source
  ''' to bind.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    _Bovins = BovinPresenteCollection.NewInstance
  End Sub


#End Region

  ''' <summary>
  ''' Each time the form becomes active, focus goes back to the animal entry control.
  ''' </summary>
  Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
                      Handles MyBase.Activated
    Me.Ubov.Focus()

  End Sub

#Region " Code propre au formulaire "

  ''' <summary>
  ''' Holds the IdBovin of each item in `_Bovins`. It serves as the duplicate guard on every add,
  ''' and as the membership check before a removal.
  ''' </summary>
  Private ReadOnly _DicBovins As New HashSet(Of Int32)
  ''' <summary>
  ''' `SortBovins` replaces this with a new instance holding the same items, so the id set stays
  ''' valid but any other reference to the old collection goes stale.
  ''' </summary>
  Private _Bovins As BovinPresenteCollection

  Private Sub For_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Me.ctlAnnee.FillAnnees(2006)

    '-------------------------------------------
    ' Reglages DATABIDING
    '-------------------------------------------
    Me.dBindListeBovins.DataSource = _Bovins
    ' Passing True signals a change in item structure, so the grid builds its columns for the
    ' collection's type. Later rebinds pass False because the type does not change.
    Me.dBindListeBovins.ResetBindings(True)

    Me.CompteElements()
    ' Sets the enabled state of the add controls from the current event and group selections.
    MajAffiche()

  End Sub

  ''' <summary>
  ''' Both an event and an entered animal are required. `BovinPresente.Load` returns Nothing when
  ''' the animal is not registered for that event. A duplicate is ignored silently, and the entry
  ''' control is cleared in both cases.
  ''' </summary>
  Private Sub Btn_AjouterBovin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AjouterBovin.Click
    Dim eve As Evenement = TryCast(Me.cmbEvenement.SelectedModel, Evenement)
    If eve Is Nothing OrElse Ubov.Bovin Is Nothing Then Exit Sub

    Dim bovPres As BovinPresente = BovinPresente.Load(Ubov.Bovin, eve)

    If bovPres Is Nothing Then
      GallaTor.UI.Core.UserMessage.MessageCritical("Bovin non trouvé !", "Le bovin {0} {1} ne peut pas être ajouté car il n'est pas référencé pour cette manifestation.".ToFormatInvariant(Ubov.Bovin.CodePays, Ubov.Bovin.NumeroNational))
    Else
      ' The check uses IdBovin, so entering the same animal twice leaves one row.
      If Not _DicBovins.Contains(bovPres.IdBovin) Then
        _Bovins.Add(bovPres)
        _DicBovins.Add(bovPres.IdBovin)
      End If
      SortBovins()
    End If
    Ubov.ResetBovin()
  End Sub

  ''' <summary>
  ''' All three selectors must have a value. The animals in the chosen section are merged into the
  ''' list, skipping ids already present, so clicking again adds nothing new.
  ''' </summary>
  Private Sub Btn_AjouterGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AjouterGrp.Click
    Dim eve As Evenement = TryCast(Me.cmbEvenement.SelectedModel, Evenement)
    Dim grp As Groupe = TryCast(Me.cmbGroupe.SelectedModel, Groupe)
    Dim sect As Section = TryCast(Me.cmbSection.SelectedModel, Section)

    If eve Is Nothing OrElse grp Is Nothing OrElse sect Is Nothing Then Exit Sub

    Dim ListeBovins As BovinPresenteCollection = BovinPresenteCollection.Load(eve, grp, TypeSelectionBovinPresente.DansSection, sect)
    If ListeBovins Is Nothing Then Exit Sub

    For Each bov As BovinPresente In ListeBovins
      If Not _DicBovins.Contains(bov.IdBovin) Then
        _Bovins.Add(bov)
        _DicBovins.Add(bov.IdBovin)
      End If
    Next
    SortBovins()
  End Sub

  ''' <summary>
  ''' The dialog gives the chosen model type, and `SetReponse` moves the user's answer into the
  ''' print arguments. That type is instantiated and cast to the panel mailing base, and only rows
  ''' with Selected set are handed to it.
  ''' </summary>
  Private Sub Btn_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Print.Click
    If _Bovins Is Nothing OrElse _Bovins.Count = 0 Then Exit Sub

    Dim print = New GallaTor.UI.Core.ChoosePrinterEventArgs()

    Dim modelType As Type
    Using chooseModel = New ChoosePanneauDialog(PanneauMode.Impression)
      chooseModel.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
      print.SetReponse(chooseModel)
      If print.CancelPrint Then Exit Sub
      modelType = chooseModel.ModelSelected
    End Using
    If modelType Is Nothing Then Exit Sub

    Using pub As Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage = CType(modelType.CreateInstance, Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage)
      For Each itm As BovinPresente In _Bovins
        If itm.Selected Then pub.AjouterElement(itm)
      Next
      ' Leaving inside the Using still disposes `pub`. This happens before the form events are
      ' connected, so nothing needs disconnecting.
      If pub.NombreTotalSelectionne = 0 Then Exit Sub
      Me.ConnectBaseFormEvents(pub)

      ' The handler is attached only while printing, so records reported as printed are removed
      ' from the list during the run. It is detached before `pub` is disposed.
      AddHandler pub.RecordPrinted, AddressOf Handle_RecordPrinted
      pub.Print(False, False, print)
      RemoveHandler pub.RecordPrinted, AddressOf Handle_RecordPrinted
      Me.DisconnectBaseFormEvents(pub)

      ' The processed count and the printed count can differ, so both are shown.
      UserMessage.MessageInformation("Impression des panneaux terminée", "L'impression des panneaux est terminée." & Environment.NewLine & "Nombre de panneaux traités : {0}" & Environment.NewLine & "Nombre de panneaux imprimés : {1}", pub.NombreElementProcessed, pub.NombreElementPrinted)

    End Using
    modelType = Nothing
    ' The handler removed rows without rebinding, so the list is rebuilt here and the counts are
    ' refreshed.
    SortBovins()
  End Sub

  ''' <summary>
  ''' Follows the same steps as printing, but the target folder must exist. That check comes before
  ''' the cancel check, so a missing folder ends the action silently.
  ''' </summary>
  Private Sub Btn_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Save.Click
    If _Bovins Is Nothing OrElse _Bovins.Count = 0 Then Exit Sub

    Dim print = New GallaTor.UI.Core.ChoosePrinterEventArgs()

    Dim modelType As Type
    Dim rootPanneau As IO.DirectoryInfo
    Using chooseModel = New ChoosePanneauDialog(PanneauMode.Enregistrement)
      chooseModel.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
      print.SetReponse(chooseModel)
      If Not IO.Directory.Exists(chooseModel.FolderSelected) Then Exit Sub
      rootPanneau = New IO.DirectoryInfo(chooseModel.FolderSelected)

      If print.CancelPrint Then Exit Sub
      modelType = chooseModel.ModelSelected
    End Using
    If modelType Is Nothing Then Exit Sub

    Using pub As Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage = CType(modelType.CreateInstance, Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage)
      For Each itm As BovinPresente In _Bovins
        If itm.Selected Then pub.AjouterElement(itm)
      Next
      If pub.NombreTotalSelectionne = 0 Then Exit Sub
      Me.ConnectBaseFormEvents(pub)

      AddHandler pub.RecordPrinted, AddressOf Handle_RecordPrinted
      ' Files are written into the chosen folder, and the same handler removes the records it
      ' reports.
      pub.SaveAsWordFile(rootPanneau, False, False)
      RemoveHandler pub.RecordPrinted, AddressOf Handle_RecordPrinted
      Me.DisconnectBaseFormEvents(pub)

      UserMessage.MessageInformation("Enregistrement des panneaux terminée", "L'enregistrement des panneaux est terminée." & Environment.NewLine & "Nombre de panneaux traités : {0}" & Environment.NewLine & "Nombre de panneaux enregistrés : {1}" & Environment.NewLine & "Dossier de stockage des panneaux : {2}", pub.NombreElementProcessed, pub.NombreElementPrinted, rootPanneau.FullName)

    End Using
    modelType = Nothing
    SortBovins()
  End Sub

  Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Works on the grid's current row. The index is found by ObjectId, and the id leaves the set
  ''' only when a row was actually removed, which keeps both structures in step.
  ''' </summary>
  Private Sub Btn_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Supprimer.Click
    Dim bov As BovinPresente = TryCast(dBindListeBovins.Current, BovinPresente)
    If bov IsNot Nothing Then
      If _DicBovins.Contains(bov.IdBovin) Then
        Dim idx As Int32 = _Bovins.FindObjectIndexByGuid(bov.ObjectId)
        If idx >= 0 Then
          _Bovins.RemoveAt(idx)
          _DicBovins.Remove(bov.IdBovin)
        End If
      End If
      SortBovins()
    End If
  End Sub

#End Region

#Region " Controle et DataBinding "

#Region " Methodes DataBinding "

  Private Sub dGridListeBovins_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridListeBovins.CurrentCellDirtyStateChanged
    Dim myGrid As GallaTor.Winforms.Krypton.Controls.DataGridView = DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView)
    ' Checkbox edits are committed at once so that Selected reaches the collection before
    ' recounting. Otherwise the value stays pending until the cell loses focus, and the Print and
    ' Save buttons would lag behind.
    If TypeOf myGrid.CurrentCell Is DataGridViewCheckBoxCell Then
      'End Edit pour poursuivre le DataBinding du CheckBox
      Me.dGridListeBovins.CommitEdit(DataGridViewDataErrorContexts.Commit)

      Me.CompteElements()
      dBindListeBovins.ResetCurrentItem()
    End If
  End Sub

  Private Sub dGridListeBovins_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridListeBovins.DataSourceChanged
    Me.CompteElements()
  End Sub

  ''' <summary>
  ''' Sorts by herd number, then by order number, into a new collection made of the same item
  ''' objects. The result is then rebound and recounted.
  ''' </summary>
  Private Sub SortBovins()
    Dim newColl As IEnumerable(Of BovinPresente) = From b In _Bovins _
                                        Order By b.NumeroCheptelDetenteur, b.NumeroOrdre _
                                        Select b


    _Bovins = BovinPresenteCollection.NewInstance(newColl)

    Me.dBindListeBovins.DataSource = _Bovins
    Me.dBindListeBovins.ResetBindings(False)
    Me.CompteElements()
  End Sub

  ''' <summary>
  ''' Adding a single animal is possible only once an event is chosen. Adding a group needs at least
  ''' one entry in the group selector.
  ''' </summary>
  Private Sub MajAffiche()
    If Me.cmbEvenement.SelectedModel IsNot Nothing Then
      Btn_AjouterBovin.Enabled = True
      Ubov.Enabled = True
    Else
      Btn_AjouterBovin.Enabled = False
      Ubov.Enabled = False
    End If

    Btn_AjouterGrp.Enabled = cmbGroupe.Count > 0
  End Sub

  ' cf. Complément sur le principe de Dirty
  'http://support.microsoft.com/kb/813480/en-us

#End Region

  ''' <summary>
  ''' Shows the total and selected counts in the status bar. Print and Save need at least one
  ''' selected row, and Delete needs at least one row. With no collection, only the status text is
  ''' set.
  ''' </summary>
  Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
    MyBase.OnCompteElements(e)
    If _Bovins Is Nothing Then
      Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb bovins : {0}  -  Nb bovins sélectionnés : {1}", 0, 0)
    Else
      Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb bovins : {0}  -  Nb bovins sélectionnés : {1}", _Bovins.Count, _Bovins.NombreTotalSelectionne)
      Me.MultiSelectBovins.LinkedElementsCount = _Bovins.Count
      Btn_Print.Enabled = _Bovins.NombreTotalSelectionne > 0
      Btn_Save.Enabled = _Bovins.NombreTotalSelectionne > 0
      Btn_Supprimer.Enabled = _Bovins.Count > 0
    End If
  End Sub

#End Region

#Region "Methode de remplissage"

  ''' <summary>
  ''' Clears the list and the id set together so that later duplicate checks match the grid.
  ''' </summary>
  Private Sub ClearListe()
    _Bovins.Clear()
    _DicBovins.Clear()
    dBindListeBovins.ResetBindings(False)
    Me.CompteElements()
  End Sub

  ''' <summary>
  ''' With no year chosen, the event selector is emptied. Otherwise each event for that year is
  ''' added under its id and title, with the entity kept as the model that SelectedModel returns
  ''' later.
  ''' </summary>
  Private Sub LoadManifestations()
    If Me.ctlAnnee.Annee Is Nothing Then
      Me.cmbEvenement.Clear()
    Else
      Dim col As New GallaTor.UI.Specialized.IntegerComboItemCollection
      For Each eve In EvenementCollection.Load(Me.ctlAnnee.Annee)
        col.Add(eve.IdEvenement, eve.Titre, eve)
      Next
      Me.cmbEvenement.Initialize(col)
    End If
    MajAffiche()
  End Sub

  ''' <summary>
  ''' Reloads the groups for the chosen event and empties the animal list, since its entries belong
  ''' to the previous event.
  ''' </summary>
  Private Sub LoadRaces()
    Dim eve As Evenement = TryCast(Me.cmbEvenement.SelectedModel, Evenement)
    If eve Is Nothing Then
      Me.cmbGroupe.Clear()
    Else
      Dim col As New GallaTor.UI.Specialized.IntegerComboItemCollection
      For Each grp In GroupeCollection.Load(eve, True)
        col.Add(grp.IdGroupe, grp.Titre, grp)
      Next
      Me.cmbGroupe.Initialize(col)
    End If
    ' Pour le moment on vide..
    ClearListe()
    Me.CompteElements()
    MajAffiche()
  End Sub

  ''' <summary>
  ''' A group flagged IsAllGroup gets a single section entry built by `Section.AllSection`. Other
  ''' groups get their loaded sections, and with no event or group the selector is cleared.
  ''' </summary>
  Private Sub LoadComboSection()
    Dim eve As Evenement = TryCast(Me.cmbEvenement.SelectedModel, Evenement)
    Dim grp As Groupe = TryCast(Me.cmbGroupe.SelectedModel, Groupe)
    Dim col As New GallaTor.UI.Specialized.IntegerComboItemCollection
    If grp Is Nothing Or eve Is Nothing Then
      Me.cmbSection.Clear()
    ElseIf grp.IsAllGroup Then
      Dim listeVide = SectionCollection.NewInstance
      listeVide.Insert(0, Section.AllSection(grp))
      For Each sect In listeVide
        col.Add(sect.IdSection, sect.Description, sect)
      Next
      Me.cmbSection.Initialize(col)
    Else
      For Each sect In SectionCollection.Load(grp, True)
        col.Add(sect.IdSection, sect.Description, sect)
      Next
      Me.cmbSection.Initialize(col)
    End If
    MajAffiche()
  End Sub

#End Region

#Region " Methode d'impression "

  ''' <summary>
  ''' Removes each reported record from both `_Bovins` and the id set, so that after a run only
  ''' unprocessed rows remain. The caller rebinds afterwards.
  ''' </summary>
  Private Sub Handle_RecordPrinted(ByVal sender As Object, ByVal e As GallaTor.Objets.Editions.EntityEventArgs(Of BovinPresente))
    Dim objT As BovinPresente = e.Current
    If objT IsNot Nothing Then
      If _DicBovins.Contains(objT.IdBovin) Then
        Dim idx As Int32 = _Bovins.FindObjectIndexByGuid(objT.ObjectId)
        If idx >= 0 Then
          _Bovins.RemoveAt(idx)
          _DicBovins.Remove(objT.IdBovin)
        End If
      End If
    End If
  End Sub

#End Region

#Region "Evenements"

  ''' <summary>
  ''' Changing the event reloads the groups, which also clears the list.
  ''' </summary>
  Private Sub cmbEvenement_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEvenement.ValueChanged
    LoadRaces()
  End Sub

  ''' <summary>
  ''' Changing the group reloads the sections.
  ''' </summary>
  Private Sub cmbGroupe_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGroupe.ValueChanged
    LoadComboSection()
  End Sub

  ''' <summary>
  ''' Changing the year reloads the events for that year.
  ''' </summary>
  Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
    LoadManifestations()
  End Sub



#End Region

  ''' <summary>
  ''' Marks every item as selected, then recounts so the status text and buttons follow.
  ''' </summary>
  Private Sub MultiSelectBovins_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectBovins.SelectAll
    _Bovins.SelectAll()
    CompteElements()
  End Sub

  ''' <summary>
  ''' Clears every selection, then recounts, which disables Print and Save.
  ''' </summary>
  Private Sub MultiSelectBovins_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectBovins.SelectNone
    _Bovins.SelectNone()
    CompteElements()
  End Sub
End Class
