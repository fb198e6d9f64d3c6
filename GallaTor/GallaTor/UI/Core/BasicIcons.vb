Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Index codes of the status icons shown in lists and grids. Applications derive from this
    ''' class to add their own codes, starting at 100.
    ''' </summary>
    Public Class BasicIcons

#Region " Définition des codes des icones "

        Private Shared _NoIcon As Integer = -1
        Private Shared _Ok As Integer = 0
        Private Shared _Warning As Integer = 1

#End Region

        Protected Sub New()
        End Sub

#Region " Propriétés "

        ''' <summary>No icon (an image index of -1 shows nothing).</summary>
        Public Shared ReadOnly Property NoIcon() As Integer
            Get
                Return _NoIcon
            End Get
        End Property

        Public Shared ReadOnly Property Ok() As Integer
            Get
                Return _Ok
            End Get
        End Property

        Public Shared ReadOnly Property Warning() As Integer
            Get
                Return _Warning
            End Get
        End Property

#End Region

    End Class

End Namespace
