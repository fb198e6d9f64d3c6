' Fee types are loaded from the chosen campaign, organisation and species, and the search then
' loads the fees of the selected type through four tri-state filters. _Cotisations keeps the last
' search result and is bound to dBindCotisations. The status bar count is refreshed through
' CompteElements, which calls OnCompteElements. For_Load fills the campaign and species lists
' before FormLoaded first builds the type list. Changes saved in the MajCotisation dialog come
' back through its CotisationUpdated event and replace their row.
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.UIWorkers

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
''' <summary>
''' Screen for checking the bovine fees of one fee type against the cattle movements they invoice
''' (CotisationCollection.LoadForVerif). Each three-state box filters on its flag when checked or
''' unchecked, and not at all when left undetermined. A double-click opens the fee.
''' </summary>
Partial Public NotInheritable Class VerifCotisationMvtBovin

  ''' <summary>
  ''' Holds the last collection returned by LoadForVerif, or Nothing before the first search or when
  ''' the load returns Nothing; the update handler looks rows up in it.
  ''' </summary>
  Private _Cotisations As CotisationCollection
  Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

  Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
    MyBase.New()

    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    If (factureUIWorker Is Nothing) Then
      Throw New ArgumentNullException("factureUIWorker")
    End If

    _FactureUIWorker = factureUIWorker
  End Sub

  Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded
    Me.LoadTypeCotisation()
  End Sub

  Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Me.ctlAnnee.FillAnnees(2004)
    ' The species list comes from VerifCotisationEffBovin, so both verification screens offer the
    ' same species.
    cmbEspece.Initialize(VerifCotisationEffBovin.EspecesBovines())
  End Sub

  Private Sub dGridCotisations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridCotisations.DoubleClick
    Dim selectedCotisation As Cotisation = TryCast(dBindCotisations.Current, Cotisation)
    If (selectedCotisation IsNot Nothing) Then
      Me.CursorSetHourglass()
      ' The handler is attached only while the dialog is open and removed before Using disposes
      ' the form, so the disposed form keeps no reference to this screen.
      Using frm As New MajCotisation(selectedCotisation, _FactureUIWorker)
        AddHandler frm.CotisationUpdated, AddressOf Me.MajCotisation_CotisationUpdated
        frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterOnParentForm, Me)
        RemoveHandler frm.CotisationUpdated, AddressOf Me.MajCotisation_CotisationUpdated
      End Using
      Me.CursorSetDefaut()
    End If
  End Sub

  Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
    Me.Close()
  End Sub

  Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click
    Me.CursorSetHourglass()
    Me.LoadCotisations()
    Me.CursorSetDefaut()
  End Sub

  Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEspece.ValueChanged
    Me.LoadTypeCotisation()
  End Sub

  Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeCotisation.ValueChanged
    ' Results of the previous fee type are never shown against the new one.
    dBindCotisations.DataSource = GetType(Cotisation)
    Btn_Rechercher.Enabled = cmbTypeCotisation.SelectedModel IsNot Nothing
    MyBase.CompteElements()
  End Sub

  Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
    Me.LoadTypeCotisation()
  End Sub

  Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
    Me.LoadTypeCotisation()
  End Sub

  ''' <summary>
  ''' A campaign, an organisation and a species are all required; otherwise the type list is cleared
  ''' and the search disabled.
  ''' </summary>
  Private Sub LoadTypeCotisation()
    If (ctlAnnee.Annee IsNot Nothing) AndAlso (ctlOrganisme.Organisme IsNot Nothing) Then
      Dim especeModel As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)

      If (especeModel IsNot Nothing) Then
        Dim typeCotCol As New IntegerComboItemCollection
        ' Each type is keyed by IdTypeCotisation and shown by Libelle, with the TypeCotisation
        ' itself as the model, which is how LoadCotisations gets it back through SelectedModel.
        For Each typecot As TypeCotisation In TypeCotisationCollection.Load(especeModel.ValRef, ctlAnnee.Annee, Me.ctlOrganisme.Organisme)
          typeCotCol.Add(typecot.IdTypeCotisation, typecot.Libelle, typecot)
        Next

        ' An empty result falls through to the clearing below; for example, a species with no fee
        ' type for that campaign and organisation leaves the combo empty and the search disabled.
        If (typeCotCol.Count <> 0) Then
          cmbTypeCotisation.Initialize(typeCotCol)
          Btn_Rechercher.Enabled = cmbTypeCotisation.SelectedModel IsNot Nothing
          Exit Sub
        End If
      End If
    End If
    cmbTypeCotisation.Clear()
    Btn_Rechercher.Enabled = False
  End Sub

  ''' <summary>Checked asks for the flag set, unchecked for it unset, undetermined for no filter.</summary>
  Private Shared Function Filtre(ByVal ck As ComponentFactory.Krypton.Toolkit.KryptonCheckBox) As TriState
    Select Case ck.CheckState
      Case CheckState.Checked
        Return TriState.True
      Case CheckState.Unchecked
        Return TriState.False
      Case Else
        Return TriState.UseDefault
    End Select
  End Function

  Private Sub LoadCotisations()
    Dim typeCot As TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, TypeCotisation)
    If (typeCot Is Nothing) Then Return

    ' The grid is emptied first, so a load that returns Nothing leaves no rows rather than the
    ' previous results.
    Me.dBindCotisations.DataSource = GetType(Cotisation)
    ' For example, ckFactAnnule unchecked with the three other boxes undetermined passes
    ' TriState.False followed by three TriState.UseDefault.
    _Cotisations = CotisationCollection.LoadForVerif(typeCot, Filtre(ckFactAnnule), Filtre(ckFactMvt), Filtre(ckMvtPapier), Filtre(ckMvtElec), AddressOf Me.HandleBaseFormEvents)
    If _Cotisations IsNot Nothing Then Me.dBindCotisations.DataSource = _Cotisations
    MyBase.CompteElements()
  End Sub

  Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
    MyBase.OnCompteElements(e)
    ' The count is read from the binding source, so after a type change has reset it to the
    ' Cotisation type it shows 0.
    MyBase.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}", Me.dBindCotisations.Count)
  End Sub

  Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
    MyBase.BeginExecQueryAction(e)
    MyBase.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations ...", True)
  End Sub

  Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
    MyBase.BeginLoadDataAction(e)
    MyBase.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...", True)
  End Sub

  ''' <summary>An updated fee of the list takes its row.</summary>
  Private Sub MajCotisation_CotisationUpdated(ByVal sender As Object, ByVal e As CotisationUpdatedEventArgs)
    If (_Cotisations Is Nothing) OrElse (e.CurrentCotisation Is Nothing) OrElse (e.Action <> ActionRealiseSurObjet.Update) Then Return
    ' The row is found by the ObjectId GUID, so it matches even when the event carries a different
    ' instance; -1 means the fee is not in the current list.
    Dim index As Integer = Me._Cotisations.FindObjectIndexByGuid(e.CurrentCotisation.ObjectId)
    If (index = -1) Then Return
    ' Assigning by index replaces the list entry; CompteElements then refreshes the status count.
    Me._Cotisations(index) = e.CurrentCotisation
    MyBase.CompteElements()
  End Sub

End Class
End Namespace
