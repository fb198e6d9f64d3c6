Namespace GallaTor.UI.Core

    ''' <summary>Moves the progress bar of the screen to <see cref="Value"/>.</summary>
    Public Class ProgressBarSetValueEventArgs
        Inherits EventArgs

        Private ReadOnly _Value As Integer

        Public Sub New(ByVal value As Integer)
            _Value = value
        End Sub

        Public ReadOnly Property Value As Integer
            Get
                Return _Value
            End Get
        End Property

    End Class

End Namespace
