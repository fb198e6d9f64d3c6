' Grants rights for the MAJ_IC application. It holds a required user and exposes that user's
' current application only when its code is MAJ_IC. It registers a single right, MODE_ADMIN,
' through PopulateData.
Imports Lordaren.Progs.Objets.Security

Namespace Lordaren.Progs.MajIC

    Public NotInheritable Class MajICDroitUpdater : Inherits BaseTypeDroitUpdater

        Private ReadOnly _User As LordarenUser

#Region " Constructeurs "

        Public Sub New(ByVal user As LordarenUser)

            If user Is Nothing Then Throw New ArgumentNullException("user")
            Me._User = user

        End Sub

#End Region

        ' Liste des types de droits
        Public Const ModeAdmin As String = "MODE_ADMIN"

#Region " Implémentation des propriétés "

        Public Overrides ReadOnly Property Application() As LordarenApplication
            Get
                If Me._User Is Nothing OrElse Me._User.CurrentApplication Is Nothing Then
                    Return Nothing
                End If
                ' This is an exact string match. Any other current application, or none, gives
                ' Nothing, just as in the other application updaters.
                Select Case Me._User.CurrentApplication.CodeApplication
                    Case "MAJ_IC"
                        Return Me._User.CurrentApplication
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

#End Region

        Protected Overrides Sub PopulateData()

            ' Code and label registered together. Checks elsewhere should use the ModeAdmin
            ' constant so the code string stays the same in both places.
            Me.AddDroit(MajICDroitUpdater.ModeAdmin, "Accès au mode 'Admin'")

        End Sub

    End Class

End Namespace
