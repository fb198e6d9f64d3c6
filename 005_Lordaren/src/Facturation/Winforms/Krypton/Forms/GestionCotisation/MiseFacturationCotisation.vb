Imports System.Windows.Forms
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
''' <summary>
''' Dernière étape de l'initialisation d'une campagne : met en facturation les factures des
''' cotisations non annulées qui ne le sont pas encore. Une demande de facturation sur une
''' cotisation est refusée tant que sa facture n'est pas mise en facturation.
''' </summary>
Public NotInheritable Class MiseFacturationCotisation

    ''' <summary>
    ''' Nothing tant qu'aucune recherche n'est faite, et de nouveau après tout changement de filtre.
    ''' </summary>
    Private _Cotisations As CotisationCollection

#Region " Evenements form "

    ''' <summary>
    ''' Loads the type list once the base form reports it is loaded. LoadTypeCotisation clears the
    ''' combo instead when the year, the organisation or the species is missing.
    ''' </summary>
    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormLoaded
        Me.LoadTypeCotisation()
    End Sub
    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ctlAnnee.FillAnnees(2008)

        Dim espList As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance()
        Dim lst As RefDiversComboItemCollection = New RefDiversComboItemCollection
        ' The species dictionary's values are wrapped in a RefFacturationDiversCollection and
        ' copied one by one into combo items. Each selected model is therefore a
        ' RefFacturationDivers, which is what MajAffiche and LoadTypeCotisation cast it back to.
        For Each elem As RefFacturationDivers In RefFacturationDiversCollection.NewInstance(CType(espList.Values, IEnumerable(Of RefFacturationDivers)))
            lst.Add(elem)
        Next
        cmbEspece.Initialize(lst)

        ' Mise en facturation à la date du jour, paiement sous un mois comme pour une facture hors
        ' prélèvement (Facture.MajDemandeFacturation).
        DtPick_MiseFact.Value = Date.Today
        ' The limit is also set here, not left only to DtPick_MiseFact_ValueChanged. So it starts
        ' one month ahead even if assigning today's date to the first picker raises no change.
        DtPick_Limite.Value = Date.Today.AddMonths(1)
    End Sub

    Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEspece.ValueChanged
        Me.LoadTypeCotisation()
    End Sub
    Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTypeCotisation.ValueChanged
        ' With no type selected, the department control is reset to Departement.Aucun. Otherwise
        ' it takes the selection zone of the chosen type.
        Dim typeCot As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)
        Me.ctlDepartement.InitializeFromZone(If(typeCot Is Nothing, Departement.Aucun, typeCot.DepartementSelectionEnum))
        ' Rows found for the previous type are dropped. Because _Cotisations becomes Nothing, no
        ' mise en facturation can run on a list that no longer matches the filters.
        Me.ResetDataSource()
    End Sub
    ''' <summary>
    ''' La date limite suit la date de mise en facturation, un mois après.
    ''' </summary>
    Private Sub DtPick_MiseFact_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DtPick_MiseFact.ValueChanged
        ' A picker cleared to Date.MinValue leaves the limit as it was. AddMonths keeps the day
        ' number and clamps to the month's end. For example, 15 March gives 15 April, and 31
        ' January gives 28 February, or 29 in a leap year.
        If DtPick_MiseFact.Value <> Date.MinValue Then DtPick_Limite.Value = DtPick_MiseFact.Value.AddMonths(1)
    End Sub

#End Region

#Region " Evenements grille "

    ''' <summary>
    ''' Valide de suite la case cochée, pour que la cotisation soit sélectionnée et le compteur à jour.
    ''' </summary>
    Private Sub dGridCotisations_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridCotisations.CurrentCellDirtyStateChanged
        ' Only checkbox edits are committed immediately. A tick then reaches Cotisation.Selected
        ' at once. The counters and the button's enabled state follow, and the bound row is
        ' refreshed. Other cells keep the grid's normal edit cycle.
        If TypeOf dGridCotisations.CurrentCell Is DataGridViewCheckBoxCell Then
            dGridCotisations.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            dBindCotisations.ResetCurrentItem()
        End If
    End Sub

#End Region

#Region " évènements boutons "

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub
    Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click
        Me.LoadCotisations()
    End Sub

    ''' <summary>
    ''' Mise en facturation de la facture de chaque cotisation cochée, enregistrée aussitôt, puis
    ''' nouvelle recherche.
    ''' </summary>
    Private Sub Btn_MettreFacturation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_MettreFacturation.Click

        Me.CursorSetHourglass()
        Me.StatusSetInfo(FormIcons.Sablier, "Mise à jour des mises en facturation ...")
        ' The progress bar is sized to the selected count. cpt only advances on selected rows, so
        ' the bar runs from 1 to that count. _Cotisations is expected to be set: OnCompteElements
        ' enables this button only when the bound list has at least one selected cotisation.
        Me.ProgressBarInitialize(Me._Cotisations.NombreTotalSelectionne)
        Dim cpt As Integer = 1

        For Each ct As Cotisation In Me._Cotisations
            If ct.Selected Then
                Me.ProgressBarSetValue(cpt)
                Me.StatusSetInfo(FormIcons.Processing, "Mise en facturation ... Cheptel {0}", ct.NumeroTiers)
                ' MettreFacturation dit lui-même le motif d'un refus.
                Dim fact As Facture = ct.Facture
                ' The short-circuit order matters. A cotisation without an invoice goes straight
                ' to the failure message. The invoice is saved only if MettreFacturation accepted
                ' the dates. One failure does not stop the loop; the next selected cotisation is
                ' still processed.
                If fact Is Nothing OrElse Not fact.MettreFacturation(DtPick_MiseFact.Value, DtPick_Limite.Value, ParamCvo.NewInstance) OrElse Not fact.SaveToDatabase Then
                    UserMessage.MessageCritical("Opération non effectuée", "La mise en facturation de la cotisation du cheptel {0} n'a pas été effectuée.", ct.NumeroTiers)
                Else
                    ' A cotisation that succeeded is unticked. The reload below runs the query
                    ' again, and it no longer returns invoices already put into invoicing. Failed
                    ' cotisations come back unselected, because LoadCotisations calls SelectNone.
                    ct.Selected = False
                End If
                cpt += 1
            End If
        Next

        Me.ResetAllStatusInfo()
        Me.LoadCotisations()

    End Sub

#End Region

#Region " événements MultiSelect "

    Private Sub MultiSelectCotisations_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectCotisations.SelectAll
        ' Does nothing before a search or after a filter change, when _Cotisations is Nothing.
        ' Refresh repaints the ticks, and CompteElements updates the counts and buttons.
        If Not _Cotisations Is Nothing Then
            For Each c As Cotisation In _Cotisations
                c.Selected = True
            Next
            dGridCotisations.Refresh()
            Me.CompteElements()
        End If
    End Sub
    Private Sub MultiSelectCotisations_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectCotisations.SelectNone
        ' Same guard as SelectAll. Deselection goes through the collection's own SelectNone.
        If Not _Cotisations Is Nothing Then
            _Cotisations.SelectNone()
            dGridCotisations.Refresh()
            Me.CompteElements()
        End If
    End Sub

#End Region

#Region " Evenements Paramètres généraux "

    Private Sub Ck_Categorie_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ckElevHCP.CheckedChanged, ckElevCPL.CheckedChanged, ckElevCPV.CheckedChanged, ckElevCPLV.CheckedChanged
        ' The Loaded check keeps checkbox events raised while the form is being built from
        ' dropping the data source.
        If Me.Loaded Then Me.ResetDataSource()
    End Sub
    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        Me.LoadTypeCotisation()
    End Sub
    Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
        Me.LoadTypeCotisation()
    End Sub
    Private Sub ctlDepartement_DepartementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDepartement.DepartementChanged
        ' A department change only discards the results; the type list is unaffected.
        Me.ResetDataSource()
    End Sub

#End Region

#Region " Opérations de selection "

    Private Sub ResetDataSource()
        _Cotisations = Nothing
        ' Binding to the Cotisation type keeps the grid's columns with no rows. CompteElements
        ' then shows 0 and 0, disables the invoicing button and refreshes the search button
        ' through MajAffiche.
        dBindCotisations.DataSource = GetType(Cotisation)
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Recherche permise avec un type, et pour les bovins avec au moins une catégorie cochée.
    ''' </summary>
    Private Sub MajAffiche()
        Dim espEnum As RefFacturationDivers = CType(cmbEspece.SelectedModel, RefFacturationDivers)
        Dim typeCot As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)
        ' The species whose ValRef is "BO" is the only one that shows the category panel.
        Dim estBovin As Boolean = Not espEnum Is Nothing AndAlso espEnum.ValRef = "BO"
        panCategorieBovin.Visible = estBovin
        ' Or binds tighter than OrElse, so any one of the four boxes is enough. For example, a
        ' bovine species with a type chosen and no box ticked leaves the search disabled. A
        ' non-bovine species with a type chosen enables it whatever the boxes say.
        Btn_Rechercher.Enabled = Not typeCot Is Nothing AndAlso
            (Not estBovin OrElse ckElevHCP.Checked Or ckElevCPL.Checked Or ckElevCPV.Checked Or ckElevCPLV.Checked)
    End Sub

    ''' <summary>
    ''' Types de cotisation de l'espèce pour l'année et l'organisme choisis.
    ''' </summary>
    Private Sub LoadTypeCotisation()

        If Not ctlAnnee.Annee Is Nothing AndAlso Not ctlOrganisme.Organisme Is Nothing Then
            Dim spe As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)
            If Not spe Is Nothing Then
                Dim types As IntegerComboItemCollection = New IntegerComboItemCollection
                For Each elem As TypeCotisation In TypeCotisationCollection.Load(spe.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
                    ' Each type is added with its id, its label and the TypeCotisation itself as
                    ' model. The model is what cmbTypeCotisation.SelectedModel hands back to the
                    ' other handlers.
                    types.Add(elem.IdTypeCotisation, elem.Libelle, elem)
                Next
                ' An empty list falls through to Clear, just as missing criteria do.
                ' CompteElements runs in both paths so MajAffiche re-evaluates the search button
                ' against the new type selection.
                If types.Count <> 0 Then
                    cmbTypeCotisation.Initialize(types)
                    Me.CompteElements()
                    Exit Sub
                End If
            End If
        End If

        cmbTypeCotisation.Clear()
        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' Cotisations non annulées et pas encore mises en facturation, comme ExtractCotisation les charge.
    ''' </summary>
    Private Sub LoadCotisations()

        ' A type is required here. The search button calling this is enabled only when MajAffiche
        ' finds a selected type, and Btn_MettreFacturation_Click reaches this only after a search.
        Dim aRechercher As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)

        ' The type's own campaign is used with the chosen department and the four category flags.
        ' HandleBaseFormEvents receives the load progress that BeginExecQueryAction and
        ' BeginLoadDataAction turn into status messages.
        _Cotisations = CotisationCollection.Load(
                                aRechercher.Campagne,
                                aRechercher,
                                ctlDepartement.Departement,
                                TriState.False,
                                TriState.False,
                                TriState.Empty,
                                TriState.Empty,
                                ckElevHCP.Checked,
                                ckElevCPL.Checked,
                                ckElevCPV.Checked,
                                ckElevCPLV.Checked,
                                AddressOf Me.HandleBaseFormEvents)

        If _Cotisations Is Nothing Then
            dBindCotisations.DataSource = GetType(Cotisation)
        Else
            ' Every row starts unticked, whatever selection the loaded objects carry.
            _Cotisations.SelectNone()
            dBindCotisations.DataSource = _Cotisations
        End If

        Me.CompteElements()

    End Sub

#End Region

#Region " Compteurs de lignes marquées "

    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

        MyBase.OnCompteElements(e)

        ' The count reads the bound list rather than _Cotisations. After ResetDataSource the list
        ' is not a CotisationCollection, which takes the zero branch.
        Dim col As CotisationCollection = TryCast(dBindCotisations.List, CotisationCollection)
        If col Is Nothing OrElse col.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", 0, 0)
            Btn_MettreFacturation.Enabled = False
        Else
            ' Example: 12 rows with 3 ticked shows 12 and 3 and enables the button; 12 rows with
            ' none ticked disables it.
            Me.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", col.Count, col.NombreTotalSelectionne)
            Btn_MettreFacturation.Enabled = col.NombreTotalSelectionne > 0
        End If

        Me.MultiSelectCotisations.LinkedElementsCount = Me.dBindCotisations.Count
        ' Every recount also refreshes the species panel and the search button.
        Me.MajAffiche()

    End Sub

#End Region

#Region " Evenement chargement "

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        ' Status text while the query runs, shown after the base handling.
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations ...")
    End Sub
    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        ' Status text while the rows are read.
        Me.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...")
    End Sub

#End Region

End Class
End Namespace
