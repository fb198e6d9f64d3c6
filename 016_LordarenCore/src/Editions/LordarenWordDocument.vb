' A base for Word interop documents that reads the current user from the thread principal, takes
' the template directory from that user, and sets fixed values for the base's print-pool wait
' settings.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions

Imports Lordaren.Progs.Objets.Security

Namespace Editions
    Public MustInherit Class LordarenWordDocument(Of TEntity As BaseEntity)
        Inherits BaseWordInteropDocument(Of TEntity)

        ''' <summary>
        ''' nombreExemplaires goes unchanged to the base constructor, so each subclass chooses the
        ''' number of copies.
        ''' </summary>
        Protected Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        ''' <summary>
        ''' The user is read again on every access, so the result follows whatever principal the
        ''' calling thread holds at that moment.
        ''' </summary>
        Protected ReadOnly Property ModeleDirectory As String
            Get
                Return CurrentUser.ModeleDirectory
            End Get
        End Property

        Public ReadOnly Property CurrentUser As LordarenUser
            Get
                ' This is Nothing when the thread principal is not a LordarenUser, so
                ' ModeleDirectory then throws NullReferenceException.
                Return TryCast(Threading.Thread.CurrentPrincipal, LordarenUser)
            End Get
        End Property

        Protected Overrides ReadOnly Property WaitOnEmptyPrintPool As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides ReadOnly Property WaitDuration As Integer
            Get
                Return 1000
            End Get
        End Property

        Protected Overrides ReadOnly Property MaxWaitDuration As Integer
            Get
                Return 2000
            End Get
        End Property
    End Class
End Namespace
