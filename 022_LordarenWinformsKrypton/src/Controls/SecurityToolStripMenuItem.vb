' A menu item that can also answer permission checks against the user attached to the current
' thread. Its constructors only forward to the matching ToolStripMenuItem overloads. CurrentUser
' reads Thread.CurrentPrincipal on every access. IsGranted delegates to that user, or refuses when
' there is none.
Imports GallaTor.Objets.Security
Imports System.Threading

Namespace Controls
Public Class SecurityToolStripMenuItem
    Inherits Windows.Forms.ToolStripMenuItem
    Implements IApplicationSecurity


    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal image As System.Drawing.Image)
        MyBase.New (image)
    End Sub

    Public Sub New(ByVal text As String)
        MyBase.New (text)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image)
        MyBase.New (text, image)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image, ByVal ParamArray dropDownItems() As System.Windows.Forms.ToolStripItem)
        MyBase.New (text, image, dropDownItems)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image, ByVal onClick As System.EventHandler)
        MyBase.New (text, image, onClick)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image, ByVal onClick As System.EventHandler, ByVal name As String)
        MyBase.New (text, image, onClick, name)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image, ByVal onClick As System.EventHandler, ByVal shortcutKeys As System.Windows.Forms.Keys)
        MyBase.New (text, image, onClick, shortcutKeys)
    End Sub

    ''' <summary>
    ''' Returns False whenever the thread's identity is not a BaseUser, so an unauthenticated or
    ''' foreign principal is never granted anything.
    ''' </summary>
    Public Function IsGranted(ByVal idTypeDroit As String, ByVal typeAutorisation As GallaTor.Objets.Security.TypeAutorisation) As Boolean Implements GallaTor.Objets.Security.IApplicationSecurity.IsGranted

        If Me.CurrentUser Is Nothing Then
            Return False
        Else
            Return Me.CurrentUser.IsGranted(idTypeDroit, typeAutorisation)
        End If

    End Function

    Public ReadOnly Property CurrentUser() As GallaTor.Objets.Security.BaseUser Implements GallaTor.Objets.Security.IApplicationSecurity.CurrentUser
        Get
            ' Read anew on each call and per thread, so the answer follows whichever principal the
            ' calling thread carries; TryCast yields Nothing for other identity types.
            Return TryCast(Thread.CurrentPrincipal.Identity, BaseUser)
        End Get
    End Property

End Class
End Namespace
