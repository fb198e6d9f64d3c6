Imports System.ComponentModel
Imports Lordaren.Progs.Objets
Imports Lordaren.Progs.Objets.Security
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Security

''' <summary>Formulaire de gestion des utilisateurs affectés à un profil.</summary>
Partial Public NotInheritable Class MajUsersProfil

    Inherits BaseForm

#Region "Membres privés (variables)"

    Private _ElementsDispo As BindingList(Of RegisteredUser)
    Private _ElementsSelect As BindingList(Of AffectationUsers)

    ''' <summary>Le profil dont les utilisateurs sont gérés.</summary>
    Private ReadOnly _Profil As Profil

    ''' <summary>Mode de suspension du chargement des données.</summary>
    Private _BSuspendDataLoading As Boolean

    ''' <summary>Indique si l'on autorise ou non la fermeture de la page.</summary>
    Private _BAllowClosing As Boolean

    ''' <summary>Indique si un utilisateur a été rattaché ou détaché.</summary>
    Private _BUsersModifies As Boolean

#End Region

#Region "Evènements public"

    ''' <summary>Evènement indiquant que le profil traité par cette fenêtre a été mis à jour.</summary>
    Public Event ProfilUpdated As EventHandler(Of ProfilUpdatedEventArgs)

    ''' <summary>Indique que l'objet a été mis à jour.</summary>
    Private Sub OnProfilUpdated(ByVal e As ProfilUpdatedEventArgs)
        RaiseEvent ProfilUpdated(Me, e)
    End Sub

#End Region

#Region "Constructeur"

    ''' <summary>Initialise une nouvelle instance de Lordaren.Winforms.Krypton.Forms.Security.MajUsersProfil.</summary>
    Public Sub New(ByVal prof As Profil)
        MyBase.New()

        Call InitializeComponent()

        If prof Is Nothing Then Throw New ArgumentNullException("prof")

        _BSuspendDataLoading = True
        _BAllowClosing = False

        _Profil = prof
        CreateColums(dGrid_ElementsDispo, GridEnum.Disponible)
        CreateColums(dGrid_ElementsRattachees, GridEnum.Selectionne)
        dBindProfil.DataSource = _Profil
    End Sub

#End Region

#Region "Evènements des formulaires donnés"

    Private Sub Me_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormLoaded
        CursorSetDefaut()
        _BSuspendDataLoading = False
        LoadElements()
    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not _BAllowClosing Then
            If Not ExitWithoutSaving() Then
                e.Cancel = True
            Else
                _Profil.Reload()
                OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.LECTURE))
            End If
        End If
    End Sub

    Private Sub btnAjouterDroit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAjouterDroit.Click
        Call AjouterElement()
    End Sub

    Private Sub btnRetirerDroit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetirerDroit.Click
        Call RetirerElement()
    End Sub

    Private Sub btnRetirerTout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetirerTout.Click
        Call RetirerTout()
    End Sub

#Region "Gestion du formulaire"

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click

        If Not ExitWithoutSaving() Then Exit Sub

        _Profil.Reload()

        OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.LECTURE))

        _BAllowClosing = True
        Me.Close()
    End Sub

    Private Sub btnEnregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnregistrer.Click

        CursorSetHourglass()

        Dim mode As ModeMajObjet = If(_Profil.DataState = DataState.Create, ModeMajObjet.CREATION, ModeMajObjet.MODIFICATION)

        _Profil.TraiterAffectationUtilisateurs(_ElementsSelect)

        If _Profil.SaveToDatabase() Then
            _BAllowClosing = True
        Else
            ' S'il y a eu un problème on se resynchronose avec la BD.
            If _Profil.DataState <> DataState.Create Then
                Call _Profil.ReloadDroits()
            End If
        End If

        CursorSetDefaut()

        If _BAllowClosing Then

            _Profil.Reload()

            If mode = ModeMajObjet.CREATION Then
                OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.CREATION))
            Else
                OnProfilUpdated(New ProfilUpdatedEventArgs(_Profil, ActionRealiseSurObjet.MODIFICATION))
            End If

            Me.Close()
        End If

    End Sub

#End Region

    Private Sub dGrid_ElementsDispo_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_ElementsDispo.DoubleClick
        AjouterElement()
    End Sub

    Private Sub dGrid_ElementsRattachees_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_ElementsRattachees.DoubleClick
        RetirerElement()
    End Sub

    Private Sub dGrid_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_ElementsDispo.DataError, dGrid_ElementsRattachees.DataError
        ' Cela a pour effet d'empécher l'affichage du message d'erreur d'affichage
        ' (qui se produit en général à cause de l'exception raise en cliquant sur le bouton de suppresion
        ' de la dernière ligne du tableau sans que cette ligne ait pu être supprimée).
        If (e.Context And DataGridViewDataErrorContexts.Display) = DataGridViewDataErrorContexts.Display Then e.Cancel = True
    End Sub

#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' Charge les utilisateurs disponibles (non affectés au profil) et des copies des affectations
    ''' du profil, que TraiterAffectationUtilisateurs reprend à l'enregistrement.
    ''' </summary>
    Private Sub LoadElements()
        If _BSuspendDataLoading OrElse _Profil Is Nothing Then Exit Sub

        Dim dispo As RegisteredUserCollection = RegisteredUserCollection.LoadDispoForProfil(_Profil, AddressOf HandleBaseFormEvents)
        _ElementsDispo = New BindingList(Of RegisteredUser)(If(dispo Is Nothing, New List(Of RegisteredUser), dispo.ToList()))
        _ElementsSelect = New BindingList(Of AffectationUsers)(_Profil.Utilisateurs.Select(Function(a) a.Copy()).ToList())

        dBindElementsDispo.DataSource = _ElementsDispo
        dBindElementsRattaches.DataSource = _ElementsSelect
        MyBase.CompteElements()
    End Sub

    Private Function ExitWithoutSaving() As Boolean
        If _Profil Is Nothing OrElse (Not _Profil.IsDirty AndAlso Not _BUsersModifies) Then
            Return True
        Else
            Dim bIsElementsSelectDirty As Boolean = _BUsersModifies
            For Each el As AffectationUsers In _ElementsSelect
                If el.IsDirty Then
                    bIsElementsSelectDirty = True
                End If
            Next
            If Not bIsElementsSelectDirty Then
                Return True
            Else
                Dim resp As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, _
                                                  "Quitter sans sauvegarder les modifications ?", _
                                                  "Etes-vous sûr de vouloir quitter cette fenêtre sans sauvegarder les modifications de l'affectation d'utilisateurs à ce profil ?")
                Return resp = UserMessageResponse.YES
            End If
        End If
    End Function

    ''' <summary>Met à jour l'affichage des contrôles suivant le mode et les données.</summary>
    Private Sub MajAffiche()

        If _Profil Is Nothing Then
            btnAjouterDroit.Enabled = False
            btnRetirerDroit.Enabled = False
            btnRetirerTout.Enabled = False
            btnAnnuler.Enabled = False
            btnEnregistrer.Enabled = False
        Else
            btnAjouterDroit.Enabled = dBindElementsDispo.Current IsNot Nothing AndAlso dBindElementsDispo.Count > 0
            btnRetirerDroit.Enabled = dBindElementsRattaches.Current IsNot Nothing AndAlso dBindElementsRattaches.Count > 0
            btnRetirerTout.Enabled = dBindElementsRattaches.Count > 0
            btnAnnuler.Enabled = True
            btnEnregistrer.Enabled = True
        End If

    End Sub

    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)
        MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb utilisateurs disponibles : {0} - Nb utilisateurs rattachés : {1}", dBindElementsDispo.Count, dBindElementsRattaches.Count)
        Call MajAffiche()
        CursorSetDefaut()
    End Sub

    Private Sub AjouterElement()

        If _Profil Is Nothing Then Exit Sub

        Dim egr As RegisteredUser = CType(dBindElementsDispo.Current, RegisteredUser)
        If egr Is Nothing Then Exit Sub

        Dim ed As New AffectationUsers(egr, _Profil)

        _ElementsSelect.Add(ed)
        _BUsersModifies = True

        For i As Int32 = 0 To _ElementsDispo.Count - 1
            If _ElementsDispo(i).ObjectId = egr.ObjectId Then
                _ElementsDispo.RemoveAt(i)
                Exit For
            End If
        Next

        MyBase.CompteElements()
    End Sub

    Private Sub RetirerElement()
        If _Profil Is Nothing Then Exit Sub

        Dim ed As AffectationUsers = CType(dBindElementsRattaches.Current, AffectationUsers)
        If ed Is Nothing Then Exit Sub

        If ed.DataState = DataState.DeletedNotSaved OrElse ed.Delete Then
            _ElementsDispo.Add(ed.Utilisateur)
            For i As Int32 = 0 To _ElementsSelect.Count - 1
                If _ElementsSelect(i).ObjectId = ed.ObjectId Then
                    If _ElementsSelect.Count = 1 Then btnEnregistrer.Focus()
                    _ElementsSelect.RemoveAt(i)
                    _BUsersModifies = True
                    Exit For
                End If
            Next
            MyBase.CompteElements()
        End If

    End Sub

    Private Sub RetirerTout()

        If _Profil Is Nothing Then Exit Sub

        For i As Int32 = 0 To _ElementsSelect.Count - 1

            ' Evite une boucle infini si la collection est vide
            If _ElementsSelect.Count = 0 Then Exit For

            Dim ed As AffectationUsers = _ElementsSelect(i)
            If ed.DataState <> DataState.DeletedNotSaved AndAlso Not ed.Delete Then Exit For

            _ElementsDispo.Add(ed.Utilisateur)
            If _ElementsSelect.Count = 1 Then btnEnregistrer.Focus()
            _ElementsSelect.RemoveAt(i)
            _BUsersModifies = True
            i -= 1
        Next

        btnEnregistrer.Focus()

        MyBase.CompteElements()

    End Sub

#End Region

    Private Enum GridEnum

        Disponible
        Selectionne
    End Enum

#Region "Méthodes statiques"

    Private Shared Sub CreateColums(ByVal dGrid As GallaTor.Winforms.Krypton.Controls.DataGridView, ByVal gr As GridEnum)

        dGrid.ClearGeneratedColumns(False)

        Dim dfiCollection As New GallaTor.UI.Core.DataFieldInfoCollection()

        Select Case gr

            Case GridEnum.Disponible
                dfiCollection.Add("Actif", 50, "Active", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.CheckBoxReadOnly)
                dfiCollection.Add("Nom", 100, "Nom", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)
                dfiCollection.Add("Prénom", 100, "Prenom", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)
                dfiCollection.Add("Authentification Windows", 200, "WindowsIdentity", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)

            Case GridEnum.Selectionne
                dfiCollection.Add("Actif", 50, "UtilisateurActive", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.CheckBoxReadOnly)
                dfiCollection.Add("Nom", 100, "UtilisateurNom", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)
                dfiCollection.Add("Prénom", 100, "UtilisateurPrenom", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)
                dfiCollection.Add("Authentification Windows", 200, "UtilisateurWindowsIdentity", True, True, GallaTor.UI.Core.FieldSortMode.Sortable, GallaTor.UI.Core.FieldVisualType.Text)
        End Select

        dGrid.GenerateColumns(dfiCollection)

    End Sub

#End Region

    Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des utilisateurs rattachables ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des utilisateurs rattachables ...")
    End Sub

    Private Sub dBind_RecusRattachees_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindElementsRattaches.CurrentChanged
        MajAffiche()
    End Sub

    Private Sub dBindCommandesEnCours_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindElementsDispo.CurrentChanged
        MajAffiche()
    End Sub

End Class

End Namespace
