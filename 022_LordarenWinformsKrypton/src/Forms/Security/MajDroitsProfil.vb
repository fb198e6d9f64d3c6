Imports System.ComponentModel
Imports GallaTor.UI
Imports Lordaren.Progs.Objets.Security
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Data

Namespace Forms.Security

    ''' <summary>
    ''' This form edits the rights of one profile. Rights move between the available TypeDroit list
    ''' and the profile's AffectationDroit list until the changes are saved or cancelled.
    ''' </summary>
    Public NotInheritable Class MajDroitsProfil
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Variables privées "

        Private Enum GridEnum
            Disponible
            Selectionne
        End Enum

        Private _ElementsDispo As BindingList(Of TypeDroit)
        Private _ElementsSelect As BindingList(Of AffectationDroit)
        Private _Profil As Profil
        Private _BSuspendDataLoading As Boolean
        Private _BAllowClosing As Boolean
        Private _BDroitsModifies As Boolean

#End Region

        ''' <summary>
        ''' This event is raised once per outcome: Creation or Modification after a successful save,
        ''' or Abandon after a cancel.
        ''' </summary>
        Public Event ProfilUpdated As EventHandler(Of ProfilUpdatedEventArgs)
        Private Sub OnProfilUpdated(e As ProfilUpdatedEventArgs)
            RaiseEvent ProfilUpdated(Me, e)
        End Sub

#Region " Constructeurs "

        ''' <summary>
        ''' Construit un nouveau profil
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(ByVal app As LordarenApplication)
            Me.InitializeComponent()
            ' The null check comes after InitializeComponent, so the controls are built even when
            ' the argument is rejected.
            If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
            Dim prof As New Profil(app)
            Me.InitForm(prof)
        End Sub

        ''' <summary>
        ''' Maj ds droits d'un profil existant
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(ByVal prof As Profil)
            Me.InitializeComponent()
            If prof Is Nothing Then Throw New ArgumentNullException(NameOf(prof))
            Me.InitForm(prof)
        End Sub

        Private Sub InitForm(prof As Profil)

            ' Loading stays suspended until FormLoaded clears this flag.
            _BSuspendDataLoading = True
            _BAllowClosing = False
            _Profil = prof

            CreateColums(Me.dGrid_ElementsDispo, GridEnum.Disponible)
            CreateColums(Me.dGrid_ElementsRattachees, GridEnum.Selectionne)
            Me.dBindProfil.DataSource = _Profil
        End Sub

#End Region

#Region " evenements "

        Private Sub Me_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormLoaded
            CursorSetDefaut()

            _BSuspendDataLoading = False
            LoadElements()
        End Sub

        Private Sub Me_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            If Not _BAllowClosing Then
                If Not Me.ExitWithoutSaving() Then
                    e.Cancel = True
                Else
                    _Profil.Reload()
                    OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.Abandon))
                End If
            End If
        End Sub

        Private Sub btnAjouterDroit_Click(sender As System.Object, e As System.EventArgs) Handles btnAjouterDroit.Click
            AjouterElement()
        End Sub

        Private Sub btnRetirerDroit_Click(sender As System.Object, e As System.EventArgs) Handles btnRetirerDroit.Click
            RetirerElement()
        End Sub

        Private Sub btnRetirerTout_Click(sender As System.Object, e As System.EventArgs) Handles btnRetirerTout.Click
            RetirerTout()
        End Sub

        Private Sub btnAnnuler_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnuler.Click

            If Not Me.ExitWithoutSaving() Then Exit Sub

            ' The in-memory edits are dropped before listeners receive the Abandon outcome.
            _Profil.Reload()
            OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.Abandon))
            ' This is set before Close so FormClosing does not ask a second time.
            _BAllowClosing = True
            Me.Close()
        End Sub

        Private Sub btnEnregistrer_Click(sender As System.Object, e As System.EventArgs) Handles btnEnregistrer.Click

            CursorSetHourglass()

            ' This is captured before the save, so listeners learn whether the profile was new
            ' when the button was pressed.
            Dim MajAction As ModeMajObjet = If(_Profil.DataState = DataState.Added, ModeMajObjet.Creation, ModeMajObjet.Modification)

            'Lance les traitement sur le lsit d'objets pour les MAJ
            _Profil.TraiterAffectationDroits(_ElementsSelect)

            'Sauvegarde des modifs sur le profil
            If _Profil.SaveToDatabase() Then
                _BAllowClosing = True
            Else
                ' A profile still in Added state has no stored rights to reload, so only an
                ' existing profile reloads them after a failed save.
                If _Profil.DataState <> DataState.Added Then
                    _Profil.ReloadDroits()
                End If
            End If

            CursorSetDefaut()

            ' This is true only after a successful save, and it lets FormClosing close without
            ' asking for confirmation.
            If _BAllowClosing Then
                _Profil.Reload()
                If MajAction = ModeMajObjet.Creation Then
                    OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.Creation))
                Else
                    OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.Modification))
                End If
                Me.Close()
            End If
        End Sub

        Private Sub dGrid_ElementsDispo_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_ElementsDispo.DoubleClick
            Me.AjouterElement()
        End Sub
        Private Sub dGrid_ElementsRattachees_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_ElementsRattachees.DoubleClick
            Me.RetirerElement()
        End Sub

        Private Sub dGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_ElementsDispo.DataError, dGrid_ElementsRattachees.DataError
            ' Only errors raised while displaying a cell are suppressed. Errors from other
            ' contexts go through the grid's default handling.
            If (e.Context And DataGridViewDataErrorContexts.Display) = DataGridViewDataErrorContexts.Display Then e.Cancel = True
        End Sub

#End Region

#Region " Methodes privées "

        ''' <summary>
        ''' Charge les droits disponibles (ceux de l'application que le profil n'a pas) et des copies
        ''' des droits du profil, que TraiterAffectationDroits reprend à l'enregistrement.
        ''' </summary>
        Private Sub LoadElements()
            If _BSuspendDataLoading OrElse _Profil Is Nothing Then Exit Sub

            Dim dispo As TypeDroitCollection = TypeDroitCollection.LoadDispoForProfil(_Profil, AddressOf HandleBaseFormEvents)
            _ElementsDispo = New BindingList(Of TypeDroit)(If(dispo Is Nothing, New List(Of TypeDroit), dispo.ToList()))
            _ElementsSelect = New BindingList(Of AffectationDroit)(_Profil.Droits.Select(Function(d) d.Copy()).ToList())

            dBindElementsDispo.DataSource = _ElementsDispo
            dBindElementsRattaches.DataSource = _ElementsSelect
            MyBase.CompteElements()
        End Sub

        Private Function ExitWithoutSaving() As Boolean

            ' The prompt appears when a right has been attached or removed, or when the profile is dirty
            ' and at least one assigned right is dirty. In every other case leaving is allowed silently.
            If _Profil Is Nothing Then Return True
            If Not _Profil.IsDirty AndAlso Not _BDroitsModifies Then Return True

            'Collecte si un élément a été modifié
            Dim IsDirty As Boolean = False
            For Each attr As UpdatableDataEntity In _ElementsSelect
                If attr.IsDirty Then
                    IsDirty = True
                End If
            Next

            If Not IsDirty AndAlso Not _BDroitsModifies Then Return True

            Return UserMessage.MessageQuestion(MessageQuestionType.Warning,
                                           "Quitter sans sauvegarder les modifications ?",
                                           "Etes-vous sûr de vouloir quitter cette fenêtre sans sauvegarder les modifications de la composition de ce profil ?") = UserMessageResponse.Yes

        End Function

#Region " Affichage des datagrids "

        ''' <summary>
        ''' Gère la mise à jour de l'affichage des éléments en fonction de leurs caractéristiques
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MajAffiche()
            If _Profil Is Nothing Then
                btnAjouterDroit.Enabled = False
                btnRetirerDroit.Enabled = False
                btnRetirerTout.Enabled = False
                btnAnnuler.Enabled = False
                btnEnregistrer.Enabled = False
            Else
                ' A selection is needed to move a single right. "Remove all" needs only a
                ' non-empty assigned list.
                btnAjouterDroit.Enabled = dBindElementsDispo.Current IsNot Nothing AndAlso dBindElementsDispo.Count > 0
                btnRetirerDroit.Enabled = dBindElementsRattaches.Current IsNot Nothing AndAlso dBindElementsRattaches.Count > 0
                btnRetirerTout.Enabled = dBindElementsRattaches.Count > 0
                btnAnnuler.Enabled = True
                btnEnregistrer.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Défini ce qui se passe une fois que le chargement des données pour le controle est réussi (cas où la collection retournée contient au moins 1 élément)
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
            MyBase.OnCompteElements(e)
            Me.StatusSetInfo(FormIcons.Information, "Nb droits disponibles : {0} - Nb droits rattachés : {1}", dBindElementsDispo.Count, dBindElementsRattaches.Count)

            'Mise à jour de l'Etat des boutons
            MajAffiche()
            CursorSetDefaut()
        End Sub
#End Region

#Region " Ajout et retrait des droits "

        ''' <summary>
        ''' Bascule un élément dispo sur la liste des éements rattachés
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AjouterElement()
            'Ajout d'un nouvel élément dans la liste des droits rattachés
            If _Profil Is Nothing Then Exit Sub
            Dim Dispo As TypeDroit = DirectCast(dBindElementsDispo.Current, TypeDroit)
            If Dispo Is Nothing Then Exit Sub

            Dim droit As New AffectationDroit(_Profil, Dispo)
            _ElementsSelect.Add(droit)
            _BDroitsModifies = True

            'Suppression de l'élément dans la liste des droits disponibles
            For i As Integer = 0 To _ElementsDispo.Count - 1
                ' Rows are matched on ObjectId, and only the first match is removed.
                If _ElementsDispo(i).ObjectId = Dispo.ObjectId Then
                    _ElementsDispo.RemoveAt(i)
                    Exit For
                End If
            Next
            MyBase.CompteElements()
        End Sub

        Private Sub RetirerElement()
            If _Profil Is Nothing Then Exit Sub
            Dim Selected As AffectationDroit = DirectCast(dBindElementsRattaches.Current, AffectationDroit)
            If Selected Is Nothing Then Exit Sub

            ' An assignment already in Deleted state is moved without calling Delete again. If
            ' Delete returns False, the row stays in the assigned list.
            If Selected.DataState = DataState.Deleted OrElse Selected.Delete() Then

                'Ajout de l'élément dans la liste des droits disponibles
                _ElementsDispo.Add(Selected.TypeDroit)

                'Suppression de l'élément dans la liste des droits rattachés
                For i As Integer = 0 To _ElementsSelect.Count - 1
                    If _ElementsSelect(i).ObjectId = Selected.ObjectId Then
                        ' Focus goes to the save button before the last assigned row is removed.
                        If _ElementsSelect.Count = 1 Then
                            btnEnregistrer.Focus()
                        End If
                        _ElementsSelect.RemoveAt(i)
                        _BDroitsModifies = True
                        Exit For
                    End If
                Next

                MyBase.CompteElements()
            End If
        End Sub

        Private Sub RetirerTout()
            If _Profil Is Nothing Then Exit Sub
            For i As Integer = 0 To _ElementsSelect.Count - 1
                ' This exit is required. The fixed bound outlasts the shrinking list, and without
                ' it Item(i) would run past the end once every row is gone.
                If _ElementsSelect.Count = 0 Then Exit For

                Dim Selected As AffectationDroit = _ElementsSelect.Item(i)

                If Selected.DataState = DataState.Deleted OrElse Selected.Delete() Then
                    'Ajout de l'élément dans la liste des droits disponibles
                    _ElementsDispo.Add(Selected.TypeDroit)
                    If _ElementsSelect.Count = 1 Then
                        btnEnregistrer.Focus()
                    End If
                    _ElementsSelect.RemoveAt(i)
                    _BDroitsModifies = True
                    ' The loop bound is fixed at the starting count. Stepping i back keeps it at
                    ' 0, so each pass removes the first row. Example: 3 rows give 3 passes at
                    ' index 0, then one more pass that finds the list empty.
                    i -= 1
                Else
                    ' If one Delete returns False, the loop stops there. Rows already moved stay
                    ' in the available list.
                    Exit For
                End If
            Next
            btnEnregistrer.Focus()
            MyBase.CompteElements()
        End Sub

#End Region

#Region " Datagrids "

        Private Shared Sub CreateColums(dGrid As GallaTor.Winforms.Krypton.Controls.DataGridView, gr As GridEnum)

            ' Previously generated columns are cleared first so that the columns are not added
            ' twice.
            dGrid.ClearGeneratedColumns(False)

            Dim dFields As New DataFieldInfoCollection

            Select Case gr
                Case GridEnum.Disponible
                    ' The available grid binds TypeDroit properties and the assigned grid binds
                    ' AffectationDroit properties. Field names must match those types.
                    dFields.Add("Droit", 100, "IdTypeDroit", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    dFields.Add("Libellé", 300, "Libelle", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                Case GridEnum.Selectionne
                    dFields.Add("Droit", 100, "CodeTypeDroit", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    dFields.Add("Libellé", 300, "LibelleTypeDroit", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    ' The permission flag columns exist only on the assigned grid, which is why
                    ' that grid is not read-only.
                    dFields.Add("Accès", 50, "Acces", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
                    dFields.Add("Visu.", 50, "Visualisation", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
                    dFields.Add("Exec.", 50, "Execution", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
                    dFields.Add("Ajout", 50, "Ajout", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
                    dFields.Add("Modif.", 50, "Modification", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
                    dFields.Add("Suppr.", 50, "Suppression", False, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)
            End Select
            dGrid.GenerateColumns(dFields)

        End Sub

#End Region

#Region " Statuts et modifications "

        ''' <summary>
        ''' Défini ce qui se passe avant de démarrer l'exécution d'une requete SQL dans la base de donnée pour chargers les lignes
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des droits rattachables ...")
        End Sub

        ''' <summary>
        ''' Défini ce qui se passe avant de démarrer le rapatriement des enregistrements depuis le serveur suite à un appel SQL réussi
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            Me.StatusSetInfo(FormIcons.Import, "Chargement des droits rattachables ...")
        End Sub
#End Region

#End Region

#Region " tracking "

        Private Sub dBind_RecusRattachees_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsRattaches.CurrentChanged
            Me.MajAffiche()
        End Sub

        Private Sub dBindCommandesEnCours_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsDispo.CurrentChanged
            Me.MajAffiche()
        End Sub

#End Region

    End Class

End Namespace
