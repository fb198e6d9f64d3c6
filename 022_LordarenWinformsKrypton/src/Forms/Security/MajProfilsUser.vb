' Lets an operator choose which profiles are attached to a registered user, using one grid of
' available profiles and one grid of current assignments. The constructor stores the user and
' builds both grids' columns while loading is held back. FormLoaded then lets LoadElements fill
' two BindingLists: the profiles not yet assigned, and copies of the user's assignments. Adding or
' removing moves items between the lists, sets _BProfilsModifies and ends with CompteElements,
' while the OnCompteElements override refreshes the status text and the buttons. Saving hands the
' copied list to TraiterAffectationProfils before SaveToDatabase, and both save and cancel raise
' UserUpdated before closing.
Imports System.ComponentModel
Imports GallaTor.Data
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core


Namespace Forms.Security
''' <summary>
''' Modification des profils/applications rattachables à un utilisateur
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class MajProfilsUser
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region "Declarations"

#Region "internal"
    ''' <summary>
    ''' Picks which column layout CreateColums builds: available profiles or current assignments.
    ''' </summary>
    Private Enum GridEnum
        Disponible
        Selectionne
    End Enum
#End Region

#End Region

#Region "Private"
    ''' <summary>
    ''' Liste des applications/profils disponibles (non affectés)
    ''' </summary>
    ''' <remarks></remarks>
    Dim _ElementsDispo As BindingList(Of Progs.Objets.Security.Profil)

    ''' <summary>
    ''' Liste des affectations actuelles
    ''' </summary>
    ''' <remarks></remarks>
    Dim _ElementsSelect As BindingList(Of Progs.Objets.Security.AffectationUsers)

    ''' <summary>
    ''' Set once in the constructor, which throws on Nothing, so the Nothing checks in later methods
    ''' only guard against that case.
    ''' </summary>
    Private ReadOnly _User As Progs.Objets.Security.RegisteredUser

    ''' <summary>
    ''' True from construction until FormLoaded, so LoadElements does nothing before the form has
    ''' loaded.
    ''' </summary>
    Private _BSuspendDataLoading As Boolean
    ''' <summary>
    ''' Set only after a confirmed cancel or a successful save, so the Close that follows is not
    ''' stopped by the unsaved-changes question.
    ''' </summary>
    Private _BAllowClosing As Boolean
    ''' <summary>
    ''' Set by every add or remove and never cleared, so the unsaved-changes question stays active
    ''' until the form closes.
    ''' </summary>
    Private _BProfilsModifies As Boolean
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised just before the form closes, with action Annulé on cancel, or Ajouté or Modifié after
    ''' a successful save.
    ''' </summary>
    Public Event UserUpdated As EventHandler(Of Progs.Objets.Security.RegisteredUserUpdatedEventArgs)

    Private Sub OnUserUpdated(ByVal e As Progs.Objets.Security.RegisteredUserUpdatedEventArgs)
        RaiseEvent UserUpdated(Me, e)
    End Sub
#End Region

#Region "Constructors"
    Public Sub New(ByVal user As Progs.Objets.Security.RegisteredUser)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        If user Is Nothing Then
            Throw New System.ArgumentNullException("user")
        End If

        _BSuspendDataLoading = True
        _BAllowClosing = False

        _User = user

        'Mise en forme de la grille des objets disponibles
        CreateColums(dGrid_ElementsDispo, GridEnum.Disponible)
        'Mise en forme de la grille des objets affectés
        CreateColums(dGrid_ElementsRattachees, GridEnum.Selectionne)

        ' Binds the user itself so the controls on dBindUser show its fields.
        dBindUser.DataSource = _User

    End Sub
#End Region

#Region "Form management"
    Private Sub Me_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
        CursorSetDefaut()
        _BSuspendDataLoading = False
        LoadElements()
    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closings started by cancel or save have already been settled, so they skip the question.
        If _BAllowClosing Then Exit Sub

        If Not ExitWithoutSaving() Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnAjouterDroit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAjouterDroit.Click
        AjouterElement()
    End Sub

    Private Sub btnRetirerDroit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRetirerDroit.Click
        RetirerElement()
    End Sub

    Private Sub btnRetirerTout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRetirerTout.Click
        RetirerTout()
    End Sub


    Private Sub btnAnnuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnuler.Click
        If Not ExitWithoutSaving() Then Exit Sub

        ' Reload drops any in-memory changes to the user before listeners are told the edit was
        ' cancelled.
        _User.Reload()
        OnUserUpdated(New Progs.Objets.Security.RegisteredUserUpdatedEventArgs(_User, GallaTor.Objets.Core.ActionRealiseSurObjet.Annulé))

        _BAllowClosing = True
        Close()
    End Sub

    Private Sub btnEnregistrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnregistrer.Click
        CursorSetHourglass()


        ' Read before SaveToDatabase and Reload, so the event reports whether the user was new
        ' when the save began.
        Dim mode As ModeMajObjet
        If _User.DataState = GallaTor.Objets.Core.DataState.NewEntity Then
            mode = ModeMajObjet.Insertion
        Else
            mode = ModeMajObjet.Modification
        End If

        ' The edited copies are applied to the user here, and only here, just before the database
        ' save.
        _User.TraiterAffectationProfils(_ElementsSelect)

        If _User.SaveToDatabase() Then
            _BAllowClosing = True
        Else
            ' On failure the form stays open. An existing user has its profiles reloaded, while a
            ' new user keeps its in-memory profiles so the operator can retry.
            If _User.DataState <> GallaTor.Objets.Core.DataState.NewEntity Then
                'L'enreg. a échoué : on recharge les profils de l'utilisateur
                _User.ReloadProfils()
            End If
        End If

        CursorSetDefaut()

        'On procède à la fermeture car les infos sont sauvegardées
        If _BAllowClosing Then
            ' Reload runs after a successful save, before the event carries the user to listeners.
            _User.Reload()

            If mode = ModeMajObjet.Insertion Then
                OnUserUpdated(New Progs.Objets.Security.RegisteredUserUpdatedEventArgs(_User, GallaTor.Objets.Core.ActionRealiseSurObjet.Ajouté))
            Else
                OnUserUpdated(New Progs.Objets.Security.RegisteredUserUpdatedEventArgs(_User, GallaTor.Objets.Core.ActionRealiseSurObjet.Modifié))
            End If

            Close()
        End If
    End Sub

    Private Sub dGrid_ElementsDispo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_ElementsDispo.DoubleClick
        AjouterElement()
    End Sub

    Private Sub dGrid_ElementsRattachees_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_ElementsRattachees.DoubleClick
        RetirerElement()
    End Sub

    Private Sub dGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_ElementsDispo.DataError, _
                                                                                                          dGrid_ElementsRattachees.DataError

        ' Formatting errors are cancelled silently. Errors in other contexts are left to the
        ' grid's default handling.
        If (e.Context And DataGridViewDataErrorContexts.Formatting) = DataGridViewDataErrorContexts.Formatting Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True when there is nothing to lose. The question is only asked when a profile was
    ''' attached or detached, or when the user is dirty and at least one assignment is dirty.
    ''' </summary>
    Private Function ExitWithoutSaving() As Boolean

        If _User Is Nothing Then Return True
        ' With neither the user dirty nor any attach or detach, there is nothing to lose. A dirty
        ' user whose assignments are all clean also ends with True, without asking.
        If Not _User.IsDirty AndAlso Not _BProfilsModifies Then Return True

        'Test si un profil a été rattaché ou détaché
        Dim bIsDirty As Boolean = _BProfilsModifies
        ' Also catches edits made inside assignments that were neither added nor removed.
        For Each pr As Progs.Objets.Security.AffectationUsers In _ElementsSelect
            If pr.IsDirty Then
                bIsDirty = True
            End If
        Next

        If Not bIsDirty Then Return True

        Dim res As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.OuiNon, _
                                                          "Quitter sans sauvegarder les modifications ?", _
                                                          "Etes-vous sûr de vouloir quitter cette fenêtre sans sauvegarder les modifications des profils de cet utilisateur ?")

        ' Only Yes allows leaving. Any other response returns False, which cancels the closing or
        ' aborts the cancel.
        ExitWithoutSaving = (res = UserMessageResponse.Yes)

    End Function

    Private Sub MajAffiche()
        If _User Is Nothing Then
            btnAjouterDroit.Enabled = False
            btnRetirerDroit.Enabled = False
            btnRetirerTout.Enabled = False
            btnAnnuler.Enabled = False
            btnEnregistrer.Enabled = False
        Else
            ' Needs both a current row and a non-empty list, so an empty grid disables the button.
            btnAjouterDroit.Enabled = (dBindElementsDispo.Current IsNot Nothing AndAlso dBindElementsDispo.Count > 0)
            btnRetirerDroit.Enabled = (dBindElementsRattaches.Current IsNot Nothing AndAlso dBindElementsRattaches.Count > 0)
            ' Remove-all depends only on the assigned list having items, not on a current row.
            btnRetirerTout.Enabled = (dBindElementsRattaches.Count > 0)
            btnAnnuler.Enabled = True
            btnEnregistrer.Enabled = True
        End If
    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)

        ' Shows both counts, for example "Nb profils disponibles : 4 - Nb profils rattachés : 2",
        ' then refreshes the buttons.
        StatusSetInfo(FormIcons.Information, "Nb profils disponibles : {0} - Nb profils rattachés : {1}", dBindElementsDispo.Count, dBindElementsRattaches.Count)
        MajAffiche()
        CursorSetDefaut()
    End Sub


#End Region

#Region "Fcts privées"
    ''' <summary>
    ''' Charge les profils disponibles (non affectés à l'utilisateur) et des copies des affectations
    ''' de l'utilisateur, que TraiterAffectationProfils reprend à l'enregistrement.
    ''' </summary>
    Private Sub LoadElements()
        ' Calls made before FormLoaded, or with no user, are ignored.
        If _BSuspendDataLoading OrElse _User Is Nothing Then Exit Sub

        Dim dispo As Progs.Objets.Security.ProfilCollection = Progs.Objets.Security.ProfilCollection.LoadDispoForUser(_User, AddressOf HandleBaseFormEvents)
        ' A Nothing result from LoadDispoForUser becomes an empty list, so the grid and the add
        ' logic still have a list to work on.
        _ElementsDispo = New BindingList(Of Progs.Objets.Security.Profil)(If(dispo Is Nothing, New List(Of Progs.Objets.Security.Profil), dispo.ToList()))
        ' Copies keep _User.Profils unchanged until the save. Removals then act on the copies, not
        ' on the user's own assignments.
        _ElementsSelect = New BindingList(Of Progs.Objets.Security.AffectationUsers)(_User.Profils.Select(Function(a) a.Copy()).ToList())

        dBindElementsDispo.DataSource = _ElementsDispo
        dBindElementsRattaches.DataSource = _ElementsSelect
        CompteElements()
    End Sub

    Private Sub AjouterElement()
        If _User Is Nothing Then Exit Sub

        Dim prof As Progs.Objets.Security.Profil = CType(dBindElementsDispo.Current, Progs.Objets.Security.Profil)
        If prof Is Nothing Then Exit Sub

        'Ajout du profil à la liste des éléments sélectionnés
        Dim ai As New Progs.Objets.Security.AffectationUsers(_User, prof)
        _ElementsSelect.Add(ai)
        _BProfilsModifies = True

        'Retrait du profil de la liste des éléments disponibles
        For i As Integer = 0 To _ElementsDispo.Count - 1 Step 1
            If _ElementsDispo(i).ObjectId = prof.ObjectId Then
                _ElementsDispo.RemoveAt(i)
                Exit For
            End If
        Next

        CompteElements()
    End Sub


    Private Sub RetirerElement()
        If _User Is Nothing Then Exit Sub

        Dim ai As Progs.Objets.Security.AffectationUsers = CType(dBindElementsRattaches.Current, Progs.Objets.Security.AffectationUsers)
        If ai Is Nothing Then Exit Sub

        ' OrElse means Delete is never called on an item that was only added in this session. For
        ' any other item, a False from Delete leaves both lists unchanged.
        If ai.DataState = GallaTor.Objets.Core.DataState.Added OrElse ai.Delete() Then
            'Si l'obj n'est pas encore sauvegardé, pas besoin de faire de Delete, on l'enlève juste de la collection (revient à faire un undo)

            'Ajout de l'élément dans la liste des éléments non sélectionnés
            _ElementsDispo.Add(ai.Profil)

            'Retrait de l'élément parmi les éléments sélectionnés
            For i As Integer = 0 To _ElementsSelect.Count - 1 Step 1
                ' Items are matched by ObjectId, and only the first match is removed.
                If _ElementsSelect(i).ObjectId = ai.ObjectId Then

                    'Quand la grille devient vide, on met le focus sur le bouton enregistrer
                    If _ElementsSelect.Count = 1 Then
                        btnEnregistrer.Focus()
                    End If

                    _ElementsSelect.RemoveAt(i)

                    Exit For
                End If
            Next

            _BProfilsModifies = True
            CompteElements()
        End If
    End Sub

    Private Sub RetirerTout()
        If _User Is Nothing Then Exit Sub

        ' The loop's upper bound is fixed at the start, so each removal is followed by i -= 1 to
        ' stay on the item that slid into place. For 3 removable items the bound is 2; after the
        ' third removal i comes back to 0, Count is 0, and the check just below exits.
        For i As Integer = 0 To _ElementsSelect.Count - 1 Step 1
            If _ElementsSelect.Count = 0 Then Exit For

            Dim ai As Progs.Objets.Security.AffectationUsers = _ElementsSelect(i)

            ' Same rule as single removal: items added in this session are dropped without Delete,
            ' and any other item needs Delete to return True.
            If ai.DataState = GallaTor.Objets.Core.DataState.Added OrElse ai.Delete() Then

                'Ajout de l'élément dans la liste des éléments non sélectionnés
                _ElementsDispo.Add(ai.Profil)

                'Retrait de l'élément parmi les éléments sélectionnés
                'Quand la grille devient vide, on met le focus sur le bouton enregistrer
                If _ElementsSelect.Count = 1 Then
                    btnEnregistrer.Focus()
                End If

                _ElementsSelect.RemoveAt(i)
                _BProfilsModifies = True
                i -= 1
            Else
                ' Stops at the first item whose Delete returns False, leaving it and every later
                ' item attached.
                Exit For
            End If
        Next

        ' Focus moves to save even when some assignments stayed.
        btnEnregistrer.Focus()
        CompteElements()
    End Sub


    Private Shared Sub CreateColums(ByVal dGrid As GallaTor.Winforms.Krypton.Controls.DataGridView, ByVal gr As GridEnum)
        ' Clears the existing columns before building them from the field list.
        dGrid.ClearGeneratedColumns(False)

        Dim fieldsDisp As New DataFieldInfoCollection

        Select Case gr

            Case GridEnum.Disponible
                With fieldsDisp
                    .Add("Application", 150, "NomApplication", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    .Add("Profil", 150, "NomProfil", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    .Add("Description", 300, "Description", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                End With

            Case GridEnum.Selectionne
                With fieldsDisp
                    ' The assignment grid binds to differently named properties,
                    ' NomApplicationProfil and DescriptionProfil, for the same three headings.
                    .Add("Application", 150, "NomApplicationProfil", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    .Add("Profil", 150, "NomProfil", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                    .Add("Description", 300, "DescriptionProfil", True, True, FieldSortMode.Automatic, FieldVisualType.Text)
                End With
        End Select

        dGrid.GenerateColumns(fieldsDisp)
    End Sub

    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)

        ' Status text shown when the base form starts a query.
        StatusSetInfo(FormIcons.Loupe, "Recherche des profils rattachables ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        ' Status text shown when the base form starts loading data.
        StatusSetInfo(FormIcons.Import, "Chargement des profils rattachables ...")
    End Sub

#End Region

#Region "Evènement sur binding"
    ''' <summary>
    ''' Moving the current row in either list refreshes the add and remove buttons.
    ''' </summary>
    Private Sub dBind_RecusRattachees_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindElementsRattaches.CurrentChanged
        MajAffiche()
    End Sub

    Private Sub dBindCommandesEnCours_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindElementsDispo.CurrentChanged
        MajAffiche()
    End Sub
#End Region

End Class
End Namespace
