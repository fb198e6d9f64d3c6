' A form that lists the annual contributions already extracted for the chosen year, organism,
' species and contribution type. It lets the user run a new extraction, either by department and
' breeder category or for a single herd. It also opens one contribution in a MajCotisation dialog
' and deletes the selected contributions that are not validated. Changing the year, organism or
' species goes through LoadTypeCotisation, which rebuilds the type combo, the grid and the
' department combo while _BypassTypeCotisationChangedEvent stops the type combo's own handler from
' running too. _CotExtraites is the list bound to dBindCotisations, and each reload replaces it.
' OnCompteElements then recomputes counts, button states and the extract button through
' MajAffiche.
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Process.Extractions
Imports Lordaren.InterServices.Objets

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
''' <summary>
''' Offre la possibilité d'extraire les cotisations annuelles à partir des données d'albums bovins
''' </summary>
Public NotInheritable Class ExtractCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    ''' <summary>
    ''' Contributions currently bound to the grid; Nothing when year, organism or type is missing,
    ''' replaced by each LoadCotisationsExtraites and changed in place by deletion and
    ''' CotisationUpdated.
    ''' </summary>
    Private _CotExtraites As Objets.CotisationCollection
    ''' <summary>
    ''' True only while LoadTypeCotisation repopulates cmbTypeCotisation, so
    ''' cmbTypeCotisation_ValueChanged does not reload the list and departments a second time; every
    ''' exit path of LoadTypeCotisation sets it back to False.
    ''' </summary>
    Private _BypassTypeCotisationChangedEvent As Boolean
    ''' <summary>
    ''' Handed to each MajCotisation dialog opened by VisuCotisation.
    ''' </summary>
    Private ReadOnly _FactureUIWorker As UIWorkers.IEditionFactureUIWorker

    Public Sub New(factureUIWorker As UIWorkers.IEditionFactureUIWorker)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' The check runs after InitializeComponent, so a Nothing worker fails construction.
        If (factureUIWorker Is Nothing) Then
            Throw New ArgumentNullException("factureUIWorker")
        End If
        _FactureUIWorker = factureUIWorker

        ' Add any initialization after the InitializeComponent() call.
        ctlSaisieCheptel.Reset()
    End Sub

    ''' <summary>
    ''' Type loading waits for FormLoaded; LoadCotisationsExtraites returns at once while Loaded is
    ''' False.
    ''' </summary>
    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
        LoadTypeCotisation()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The year selector is filled starting from 2004.
        ctlAnnee.FillAnnees(2004)
        Dim especes As Objets.DictionarySpecialized.CotisationEspeceDictionary
        ' Species come from the values of CotisationEspeceDictionary, wrapped as combo items; a
        ' species change calls LoadTypeCotisation through cmbEspece_ValueChanged.
        especes = Objets.DictionarySpecialized.CotisationEspeceDictionary.NewInstance
        Dim list As New GallaTor.UI.Specialized.RefDiversComboItemCollection
        For Each elt As Objets.RefFacturationDivers In
            Objets.RefFacturationDiversCollection.NewInstance(especes.Values)
            list.Add(elt)
        Next
        cmbEspece.Initialize(list)

    End Sub

    Private Sub dGrid_Commandes_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles dGrid_Cotisations.DoubleClick

        VisuCotisation()
    End Sub

    ''' <summary>
    ''' A check box edit stays uncommitted until the cell leaves edit mode, so it is committed here
    ''' to let CompteElements count the new selection immediately, and ResetCurrentItem redraws the
    ''' bound row.
    ''' </summary>
    Private Sub dGrid_Cotisations_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) _
        Handles dGrid_Cotisations.CurrentCellDirtyStateChanged
        Dim dgrid As GallaTor.Winforms.Krypton.Controls.DataGridView
        dgrid = DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView)

        If (TypeOf dgrid.CurrentCell Is DataGridViewCheckBoxCell) Then
            dGrid_Cotisations.CommitEdit(DataGridViewDataErrorContexts.Commit)
            CompteElements()
            dBindCotisations.ResetCurrentItem()
        End If
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    Private Sub btnVisualiser_Click(sender As Object, e As EventArgs) Handles btnVisualiser.Click
        VisuCotisation()
    End Sub

    ''' <summary>
    ''' Extraction by department and breeder category; nothing happens without a selected
    ''' contribution type.
    ''' </summary>
    Private Sub Btn_Extract_Click(sender As Object, e As EventArgs) Handles btnExtract.Click
        Dim typeCotisation As Objets.TypeCotisation

        'Récup du type de cotisation
        typeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)
        If (typeCotisation IsNot Nothing) Then
            Dim dep As Objets.RefFacturationDivers
            Dim codeDept As String

            ' No department selected gives an empty department code to the extractor.
            dep = DirectCast(cmbDepartement.SelectedModel, Objets.RefFacturationDivers)
            If (dep IsNot Nothing) Then
                codeDept = dep.ValRef
            Else
                codeDept = String.Empty
            End If

            Dim res As Objets.CotisationCollection
            Using o As New CotisationAnnuelleExtractor()
                ' Extractor events are routed to the form's status and progress handling only for
                ' the duration of this call.
                ConnectBaseFormEvents(o)
                res = o.ExtraireCotisations(typeCotisation, _
                                             codeDept, _
                                             CInt(txtNumMaxEleveur.Value), _
                                              Ck_ElevHCP.Checked, _
                                              Ck_ElevCPL.Checked, _
                                              Ck_ElevCPV.Checked, _
                                              Ck_ElevCPLV.Checked)
                DisconnectBaseFormEvents(o)
            End Using

            ' The returned collection is not bound itself; when it is not Nothing the grid is
            ' reloaded through LoadCotisationsExtraites so it shows the stored state.
            If (res IsNot Nothing) Then
                LoadCotisationsExtraites()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Extraction for the single herd entered in ctlSaisieCheptel, with ckAllowDoublon passed as
    ''' the third argument.
    ''' </summary>
    Private Sub btnExtractCheptel_Click(sender As Object, e As EventArgs) Handles btnExtractCheptel.Click
        Dim typeCotisation As Objets.TypeCotisation

        'Récup du type de cotisation
        typeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)
        If (typeCotisation IsNot Nothing) Then
            Dim res As Objets.CotisationCollection
            Using o As New CotisationAnnuelleExtractor()
                ConnectBaseFormEvents(o)
                res = o.ExtraireCotisations(typeCotisation,
                                             ctlSaisieCheptel.Tiers,
                                             ckAllowDoublon.Checked)
                DisconnectBaseFormEvents(o)
            End Using

            If (res IsNot Nothing) Then
                LoadCotisationsExtraites()
            End If
        End If
    End Sub

    Private Sub MultiSelectCheptels_SelectAll(sender As Object, e As EventArgs) Handles MultiSelectCheptels.SelectAll
        _CotExtraites.SelectAll()
        ' Selection changes on the objects, not through the binding source, so the grid is redrawn
        ' to show the check boxes.
        dGrid_Cotisations.Refresh()
        CompteElements()
    End Sub

    Private Sub MultiSelectCheptels_SelectNone(sender As Object, e As EventArgs) Handles MultiSelectCheptels.SelectNone
        _CotExtraites.SelectNone()
        dGrid_Cotisations.Refresh()
        CompteElements()
    End Sub

    ''' <summary>
    ''' Deletes selected contributions that are not validated, after a Yes/No confirmation.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSupprimer.Click
        If (_CotExtraites Is Nothing) Then
            'aucune cotisation à effacer
            Exit Sub
        End If

        If (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Demande de confirmation", "Vous êtes sur le point de supprimer toutes les cotisations sélectionnées." & Environment.NewLine & "Voulez-vous réellement supprimer ces cotisations ?") = GallaTor.UI.Core.UserMessageResponse.No) Then
            Exit Sub
        End If

        CursorSetHourglass()
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Sablier, "Suppression des cotisations ...")

        'on supprime les éléments sélectionnés
        For i As Integer = 0 To _CotExtraites.Count - 1
            ' The For bound is evaluated once, while RemoveAt shrinks the list, so this guard
            ' stops the loop once i passes the current last index.
            If (i > _CotExtraites.Count - 1) Then Exit For
            ' The progress value is the index being scanned, which restarts from zero after each
            ' removal.
            ProgressBarSetValue(i)
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Suppression des cotisations ... Cheptel {0}", _CotExtraites(i).NumeroTiers)
            ' Selected but validated items, like unselected ones, end up with Selected set to
            ' False and are kept.
            If (_CotExtraites(i).Selected) And (Not _CotExtraites(i).CotisationValidee) Then
                _CotExtraites(i).Delete()
                If (_CotExtraites(i).SaveToDatabase) Then
                    _CotExtraites.RemoveAt(i)
                    ' Setting i to -1 lets Next bring it back to 0, rescanning from the start so
                    ' items shifted down by RemoveAt are not skipped; with 3 items, removing index
                    ' 1 restarts at 0 with Count 2, and the guard exits when i reaches 2.
                    i = -1
                End If
            Else
                _CotExtraites(i).Selected = False
            End If
        Next

        ResetAllStatusInfo()
        ' The list is then reloaded, so the in-memory removals only drive the loop itself.
        LoadCotisationsExtraites()
    End Sub

    Private Sub Ck_Categorie_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Ck_ElevHCP.CheckedChanged, Ck_ElevCPL.CheckedChanged, Ck_ElevCPV.CheckedChanged, Ck_ElevCPLV.CheckedChanged
        ' Category boxes only affect the extract button, and are ignored before the form is
        ' loaded.
        If (Loaded = False) Then Exit Sub
        MajAffiche()
    End Sub

    Private Sub cmbEspece_ValueChanged(sender As Object, e As EventArgs) Handles cmbEspece.ValueChanged
        LoadTypeCotisation()
    End Sub

    Private Sub cmbTypeCotisation_ValueChanged(sender As Object, e As EventArgs) Handles cmbTypeCotisation.ValueChanged
        If (_BypassTypeCotisationChangedEvent = True) Then

            Exit Sub
        End If

        ' A new type changes the department choices and the list of extracted contributions.
        LoadCombo()
        LoadCotisationsExtraites()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
        LoadTypeCotisation()
    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
        LoadTypeCotisation()
    End Sub

    ''' <summary>
    ''' Called by the MajCotisation dialog; on Update the entry with the same ObjectId is replaced,
    ''' other actions leave the list as it is, and in every case the selection is cleared and counts
    ''' refreshed.
    ''' </summary>
    Private Sub CotisationUpdated(ByVal sender As Object, ByVal e As Objets.CotisationUpdatedEventArgs)
        Dim idx As Integer

        If (_CotExtraites Is Nothing) Then
            Exit Sub
        End If

        If (e.CurrentCotisation Is Nothing) Then
            Exit Sub
        End If

        'Récup de la cotisation dans la liste
        idx = _CotExtraites.FindObjectIndexByGuid(e.CurrentCotisation.ObjectId)

        Select Case (e.Action)
            Case GallaTor.Objets.Core.ActionRealiseSurObjet.Update
                ' An updated contribution not found in the current list is ignored, and the
                ' selection is left untouched.
                If (idx = -1) Then
                    Exit Sub
                End If
                _CotExtraites(idx) = e.CurrentCotisation

            Case GallaTor.Objets.Core.ActionRealiseSurObjet.None
                'Nothing to do
            Case GallaTor.Objets.Core.ActionRealiseSurObjet.Delete
                'Nothing to do
            Case GallaTor.Objets.Core.ActionRealiseSurObjet.Add
                'Nothing to do
            Case GallaTor.Objets.Core.ActionRealiseSurObjet.Lecture
                'Nothing to do
        End Select

        _CotExtraites.SelectNone()
        CompteElements()
    End Sub


    Private Sub MajAffiche()
        Dim espece As Objets.RefFacturationDivers
        Dim typeCotisation As Facturation.Objets.TypeCotisation

        espece = DirectCast(cmbEspece.SelectedModel, Facturation.Objets.RefFacturationDivers)
        typeCotisation = DirectCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)


        ' The breeder category panel is shown only for species codes "BO" and "MI"; for these,
        ' extraction needs at least one category checked as well as a type, e.g. "BO" with no box
        ' checked disables the button.
        If (espece IsNot Nothing) AndAlso ((espece.ValRef = "BO") Or (espece.ValRef = "MI")) Then
            panCategorieBovin.Visible = True
            btnExtract.Enabled = (Ck_ElevHCP.Checked Or Ck_ElevCPL.Checked Or Ck_ElevCPV.Checked Or Ck_ElevCPLV.Checked) AndAlso (typeCotisation IsNot Nothing)
        Else
            panCategorieBovin.Visible = False
            ' Other species need only a selected contribution type.
            btnExtract.Enabled = (typeCotisation IsNot Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Builds the department combo from the selected type's CodeDepartementSelection; with no type
    ''' the combo is initialized empty.
    ''' </summary>
    Public Sub LoadCombo()
        Dim typeCotisation As Facturation.Objets.TypeCotisation
        typeCotisation = DirectCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)

        Dim lst As Objets.RefFacturationDiversCollection = Objets.RefFacturationDiversCollection.NewInstance
        Dim LstDep As Objets.DictionarySpecialized.CotisationDeptSelectionDictionary
        LstDep = Objets.DictionarySpecialized.CotisationDeptSelectionDictionary.NewInstance

        If (typeCotisation IsNot Nothing) Then
            Select Case (typeCotisation.CodeDepartementSelection)
                ' The code "AL" offers three entries, "AL", "67" and "68", while any other code
                ' gives the single matching dictionary entry.
                Case "AL"
                    lst.Add(LstDep.Item("AL"))
                    lst.Add(LstDep.Item("67"))
                    lst.Add(LstDep.Item("68"))
                Case Else
                    lst.Add(LstDep.Item(typeCotisation.CodeDepartementSelection))
            End Select
        End If

        Dim list As New GallaTor.UI.Specialized.RefDiversComboItemCollection
        For Each elt As Objets.RefFacturationDivers In lst
            list.Add(elt)
        Next
        cmbDepartement.Initialize(list)
    End Sub


    ''' <summary>
    ''' Rebuilds the type combo for the selected species, year and organism, then reloads the list
    ''' and departments on each of its three exit paths.
    ''' </summary>
    Private Sub LoadTypeCotisation()
        Dim espece As Objets.RefFacturationDivers
        Dim typeCotisation As GallaTor.UI.Specialized.IntegerComboItemCollection

        _BypassTypeCotisationChangedEvent = True

        ' Without a year and an organism no type can be loaded, so the combo, list and departments
        ' are cleared.
        If ((ctlAnnee.Annee Is Nothing) OrElse (ctlOrganisme.Organisme Is Nothing)) Then
            'Condition non remplie
            cmbTypeCotisation.Clear()
            LoadCotisationsExtraites()
            LoadCombo()

            _BypassTypeCotisationChangedEvent = False
            Exit Sub
        End If

        espece = TryCast(cmbEspece.SelectedModel, Facturation.Objets.RefFacturationDivers)
        If (espece IsNot Nothing) Then
            typeCotisation = New GallaTor.UI.Specialized.IntegerComboItemCollection
            ' Types are loaded for the species code, year and organism, each keyed by
            ' IdTypeCotisation and shown by Libelle.
            For Each cot As Objets.TypeCotisation In Objets.TypeCotisationCollection.Load(espece.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
                typeCotisation.Add(cot.IdTypeCotisation,
                                    cot.Libelle,
                                    cot)
            Next
            If ((typeCotisation IsNot Nothing) AndAlso (typeCotisation.Count <> 0)) Then
                cmbTypeCotisation.Initialize(typeCotisation)

                CompteElements()
                LoadCotisationsExtraites()
                LoadCombo()

                _BypassTypeCotisationChangedEvent = False
                Exit Sub
            End If
        End If

        ' Reached when no species is selected or no type matches; both clear the combo like the
        ' missing year case.
        cmbTypeCotisation.Clear()
        LoadCotisationsExtraites()
        LoadCombo()

        _BypassTypeCotisationChangedEvent = False
    End Sub

    ''' <summary>
    ''' Loads the contributions stored for the selected year and type, or clears the grid through
    ''' ClearList_Exit when year, organism or type is missing.
    ''' </summary>
    Private Sub LoadCotisationsExtraites()
        Dim typeCotisation As Objets.TypeCotisation

        If (Loaded = False) Then Exit Sub

        If ((ctlAnnee.Annee Is Nothing) OrElse (ctlOrganisme.Organisme Is Nothing)) Then
            GoTo ClearList_Exit
        End If

        typeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Objets.TypeCotisation)
        If (typeCotisation Is Nothing) Then
            GoTo ClearList_Exit
        End If

        txtLibelleZone.Text = typeCotisation.LibelleDepartementSelection

        ' The fixed literal arguments are passed as they stand; load events go to
        ' HandleBaseFormEvents for status display.
        _CotExtraites = Objets.CotisationCollection.Load(ctlAnnee.Annee,
                                                         typeCotisation, 0, -2, 0, -2, -2, True, True, True, True,
                                                         AddressOf HandleBaseFormEvents)
        If (_CotExtraites Is Nothing) Then
            ' Binding a type instead of a list leaves the grid empty with the Facture columns.
            dBindCotisations.DataSource = GetType(Objets.Facture)
        Else
            ' A freshly loaded list starts with nothing selected, so deletion stays disabled until
            ' the user ticks rows.
            _CotExtraites.SelectNone()
            _CotExtraites.DeleteOnListRemove = False
            dBindCotisations.DataSource = _CotExtraites
        End If
        CompteElements()
        Exit Sub

' Shared clear path for all missing preconditions.
ClearList_Exit:
        txtLibelleZone.Text = String.Empty
        _CotExtraites = Nothing
        dBindCotisations.DataSource = GetType(Objets.Facture)
        CompteElements()
    End Sub

    ''' <summary>
    ''' Runs on every CompteElements call and refreshes status text, the visualise, delete and
    ''' multi-select controls, the header count and the extract button.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)
        btnVisualiser.Enabled = (dBindCotisations.Current IsNot Nothing)

        ' With zero rows _CotExtraites is not read, since the clear path sets it to Nothing.
        If (dBindCotisations.Count = 0) Then
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", 0, 0)
            btnSupprimer.Enabled = False
        Else
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", _
                          _CotExtraites.Count,
                          _CotExtraites.NombreTotalSelectionne)
            ' Deletion is enabled only when at least one contribution is selected.
            btnSupprimer.Enabled = (_CotExtraites.NombreTotalSelectionne > 0)
        End If
        MultiSelectCheptels.LinkedElementsCount = dBindCotisations.Count

        hgrCotisations.ValuesPrimary.Description = "Nb : {0}".ToFormatInvariant(dBindCotisations.Count)

        ' Calling MajAffiche here keeps the extract button in step with every count refresh.
        MajAffiche()

    End Sub

    ''' <summary>
    ''' Opens the current row in a modal MajCotisation dialog; nothing happens when no row is
    ''' current.
    ''' </summary>
    Private Sub VisuCotisation()
        Dim rowView As Objets.Cotisation
        Dim fmrCot As MajCotisation

        rowView = DirectCast(dBindCotisations.Current, Objets.Cotisation)
        If (rowView Is Nothing) Then
            Exit Sub
        End If

        fmrCot = New MajCotisation(rowView, _FactureUIWorker)

        Try
            ' The update handler is attached only while the dialog is shown, and the Finally block
            ' disposes the dialog even if ShowDialog throws.
            AddHandler fmrCot.CotisationUpdated, AddressOf CotisationUpdated
            fmrCot.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterOnOwnerForm, Me)
            RemoveHandler fmrCot.CotisationUpdated, AddressOf CotisationUpdated
        Finally
            If (fmrCot IsNot Nothing) Then fmrCot.Dispose()
            fmrCot = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Status shown while the base form reports the query phase of a contribution load.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations extraites ...")
    End Sub

    ''' <summary>
    ''' Status shown while loaded rows are being read.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des cotisations extraites ...")
    End Sub


End Class
End Namespace
