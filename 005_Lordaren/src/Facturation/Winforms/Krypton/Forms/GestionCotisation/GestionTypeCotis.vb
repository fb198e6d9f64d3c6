Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    ''' <summary><para>Description :</para>
    ''' <para>Formulaire de paramétrage des types de cotisation.</para></summary>
    ''' <remarks><para>Projet : Facturation Acti2000</para></remarks>
    Public NotInheritable Class GestionTypeCotis
        Inherits BaseForm

#Region "Propriétés privées"
        Private _TypeCotisations As TypeCotisationCollection
#End Region

#Region "Constructeurs"
        Public Sub New()
            InitializeComponent()
        End Sub
#End Region

#Region "Eventhandlers"
        ''' <summary>
        ''' Runs after Load has filled the selectors, once Loaded is true, so LoadTypeCotisations
        ''' can query.
        ''' </summary>
        Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded
            ' Chargement de la collection des types de cotisation
            Me.LoadTypeCotisations()
        End Sub

        Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Chargement des années
            Me.ctlAnnee.FillAnnees(2004)

            ' Remplissage du combo des espèces
            Dim espDict As DictionarySpecialized.CotisationEspeceDictionary = DictionarySpecialized.CotisationEspeceDictionary.NewInstance()
            Dim colItems As New RefDiversComboItemCollection()
            For Each rfd As RefFacturationDivers In RefFacturationDiversCollection.NewInstance(espDict.Values)
                colItems.Add(rfd)
            Next
            Me.cmbEspece.Initialize(colItems)

            ' Vidage et désactivation du grid des types de cotisation
            Me.ResetTypeCotisations()
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
            ' Unbinds the list before closing.
            Me.ResetTypeCotisations()
            Me.Close()
        End Sub

        Private Sub btnSupprTypeCotis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSupprTypeCotis.Click
            ' Nothing means no filter is loaded yet. A No answer also leaves the list untouched.
            If Me._TypeCotisations Is Nothing OrElse UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Demande de confirmation", _
                "Vous êtes sur le point de supprimer tous " & _
                "les types de cotisations sélectionnés." & Environment.NewLine & "Voulez-vous réellement supprimer " & _
                "ces type de cotisations ?") = UserMessageResponse.No Then

                Exit Sub
            End If

            ' Suppression des types de cotisation sélectionnés
            For i As Integer = 0 To Me._TypeCotisations.Count - 1
                ' si le type de cotisation a été supprimé de la liste, quitter la boucle
                If i > Me._TypeCotisations.Count - 1 Then
                    ' The For bound is read only once, so after removals the index can pass the
                    ' new end of the list; leaving here stops the scan.
                    Exit For
                End If
                ' Only rows that are both selected and unused are deleted. All other rows are
                ' unselected here, so a rescan skips them.
                If (Me._TypeCotisations(i).Selected = True) And (Me._TypeCotisations(i).EstUtilise = False) Then
                    ' Suppression du type de cotisation de la base
                    ' La suppression ne s'effectue que si le type de cotisation n'est pas utilisé
                    Me._TypeCotisations(i).Delete()
                    ' The item leaves the list only if the database save succeeds. If the save
                    ' fails, the item stays selected and the scan continues with the next row.
                    If Me._TypeCotisations(i).SaveToDatabase Then
                        ' After a removal, i = -1 plus the loop step restarts the scan at 0, since
                        ' the following items have moved down one place. Rows already passed are
                        ' unselected by then, so they are not deleted twice.
                        Me._TypeCotisations.RemoveAt(i)
                        ' On recommence la boucle à l'index -1 pour reparcourir la collection à partir du début
                        ' Ceci est indispensable en cas de suppression d'un élément dans la liste
                        i = -1
                    End If
                Else
                    ' Désélection du type de cotisation
                    Me._TypeCotisations(i).Selected = False
                End If
            Next

            ' Reloads from the database so that the grid shows what is stored, with every
            ' selection cleared.
            Me.LoadTypeCotisations()
        End Sub

        Private Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
            ' Expects a species and an organisation to be chosen. The new type takes the current
            ' filter, so it belongs to this list.
            Dim newTypeCotis As New TypeCotisation() With {.CodeEspece = Me.cmbEspece.SelectedValue.ToString(), .Campagne = Me.ctlAnnee.Annee, _
             .Organisme = Me.ctlOrganisme.Organisme, .CodeOrganismePrestation = Me.ctlOrganisme.Organisme.IdOrganisme}
            Me.AfficherDetail(newTypeCotis, ModeMajObjet.Creation)
        End Sub

        Private Sub dGrid_Commandes_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Cotisations.DoubleClick
            Me.AfficherDetail(CType(Me.dBindTypeCotisations.Current, TypeCotisation), ModeMajObjet.Modification)
        End Sub

        Private Sub dGrid_Commandes_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Cotisations.CurrentCellDirtyStateChanged
            ' A check box change would otherwise be committed only when the cell is left.
            ' Committing at once keeps the counts and the delete button in step with each click.
            If TypeOf CType(sender, DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
                ' Si la cellule est une case à cocher, enregistre automatiquement la modification
                Me.dGrid_Cotisations.CommitEdit(DataGridViewDataErrorContexts.Commit)
                ' Compte les éléments sélectionnés puis rafraichit le binding 
                Me.CompteElements()
                Me.dBindTypeCotisations.ResetCurrentItem()
            End If
        End Sub

        Private Sub dGrid_Commandes_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Cotisations.DataError
            ' Only errors raised while displaying a value are cancelled. Other contexts keep their
            ' default handling.
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

        Private Sub TypeCotisationUpdated(ByVal sender As Object, ByVal e As TypeCotisationUpdatedEventArgs)
            If Me._TypeCotisations Is Nothing OrElse e.CurrentTypeCotisation Is Nothing Then
                Exit Sub
            End If

            ' The index is -1 when the object is not in the list.
            Dim index As Integer = Me._TypeCotisations.FindObjectIndexByGuid(e.CurrentTypeCotisation.ObjectId)

            ' Mise à jour de la collection
            Select Case e.Action
                Case ActionRealiseSurObjet.Creation
                    ' A creation is added only once. If it is already present, nothing changes,
                    ' not even the selection.
                    If index = -1 Then
                        Me._TypeCotisations.Add(e.CurrentTypeCotisation)
                    Else
                        Exit Sub
                    End If
                Case ActionRealiseSurObjet.Modification
                    ' A modification replaces the item in place only if it is listed. Other
                    ' actions skip the collection update and only clear the selection.
                    If index > -1 Then
                        Me._TypeCotisations(index) = e.CurrentTypeCotisation
                    Else
                        Exit Sub
                    End If
            End Select

            Me._TypeCotisations.SelectNone()
            Me.CompteElements()
        End Sub

        Private Sub selectionCtls_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrganisme.OrganismeChanged, _
         ctlAnnee.AnneeChanged, cmbEspece.ValueChanged
            Me.LoadTypeCotisations()
        End Sub

        Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSel_Liste.SelectAll
            ' Sélectionne tous les types de cotisations
            Me._TypeCotisations.SelectAll()
            Me.CompteElements()
        End Sub

        Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSel_Liste.SelectNone
            ' Déselectionne tous les types de cotisations
            Me._TypeCotisations.SelectNone()
            Me.CompteElements()
        End Sub
#End Region

#Region "Méthodes privées"
        Private Sub AfficherDetail(ByVal typeCotis As TypeCotisation, ByVal mode As ModeMajObjet)
            ' Nothing here means no current row, for example a double-click on an empty grid. No
            ' dialog opens.
            If typeCotis Is Nothing Then
                Exit Sub
            End If

            ' Création du formulaire d'affichage/modification
            Using frm As New MajTypeCotisation(typeCotis, mode)
                ' Handle TypeCotisationUpdated pour mettre à jour la liste en mémoire client
                AddHandler frm.TypeCotisationUpdated, AddressOf Me.TypeCotisationUpdated

                ' Affichage du formulaire
                frm.ShowDialog(InitialFormPosition.CenterParent, Me)

                ' Remove Handler pour libérer les ressources en mémoire
                RemoveHandler frm.TypeCotisationUpdated, AddressOf Me.TypeCotisationUpdated
            End Using
        End Sub

        Private Sub ResetTypeCotisations()
            ' Vidage et désactivation du grid des types de cotisation
            Me.dBindTypeCotisations.DataSource = GetType(TypeCotisation)
            Me._TypeCotisations = Nothing
            Me.dBindTypeCotisations.ResetBindings(False)
            Me.CompteElements()
        End Sub

        ''' <summary>
        ''' The delete button is enabled only when a list is loaded and its selected items can be
        ''' deleted.
        ''' </summary>
        Protected Overrides Sub OnCompteElements(e As EventArgs)
            MyBase.OnCompteElements(e)

            ' Affichage du nombre total d'éléments + nombre d'éléments sélectionnés
            If Me.dBindTypeCotisations.Count = 0 Then
                ' When the grid is empty, _TypeCotisations may be Nothing, so it is not read here.
                Me.StatusSetInfo(FormIcons.Information, "Nb de types de cotisations : {0} - Nb de types de cotisations sélectionnés : {1}", 0, 0)
            Else
                Me.StatusSetInfo(FormIcons.Information, "Nb de types de cotisations : {0} - Nb de types de cotisations sélectionnés : {1}", _
                 Me.dBindTypeCotisations.Count, Me._TypeCotisations.NombreTotalSelectionne)
            End If

            ' Mise à jour du nb d'éléments dans le groupe de sélection
            Me.MultiSel_Liste.LinkedElementsCount = Me.dBindTypeCotisations.Count

            ' Activation/Désactivation des contrôles
            Me.btnSupprTypeCotis.Enabled = (Not Me._TypeCotisations Is Nothing AndAlso Me._TypeCotisations.SelectedItemsCanBeDeleted)
        End Sub

        Private Sub LoadTypeCotisations()
            ' Extraction du code espece sélectionné
            Dim codeEspeceSelected As RefFacturationDivers = CType(Me.cmbEspece.SelectedModel, RefFacturationDivers)

            ' Or evaluates every test. The Loaded check ignores selector events raised during
            ' Load; FormLoaded then does the first load.
            If Me.ctlOrganisme.Organisme Is Nothing Or Me.ctlAnnee.Annee Is Nothing Or codeEspeceSelected Is Nothing Or Not Me.Loaded Then
                Me.ResetTypeCotisations()
            Else
                ' Extraction de la collection des types de cotisation
                Me._TypeCotisations = TypeCotisationCollection.Load(codeEspeceSelected.ValRef, Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme, AddressOf Me.HandleBaseFormEvents)
                Me._TypeCotisations.SelectNone()
                ' Removing an item from the list must not delete it by itself. Deletion goes
                ' through Delete and SaveToDatabase in the delete handler.
                Me._TypeCotisations.DeleteOnListRemove = False
            End If

            If Me._TypeCotisations Is Nothing Then
                Me.dBindTypeCotisations.DataSource = GetType(TypeCotisation)
            Else
                Me.dBindTypeCotisations.DataSource = Me._TypeCotisations
            End If

            Me.dBindTypeCotisations.ResetBindings(False)
            Me.CompteElements()
        End Sub

        Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des types de cotisations ...")
        End Sub

        Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            Me.StatusSetInfo(FormIcons.Import, "Chargement des types de cotisations ...")
        End Sub
#End Region
    End Class
End Namespace
