' Settings form that lists the service offers of the organisation chosen in an organisation picker
' and lets the user create, edit or delete one in a separate edit area. The list binding source
' shows the collection held in _Offres. The edit binding source holds either a copy of the
' selected offer, a new offer, or only the OffreService type when the area is empty. _Mode records
' which of these states applies, and MajBoutons_OffreService enables controls from that mode and
' from whether the offer is already in use. After each save the list binding is refreshed and the
' edit area reset.
Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Specialized

Imports GallaTor.UI.Core
Imports GallaTor.Extensions

Namespace Forms.Parametres
Public NotInheritable Class ParamOffreService
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


    ''' <summary>
    ''' Loaded collection for the current organisation; Nothing while no organisation is selected,
    ''' which leaves the grid empty.
    ''' </summary>
    Private _Offres As OffreServiceCollection
    ''' <summary>
    ''' None when the edit area is empty, Creation after Btn_New, Edit after a double-click; this
    ''' decides which of Ajouter, Modifier and Supprimer is enabled.
    ''' </summary>
    Private _Mode As ModeMajObjet

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur de formulaires Windows.
        InitializeComponent()

        'Initialisation de variables au début du chargement
        Me._Mode = ModeMajObjet.None

    End Sub

#Region " Evènements du formulaire "

    ''' <summary>
    ''' Combos are filled first, then the offers, then the edit area is emptied so its controls
    ''' start disabled.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.LoadCombos()
        Me.LoadOffres()
        Me.Reset_ModifOffre()

    End Sub

    Private Sub Btn_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Fermer.Click

        Me.Close()
    End Sub

#End Region

#Region " Evènements pour DataGrids "

    ''' <summary>
    ''' The status count is the number of rows in the list binding source, so it follows whatever
    ''' LoadOffres or the update buttons last bound.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)

        MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information _
                             , "Nb d'offres de service : {0}" _
                             , Me.dBind_Offres.Count)
    End Sub


#End Region

#Region " Sous-procédures "

    ''' <summary>
    ''' Items come from the contract type dictionary's values, sorted by Ordre ascending, so the
    ''' combo order follows that field rather than dictionary order.
    ''' </summary>
    Private Sub LoadCombos()
        Dim col As Lordaren.Facturation.Objets.RefFacturationDiversCollection = Lordaren.Facturation.Objets.RefFacturationDiversCollection.NewInstance()
        col.AddRange(Facturation.Objets.DictionarySpecialized.TypeContratOffreServiceDictionary.NewInstance().Values)

        Dim ddlList As New RefDiversComboItemCollection()
        For Each item As Facturation.Objets.RefFacturationDivers In col.OrderBy(Function(a) a.Ordre)
            ddlList.Add(item)
        Next
        Me.cmbTypeContrat.Initialize(ddlList)
    End Sub

    Private Sub Txt_Enter(sender As Object, e As System.EventArgs) Handles txtIntitule.Enter
        DirectCast(sender, GallaTor.Winforms.Krypton.Controls.LabeledTextBox).SelectAll()
    End Sub

    'Gestionnaire de l'évènement changement de l'organisme
    '
    Private Sub ctlOrg_Organisme_OrganismeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrg_Organisme.OrganismeChanged
        LoadOffres()
    End Sub

#End Region

#Region " Evènements pour binding sources "

    ''' <summary>
    ''' Any move in the list discards the edit area; editing only starts through a double-click.
    ''' </summary>
    Private Sub dBind_Offres_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBind_Offres.CurrentChanged
        Me.Reset_ModifOffre()
    End Sub


#End Region

#Region " Fiche d'offre de service - Procédures/Fonctions de chargement et de gestion "

    'Cette sous-procédure charge les offres de service de l'organisme sélectionné
    '
    Private Sub LoadOffres()
        If Me.ctlOrg_Organisme.Organisme Is Nothing Then
            Me._Offres = Nothing
        Else
            Me._Offres = OffreServiceCollection.Load(Me.ctlOrg_Organisme.Organisme)
        End If

        'Mise à jour des données affichées dans le Datagrid qui liste les offres
        Me.dBind_Offres.DataSource = Me._Offres

        MyBase.CompteElements()
    End Sub

#End Region

#Region " Liste des offres de service - Evènements "

    ''' <summary>
    ''' Only errors raised while displaying a cell are cancelled; errors from other contexts keep
    ''' their default handling.
    ''' </summary>
    Private Sub dGrid_Offres_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_Offres.DataError
        If e.Context = DataGridViewDataErrorContexts.Display Then
            e.Cancel = True
        End If
    End Sub
    Private Sub dGrid_Offres_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_Offres.DoubleClick
        If Me.dBind_Offres.Current Is Nothing Then
            Me.Reset_ModifOffre()
        Else
            ' A copy is edited so the list item stays untouched until Modifier saves and puts the
            ' saved object back in its place.
            Me.dBind_ModifOffreService.DataSource = DirectCast(Me.dBind_Offres.Current, OffreService).Copy
            Me._Mode = ModeMajObjet.Edit
        End If
        Me.MajBoutons_OffreService()
    End Sub

    Private Sub Reset_ModifOffre()
        ' Binding to the type leaves the source with no Current item while bound controls can
        ' still resolve their properties; MajBoutons_OffreService then disables the edit controls.
        Me.dBind_ModifOffreService.DataSource = GetType(OffreService)
        Me._Mode = ModeMajObjet.None
        Me.MajBoutons_OffreService()
    End Sub

    ''' <summary>
    ''' With no offer in the edit area, only Btn_New is enabled; otherwise the mode and the in-use
    ''' flag decide.
    ''' </summary>
    Private Sub MajBoutons_OffreService()
        If Me.dBind_ModifOffreService.Current Is Nothing Then
            Me.cmbTypeContrat.ListeEnabled = False
            Me.txtIntitule.TextEnabled = False
            Me.txtDetail.TextEnabled = False

            Me.Btn_Effacer.Enabled = False
            Me.Btn_Ajouter.Enabled = False
            Me.Btn_Modifier.Enabled = False
            Me.Btn_Supprimer.Enabled = False
            Me.Btn_New.Enabled = True

            Me.lblIdPrest.Text = "ID: N/A"
        Else
            Dim currOffre As OffreService = DirectCast(Me.dBind_ModifOffreService.Current, OffreService)

            ' An offer in use keeps its type and title locked and cannot be deleted, but its
            ' detail stays editable; e.g. in Edit mode with EstUtilise True, Modifier is enabled
            ' and Supprimer is not.
            Dim isUtilise As Boolean = currOffre.EstUtilise

            Me.cmbTypeContrat.ListeEnabled = Not isUtilise
            Me.txtIntitule.TextEnabled = Not isUtilise
            Me.txtDetail.TextEnabled = True 'Toujours autorisé

            Me.Btn_Effacer.Enabled = True
            Me.Btn_Ajouter.Enabled = (Me._Mode = ModeMajObjet.Creation)
            Me.Btn_Modifier.Enabled = (Me._Mode = ModeMajObjet.Edit)
            Me.Btn_Supprimer.Enabled = (Me._Mode = ModeMajObjet.Edit) And Not isUtilise
            Me.Btn_New.Enabled = False

            Me.lblIdPrest.Text = "ID: {0}".ToFormatInvariant(currOffre.IdOffreService)
        End If

    End Sub

#Region " Liste des offres de services - Boutons de MAJ "

    Private Sub Btn_New_Click(sender As System.Object, e As System.EventArgs) Handles Btn_New.Click

        ' Without an organisation there is nothing to attach a new offer to, so the click is
        ' ignored.
        If Me.ctlOrg_Organisme.Organisme Is Nothing Then Exit Sub

        ' New offers start attached to the selected organisation with the "TR" contract type
        ' preselected.
        Dim newOffre As New OffreService() With {.Organisme = Me.ctlOrg_Organisme.Organisme, .TypeContrat = "TR"}
        Me.dBind_ModifOffreService.DataSource = newOffre

        Me._Mode = ModeMajObjet.Creation

        Me.MajBoutons_OffreService()
    End Sub

    Private Sub Btn_Effacer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Effacer.Click
        Me.Reset_ModifOffre()
    End Sub

    Private Sub Btn_Ajouter_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Ajouter.Click
        Dim currOffre As OffreService = TryCast(Me.dBind_ModifOffreService.Current, OffreService)

        If currOffre Is Nothing Then
            Me.Reset_ModifOffre()
            Exit Sub
        End If

        ' When validation fails nothing is reset, so the user can correct the entry; when the save
        ' fails the list is unchanged but the edit area is still reset.
        If currOffre.Validate Then
            If currOffre.SaveToDatabase Then
                ' The saved offer is reloaded from the database before it joins the list.
                currOffre.Reload()
                Me._Offres.Add(currOffre)
            End If

            'Mise à jour des données affichées dans le Datagrid qui liste les offres
            Me.dBind_Offres.ResetBindings(False)

            'Reset de l'offre affichée dans la zone de modification/ajout
            Me.Reset_ModifOffre()

            Me.dBind_Offres.ResetBindings(False)

            Me.CompteElements()
        End If
    End Sub

    Private Sub Btn_Modifier_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Modifier.Click
        Dim currOffre As OffreService = TryCast(Me.dBind_ModifOffreService.Current, OffreService)

        If currOffre Is Nothing Then
            Me.Reset_ModifOffre()
            Exit Sub
        End If

        ' Same flow as Ajouter, except that the saved object replaces the list item instead of
        ' being appended.
        If currOffre.Validate Then
            If currOffre.SaveToDatabase Then
                currOffre.Reload()
                ' The list item is matched by ObjectId; when none matches (-1) the list is left as
                ' is.
                Dim index As Integer = Me._Offres.FindObjectIndexByGuid(currOffre.ObjectId)
                If index <> -1 Then
                    Me._Offres(index) = currOffre
                End If
            End If

            'Mise à jour des données affichées dans le Datagrid qui liste les offres
            Me.dBind_Offres.ResetBindings(False)

            'Reset de l'offre affichée dans la zone de modification/ajout
            Me.Reset_ModifOffre()

            Me.dBind_Offres.ResetBindings(False)
        End If
    End Sub

    Private Sub Btn_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Supprimer.Click
        Dim currOffre As OffreService = TryCast(Me.dBind_ModifOffreService.Current, OffreService)

        ' Delete must return True before anything is saved; otherwise the edit area is just
        ' emptied.
        If currOffre Is Nothing OrElse currOffre.Delete = False Then
            Me.Reset_ModifOffre()
            Exit Sub
        End If

        ' The index is looked up before saving, and the item is removed only if the save succeeds
        ' and a match was found.
        Dim index As Integer = Me._Offres.FindObjectIndexByGuid(currOffre.ObjectId)
        If currOffre.SaveToDatabase Then
            If index <> -1 Then
                Me._Offres.RemoveAt(index)
            End If
        End If

        'Mise à jour des données affichées dans le Datagrid qui liste les offres
        Me.dBind_Offres.ResetBindings(False)

        'Reset de l'offre affichée dans la zone de modification/ajout
        Me.Reset_ModifOffre()

        Me.dBind_Offres.ResetBindings(False)

        ' The count is refreshed after a removal; Modifier skips this because replacing an item
        ' leaves the count unchanged.
        Me.CompteElements()

    End Sub

#End Region

#End Region

End Class
End Namespace
