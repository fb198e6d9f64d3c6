' Lets the user find the contributions of one species, year, organisation and contribution type,
' tick some of them in a grid, and split the CVO out of each ticked one. Changing the year,
' organisation or species reloads the contribution types. Changing the type, department or bovine
' category clears the grid until Rechercher is pressed. The shared _Cotisations collection holds
' the rows shown and their Selected flags, and the grid, select-all/none and the split all work on
' it. Each change ends in CompteElements, which refreshes the status counts, the buttons and the
' search rules through OnCompteElements and MajAffiche.
Imports System.Windows.Forms
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Comptabilites
Imports GallaTor.Tools
Imports Lordaren.Belterex.Objets
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Winforms.Krypton.Forms.Parente

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Public NotInheritable Class RetraitCvoCotisation

    ''' <summary>
    ''' Rows from the last search, bound to dBindCotisations; Nothing after any filter change, which
    ''' makes the select-all/none handlers do nothing until the next search.
    ''' </summary>
    Private _Cotisations As CotisationCollection

#Region " Evenements form "

    ''' <summary>
    ''' Chargement de la forme
    ''' </summary>
    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormLoaded
        ' Runs after Load has filled the year and species selectors, so the contribution types can
        ' be looked up from their starting values.
        Me.LoadTypeCotisation()
    End Sub
    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ctlAnnee.FillAnnees(2008)

        Dim espList As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance()
        Dim lst As RefDiversComboItemCollection = New RefDiversComboItemCollection
        Dim elem As RefFacturationDivers
        ' The dictionary values are wrapped in a RefFacturationDiversCollection and copied one by
        ' one into combo items, because the species combo is initialised from a
        ' RefDiversComboItemCollection.
        For Each elem In RefFacturationDiversCollection.NewInstance(CType(espList.Values, IEnumerable(Of RefFacturationDivers)))
            lst.Add(elem)
        Next
        cmbEspece.Initialize(lst)
    End Sub

    ''' <summary>
    ''' Modification de la sélection de l'espèce
    ''' </summary>
    Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEspece.ValueChanged
        Me.LoadTypeCotisation()
    End Sub
    ''' <summary>
    ''' Modification du type de cotisation
    ''' </summary>
    Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTypeCotisation.ValueChanged
        Dim typeCot As TypeCotisation
        ' SelectedModel is Nothing when the type combo has been cleared, so the department
        ' selector falls back to Departement.Aucun.
        typeCot = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)
        If typeCot Is Nothing Then
            Me.ctlDepartement.InitializeFromZone(Departement.Aucun)
        Else
            Me.ctlDepartement.InitializeFromZone(typeCot.DepartementSelectionEnum)
        End If
        ' The grid is emptied because its rows belong to the previous type.
        Me.ResetDataSource()
    End Sub

#End Region

#Region " Evenements grille "

    ''' <summary>
    ''' La cellule courante a changé de statut (utiliser pour forcer la transition de la checkbox
    ''' de faux à vrai et vice versa : on force le CommitEdit de manière à ce que l'objet soit alors
    ''' réellement modifé (son état Selected/pas Selected)
    ''' </summary>
    Private Sub dGridFactures_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridFactures.CurrentCellDirtyStateChanged
        ' A checkbox edit stays uncommitted until the cell is left, so it is committed at once;
        ' otherwise Selected on the bound Cotisation, and so the selection count and RetirerCVO
        ' button, would lag one click behind.
        If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
            dGridFactures.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            ' Force le rafraichissement de l'élément courant
            dBindCotisations.ResetCurrentItem()
        End If
    End Sub

    ''' <summary>
    ''' Gestion de la couleur du font des cellules pour les objets selectionnés
    ''' </summary>
    Private Sub dGridFactures_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGridFactures.CellFormatting
        ' Only the selection column is styled: a row with no CVO, or whose CVO is already removed,
        ' gets a read-only grey checkbox, matching the rows SelectAll refuses to tick.
        Dim cot As Cotisation = CType(dGridFactures.Rows(e.RowIndex).DataBoundItem, Cotisation)

        If Not cot Is Nothing Then
            Dim cell As DataGridViewCell = dGridFactures.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If dGridFactures.Columns(e.ColumnIndex).Name = "col_Selected" Then
                ' Not binds tighter than Or, so this reads (Not HasCvo) Or HasCvoRetiree.
                If Not cot.HasCvo Or cot.HasCvoRetiree Then
                    cell.ReadOnly = True
                    e.CellStyle.BackColor = Color.Gray
                    e.CellStyle.SelectionBackColor = Color.DarkSlateGray
                End If
            End If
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

#End Region

#Region " événements MultiSelect "

    ''' <summary>
    ''' Tout sélectionner
    ''' </summary>
    Private Sub MultiSelectCotisations_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectCotisations.SelectAll
        Dim c As Cotisation
        If Not _Cotisations Is Nothing Then
            For Each c In _Cotisations
                ' Only rows that still carry a CVO are ticked; the others are set to False instead
                ' of being left as they were.
                c.Selected = c.HasCvo And Not c.HasCvoRetiree
            Next
            dGridFactures.Refresh()
            Me.CompteElements()
        End If

    End Sub
    ''' <summary>
    ''' Tout dé-sélectionner
    ''' </summary>
    Private Sub MultiSelectCotisations_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelectCotisations.SelectNone
        If Not _Cotisations Is Nothing Then
            _Cotisations.SelectNone()
            dGridFactures.Refresh()
            Me.CompteElements()
        End If

    End Sub

#End Region

#Region " évènements de Réintégration/retrait CVO de la cotisation "

    ''' <summary>
    ''' Réintégration de la CVO dans la cotisation
    ''' </summary>
    Private Sub Btn_ReintegrerCVO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ReintegrerCVO.Click

    End Sub
    ''' <summary>
    ''' Retrait de la CVO dans la cotisation
    ''' </summary>
    Private Sub Btn_RetirerCVO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RetirerCVO.Click

        If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Opération non réversible !", _
                "Le transfert que vous allez effectuer est irréversible. Etes-vous sûr de vouloir continuer ?") = _
                UserMessageResponse.Yes Then

            Me.CursorSetHourglass()
            Me.StatusSetInfo(FormIcons.Sablier, "Mise à jour des mises en facturation ...")
            ' The bar is sized to the selected count and cpt only advances on selected rows, so
            ' with 3 ticked rows the bar is set to 1, 2, then 3.
            Me.ProgressBarInitialize(Me._Cotisations.NombreTotalSelectionne)
            Dim cpt As Integer = 1

            ' A failed row is reported and the loop goes on with the next one; a failed row stays
            ' ticked only until the reload below clears every selection.
            For Each ct As Cotisation In Me._Cotisations
                If ct.Selected Then

                    Me.ProgressBarSetValue(cpt)
                    Me.StatusSetInfo(FormIcons.Processing, "Retrait de la C.V.O ... Cheptel {0}", ct.NumeroTiers)
                    ' Retrait de la CVO
                    If Not ct.CanScinderCvo Then
                        UserMessage.MessageCritical("Opération non effectuée", "Le statut de la cotisation du cheptel {0} ne permet pas le transfert de la C.V.O." & Environment.NewLine & Environment.NewLine & "Motif :" & Environment.NewLine & Environment.NewLine & "{1}", ct.NumeroTiers, ct.MotifRefusScinderCvo)
                    ElseIf Not ct.ScinderCvo() Then
                        UserMessage.MessageCritical("Opération non effectuée", "Le transfert de la C.V.O n'a pas été effectué correctement pour le cheptel {0}.", ct.NumeroTiers)
                    Else
                        ' A split row is unticked at once, so it cannot be processed twice if the
                        ' loop is run again on the same collection.
                        ct.Selected = False
                    End If
                    cpt += 1

                End If
            Next

            Me.ResetAllStatusInfo()
            Me.dBindCotisations.ResetBindings(False)

            ' The grid is refreshed from the database and every selection is cleared.
            Me.LoadCotisations()

        End If

    End Sub

#End Region

#Region " Evenements Paramètres généraux "

    Private Sub Ck_Categorie_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ckElevHCP.CheckedChanged, ckElevCPL.CheckedChanged, ckElevCPV.CheckedChanged, ckElevCPLV.CheckedChanged
        ' Loaded guards against the category boxes firing while the form is still initialising,
        ' before any search has been made.
        If Me.Loaded Then Me.ResetDataSource()
    End Sub
    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        Me.LoadTypeCotisation()
    End Sub
    Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
        Me.LoadTypeCotisation()
    End Sub
    Private Sub ctlDepartement_DepartementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDepartement.DepartementChanged
        Me.ResetDataSource()
    End Sub

#End Region

#Region " Propriétes possibles GestionFactures "

    ''' <summary>
    ''' Reset manuel de la datasource
    ''' </summary>
    Private Sub ResetDataSource()
        _Cotisations = Nothing
        ' Binding to the type instead of Nothing gives the BindingSource an empty list of
        ' Cotisation, so the grid keeps its columns and OnCompteElements sees Count = 0.
        dBindCotisations.DataSource = GetType(Cotisation)
        Me.CompteElements()
    End Sub
    ''' <summary>
    ''' Mise à jour de l'affiche
    ''' </summary>
    Private Sub MajAffiche()
        ' Modification en fonction de l'espece choisie
        Dim espEnum As RefFacturationDivers
        espEnum = CType(cmbEspece.SelectedModel, RefFacturationDivers)
        Dim typeCot As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)
        ' When the species' ValRef is "BO" the category panel is shown, and searching also needs
        ' at least one of the four categories checked; for other species a selected type is
        ' enough.
        If Not espEnum Is Nothing AndAlso espEnum.ValRef = "BO" Then
            panCategorieBovin.Visible = True
            ' Btn_Rechercher is only enabled with a type selected, which is what lets
            ' LoadCotisations read aRechercher.Campagne without a null check.
            Btn_Rechercher.Enabled = (ckElevHCP.Checked Or ckElevCPL.Checked Or ckElevCPV.Checked Or ckElevCPLV.Checked) AndAlso Not typeCot Is Nothing
        Else
            panCategorieBovin.Visible = False
            Btn_Rechercher.Enabled = Not typeCot Is Nothing
        End If
    End Sub

#End Region

#Region " Opérations de selection "

    ''' <summary>
    ''' Fonction qui recherche  le type de cotisation associé à l'espèce
    ''' </summary>
    Private Sub LoadTypeCotisation()

        ' The types depend on year, organisation and species together, so if any one is missing
        ' the combo is cleared below.
        If Not ctlAnnee.Annee Is Nothing AndAlso Not ctlOrganisme.Organisme Is Nothing Then
            Dim spe As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)
            If Not spe Is Nothing Then
                Dim tailles As IntegerComboItemCollection = New IntegerComboItemCollection
                Dim tc As TypeCotisationCollection = TypeCotisationCollection.Load(spe.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
                Dim elem As TypeCotisation
                For Each elem In tc
                    tailles.Add(elem.IdTypeCotisation, elem.Libelle, elem)
                Next

                ' An empty result also falls through to Clear, leaving no type selected and
                ' Rechercher disabled.
                If Not tailles Is Nothing AndAlso tailles.Count <> 0 Then
                    cmbTypeCotisation.Initialize(tailles)
                    Me.CompteElements()
                    Exit Sub
                End If
            End If
        End If

        cmbTypeCotisation.Clear()
        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' Chargement des données
    ''' </summary>
    Private Sub LoadCotisations()

        ' Reached only through Btn_Rechercher, which MajAffiche enables only when a type is
        ' selected.
        Dim aRechercher As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)

        ' The four category flags come straight from the checkboxes; the form's
        ' HandleBaseFormEvents is passed as the callback the load receives.
        _Cotisations = CotisationCollection.Load(
                                aRechercher.Campagne,
                                aRechercher,
                                ctlDepartement.Departement,
                                TriState.Empty,
                                TriState.True,
                                TriState.True,
                                TriState.Empty,
                                ckElevHCP.Checked,
                                ckElevCPL.Checked,
                                ckElevCPV.Checked,
                                ckElevCPLV.Checked,
                                AddressOf Me.HandleBaseFormEvents)

        ' A Nothing result is shown as an empty grid in the same way as ResetDataSource.
        If _Cotisations Is Nothing Then
            dBindCotisations.DataSource = GetType(Cotisation)
        Else
            ' Selections are cleared so each search starts with zero ticked rows and RetirerCVO
            ' disabled.
            _Cotisations.SelectNone()
            dBindCotisations.DataSource = _Cotisations
        End If

        Me.CompteElements()

    End Sub

#End Region

#Region " Compteurs de lignes marquées "

    ''' <summary>
    ''' Central refresh after any change to data or selection: status counts, button states, the
    ''' linked count of the multi-select control, then MajAffiche.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

        MyBase.OnCompteElements(e)

        If dBindCotisations.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", 0, 0)
            Btn_ReintegrerCVO.Enabled = False
            Btn_RetirerCVO.Enabled = False
        Else
            ' The cast is safe in this branch because a non-empty list can only come from binding
            ' _Cotisations; the type-only binding always has Count = 0.
            Dim col As CotisationCollection = CType(dBindCotisations.List, CotisationCollection)
            Me.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}  -  Nb cotisations sélect. : {1}", col.Count, col.NombreTotalSelectionne)
            Btn_RetirerCVO.Enabled = col.NombreTotalSelectionne > 0
            ' Btn_ReintegrerCVO is disabled in both branches.
            Btn_ReintegrerCVO.Enabled = False
        End If

        ' Gives the select-all/none control the number of rows it acts on.
        Me.MultiSelectCotisations.LinkedElementsCount = Me.dBindCotisations.Count
        Me.MajAffiche()

    End Sub

#End Region

#Region " Evenement chargement "

    ''' <summary>
    ''' Chargement des données
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        ' Status text for the query phase of a load started from this form.
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations ...")
    End Sub
    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        ' Status text for the data-loading phase that follows the query.
        Me.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...")
    End Sub

#End Region

End Class
End Namespace
