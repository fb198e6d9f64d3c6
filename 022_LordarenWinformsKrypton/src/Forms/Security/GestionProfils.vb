' Lists the security profiles of the current user's application in a bound grid. From there the
' user can delete a profile, create one, or open dialogs that edit a profile's rights or users.
' The profiles live in a ProfilCollection held in _Profils and are shown through dBindProfils. The
' Load event empties the binding, and the later FormLoaded event fills it. The edit dialogs report
' changes through a ProfilUpdated event, which patches the collection in place, while a deletion
' reloads the whole list.
Imports Lordaren.Progs.Objets.Security
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Data
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Security
  Public NotInheritable Class GestionProfils
    Inherits BaseForm

    ''' <summary>
    ''' Nothing until LoadProfils runs, and again after ResetProfils; MajProfil_ProfilUpdated
    ''' ignores events while it is Nothing.
    ''' </summary>
    Private _Profils As ProfilCollection
    Private ReadOnly _Appl As LordarenApplication

    Public Sub New()
      InitializeComponent()
      ' The cast assumes CurrentUser is a LordarenUser; its application may still be Nothing, and
      ' the text box then shows an error marker instead of a name.
      _Appl = CType(CurrentUser, LordarenUser).CurrentApplication
      txtNomApplication.Text = If(_Appl Is Nothing, "## ERROR ##", _Appl.Nom)
    End Sub

#Region "Gestion des événements de la form"

    Private Sub For_FormLoaded(sender As Object, e As EventArgs) Handles MyBase.FormLoaded
      LoadProfils()
    End Sub

    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
      ResetProfils()
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
      ResetProfils()
      Me.Close()
    End Sub

    Private Sub btnSuppr_Click(sender As Object, e As EventArgs) Handles btnSuppr.Click

      Dim unProfil As Profil
      Dim reponse As UserMessageResponse

      ' Current is Nothing when the grid is empty, so the click does nothing.
      unProfil = CType(dBindProfils.Current, Profil)
      If unProfil Is Nothing Then
        Return
      End If

      reponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Demande de confirmation",
                                "Vous êtes sur le point de supprimer le profil '{0}'." & Environment.NewLine &
                                "Voulez-vous réellement supprimer ce profil ?", unProfil.NomProfil)

      If reponse = UserMessageResponse.No Then
        Return
      End If

      ' Delete alone does not persist the removal; SaveToDatabase must follow. If either fails,
      ' the method returns without reloading, so the grid keeps the profile.
      If Not unProfil.Delete() Then
        Return
      End If

      If Not unProfil.SaveToDatabase() Then
        Return
      End If

      LoadProfils()

    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click

      ' Passing the application rather than a profile opens the dialog for a new profile. The
      ' handler is detached once the modal dialog closes, so the disposed dialog keeps no
      ' reference back to this form.
      Using fDroitsProfil As New MajDroitsProfil(_Appl)
        AddHandler fDroitsProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
        fDroitsProfil.ShowDialog(InitialFormPosition.CenterParent, Me)
        RemoveHandler fDroitsProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
      End Using

    End Sub

    Private Sub btnModifDroit_Click(sender As Object, e As EventArgs) Handles btnModifDroit.Click
      ModifierDroits()
    End Sub


    Private Sub btnModifUsers_Click(sender As Object, e As EventArgs) Handles btnModifUsers.Click
      ModifierUsers()
    End Sub

    Private Sub dGrid_Profils_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dGrid_Profils.CellDoubleClick
      ' A double-click in column index 3 edits the profile's users; a click in any other column
      ' edits its rights.
      If (e.ColumnIndex = 3) Then
        ModifierUsers()
      Else
        ModifierDroits()
      End If
    End Sub

#End Region

#Region "Gestion des événements pour la classe Profil"

    Private Sub MajProfil_ProfilUpdated(sender As Object, e As ProfilUpdatedEventArgs)

      Dim profilIndex As Integer

      If _Profils Is Nothing OrElse e.CurrentProfil Is Nothing Then
        Return
      End If

      ' An index of -1 means the profile is not in the list. For example, a Create for a profile
      ' already listed is ignored, and an Update for an unlisted one is dropped.
      profilIndex = _Profils.FindObjectIndexByGuid(e.CurrentProfil.ObjectId)

      Select Case e.Action

        Case GallaTor.Objets.Core.ActionRealiseSurObjet.Create

          If profilIndex <> -1 Then
            Return
          End If

          _Profils.Add(e.CurrentProfil)

        Case GallaTor.Objets.Core.ActionRealiseSurObjet.Update

          If profilIndex = -1 Then
            Return
          End If

          _Profils(profilIndex) = e.CurrentProfil

      End Select

      ' Refreshes the display of the current item, then recounts so the status line and buttons
      ' match the list.
      dBindProfils.ResetCurrentItem()
      CompteElements()

    End Sub

#End Region

#Region "Méthodes Privées"

    Private Sub LoadProfils()
      ' Without an application (see the constructor) there are no profiles to list.
      If _Appl Is Nothing Then Return
      _Profils = ProfilCollection.Load(_Appl, AddressOf HandleBaseFormEvents)
      dBindProfils.DataSource = _Profils
      CompteElements()
    End Sub

    Private Sub ModifierDroits()

      Dim currProfil As Profil = DirectCast(dBindProfils.Current, Profil)
      If currProfil Is Nothing Then
        Return
      End If

      Using fDroitsProfil As New MajDroitsProfil(currProfil)
        AddHandler fDroitsProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
        fDroitsProfil.ShowDialog(InitialFormPosition.CenterParent, Me)
        RemoveHandler fDroitsProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
      End Using

    End Sub

    Private Sub ModifierUsers()

      Dim currProfil As Profil = DirectCast(dBindProfils.Current, Profil)
      If currProfil Is Nothing Then
        Return
      End If

      Using fUsersProfil As New MajUsersProfil(currProfil)
        AddHandler fUsersProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
        fUsersProfil.ShowDialog(InitialFormPosition.CenterParent, Me)
        RemoveHandler fUsersProfil.ProfilUpdated, AddressOf MajProfil_ProfilUpdated
      End Using

    End Sub

    Private Sub ResetProfils()
      ' Binding to the Profil type instead of a collection empties the rows while keeping the
      ' grid's column schema.
      dBindProfils.DataSource = GetType(Profil)
      _Profils = Nothing
      dBindProfils.ResetBindings(False)
      CompteElements()
    End Sub

#End Region

#Region "Form Overrides"

    Protected Overrides Sub OnCompteElements(e As EventArgs)

      MyBase.OnCompteElements(e)
      If dBindProfils.Count = 0 Then
        StatusSetInfo(FormIcons.Information, "Nb de profils : {0}", 0)
      Else
        StatusSetInfo(FormIcons.Information, "Nb de profils : {0}", dBindProfils.Count)
      End If
      ' These three buttons act on the selected profile, so they are enabled only while there is a
      ' current item.
      btnModifDroit.Enabled = (dBindProfils.Current IsNot Nothing)
      btnModifUsers.Enabled = (dBindProfils.Current IsNot Nothing)
      btnSuppr.Enabled = (dBindProfils.Current IsNot Nothing)

    End Sub

    ''' <summary>
    ''' Shown while the profile query runs, before loading starts.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
      MyBase.BeginExecQueryAction(e)
      StatusSetInfo(FormIcons.Loupe, "Recherche des profils ...")
    End Sub

    ''' <summary>
    ''' Replaces the search message once the query results are being loaded.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
      MyBase.BeginLoadDataAction(e)
      StatusSetInfo(FormIcons.Import, "Chargement des profils ...")
    End Sub

#End Region

  End Class
End Namespace
