Namespace GallaTor.UI.Core

    ''' <summary>Shows the progress bar of the screen, from 0 to <see cref="Maximum"/>.</summary>
    Public Class ProgressBarInitializeEventArgs
        Inherits EventArgs

        Private ReadOnly _Maximum As Integer

        Public Sub New(ByVal maximum As Integer)
            _Maximum = maximum
        End Sub

        Public ReadOnly Property Maximum As Integer
            Get
                Return _Maximum
            End Get
        End Property

    End Class

End Namespace
