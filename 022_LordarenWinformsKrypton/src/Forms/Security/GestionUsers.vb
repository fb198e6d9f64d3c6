Imports Lordaren.Progs.Objets.Security
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Data
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Security
  ''' <summary>
  ''' Lists the registered users of the programs and opens, for the selected one, the editor of
  ''' its profiles (<see cref="MajProfilsUser"/>).
  ''' </summary>
  Public NotInheritable Class GestionUsers
    Inherits BaseForm

    ''' <summary>
    ''' Nothing before loading and after every reset; OnCompteElements relies on this to show a
    ''' count of 0.
    ''' </summary>
    Private _Users As RegisteredUserCollection

    Public Sub New()
      InitializeComponent()
    End Sub

#Region "Gestion des événements de la form"

    Private Sub For_FormLoaded(sender As Object, e As EventArgs) Handles MyBase.FormLoaded
      LoadUsers()
    End Sub

    ''' <summary>
    ''' Load leaves the binding on the bare type with no rows; the collection itself is fetched in
    ''' the FormLoaded handler.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
      ResetUsers()
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
      ResetUsers()
      Me.Close()
    End Sub

    Private Sub btnModifProfils_Click(sender As Object, e As EventArgs) Handles btnModifProfils.Click
      ModifierProfils()
    End Sub

    Private Sub dGrid_Users_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dGrid_Users.CellDoubleClick
      ModifierProfils()
    End Sub

    Private Sub dBindUsers_CurrentChanged(sender As Object, e As EventArgs) Handles dBindUsers.CurrentChanged
      CompteElements()
    End Sub

    ''' <summary>The edited user is shown again with its new profile count.</summary>
    Private Sub MajProfilsUser_UserUpdated(sender As Object, e As RegisteredUserUpdatedEventArgs)
      ' ResetCurrentItem makes the grid re-read the edited user's row, and the count and button
      ' state are then refreshed.
      dBindUsers.ResetCurrentItem()
      CompteElements()
    End Sub

#End Region

#Region "Méthodes Privées"

    Private Sub LoadUsers()
      _Users = RegisteredUserCollection.Load(AddressOf HandleBaseFormEvents)
      dBindUsers.DataSource = _Users
      CompteElements()
    End Sub

    Private Sub ModifierProfils()

      ' Nothing when no row is current or when the binding holds only the type, and then no dialog
      ' opens.
      Dim currUser As RegisteredUser = TryCast(dBindUsers.Current, RegisteredUser)
      If currUser Is Nothing Then
        Return
      End If

      Using fProfilsUser As New MajProfilsUser(currUser)
        ' The handler is attached only for the dialog's lifetime and removed before disposal, so
        ' the subscription does not outlive the dialog.
        AddHandler fProfilsUser.UserUpdated, AddressOf MajProfilsUser_UserUpdated
        fProfilsUser.ShowDialog(InitialFormPosition.CenterParent, Me)
        RemoveHandler fProfilsUser.UserUpdated, AddressOf MajProfilsUser_UserUpdated
      End Using

    End Sub

    Private Sub ResetUsers()
      ' Binding to the type keeps the grid's columns with no rows, so Current becomes Nothing and
      ' OnCompteElements disables the profile button.
      dBindUsers.DataSource = GetType(RegisteredUser)
      _Users = Nothing
      dBindUsers.ResetBindings(False)
      CompteElements()
    End Sub

#End Region

#Region "Form Overrides"

    Protected Overrides Sub OnCompteElements(e As EventArgs)
      MyBase.OnCompteElements(e)
      StatusSetInfo(FormIcons.Information, "Nb d'utilisateurs : {0}", If(_Users Is Nothing, 0, dBindUsers.Count))
      ' The profile button is enabled only while a user row is current, matching the check
      ' ModifierProfils makes before opening the editor.
      btnModifProfils.Enabled = (TryCast(dBindUsers.Current, RegisteredUser) IsNot Nothing)
    End Sub

    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
      MyBase.BeginExecQueryAction(e)
      StatusSetInfo(FormIcons.Loupe, "Recherche des utilisateurs ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
      MyBase.BeginLoadDataAction(e)
      StatusSetInfo(FormIcons.Import, "Chargement des utilisateurs ...")
    End Sub

#End Region

  End Class
End Namespace
