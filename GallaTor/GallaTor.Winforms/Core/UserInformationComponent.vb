Imports System.Threading
Imports GallaTor.Objets.Security
Imports GallaTor.UI.Core

Namespace GallaTor.Winforms.Core

    ''' <summary>
    ''' Tells who the program runs for (the thread's principal, else the Windows session): name and
    ''' icon for a status bar, and the user's details on demand.
    ''' </summary>
    Public Class UserInformationComponent
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly Property User As BaseUser
            Get
                Return TryCast(Thread.CurrentPrincipal, BaseUser)
            End Get
        End Property

        Public ReadOnly Property UserName As String
            Get
                Return If(User Is Nothing, Environment.UserName, User.Name)
            End Get
        End Property

        ''' <summary>A shield for a user known to the rights system, a warning sign otherwise.</summary>
        Public ReadOnly Property UserIcon As Icon
            Get
                Return If(User Is Nothing, SystemIcons.Warning, SystemIcons.Shield)
            End Get
        End Property

        ''' <summary>Shows the user's name, profiles and rights.</summary>
        Public Sub ShowMessageUserInformation()
            UserMessage.MessageInformation("Informations utilisateur", "{0}", If(User Is Nothing, UserName, User.UserInfoText))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
