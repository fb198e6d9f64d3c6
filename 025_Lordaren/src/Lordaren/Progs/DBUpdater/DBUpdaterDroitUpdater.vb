' Grants rights for the DBUPDATER application. It holds a required user and exposes that user's
' current application only when its code is DBUPDATER. PopulateData is empty, so it registers no
' rights of its own.
Imports Lordaren.Progs.Objets.Security

Namespace Lordaren.Progs.DBUpdater

    Public NotInheritable Class DBUpdaterDroitUpdater : Inherits BaseTypeDroitUpdater

        Private ReadOnly _User As LordarenUser

#Region " Constructeurs "

        Public Sub New(ByVal user As LordarenUser)

            If user Is Nothing Then Throw New ArgumentNullException("user")
            Me._User = user

        End Sub

#End Region

#Region " Implémentation des propriétés "

        Public Overrides ReadOnly Property Application() As LordarenApplication
            Get
                If Me._User Is Nothing OrElse Me._User.CurrentApplication Is Nothing Then
                    Return Nothing
                End If
                ' Matching is an exact, case-sensitive comparison on the code string. Any other
                ' current application, or none, yields Nothing.
                Select Case Me._User.CurrentApplication.CodeApplication
                    Case "DBUPDATER"
                        Return Me._User.CurrentApplication
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

#End Region

        Protected Overrides Sub PopulateData()

        End Sub

    End Class

End Namespace
