Namespace GallaTor.UI.Core

    ''' <summary>
    ''' A message for the status bar of the screen, with its icon (<see cref="FormIcons"/>). The
    ''' message is a format string completed with the arguments given.
    ''' </summary>
    Public Class StatusSetInfoEventArgs
        Inherits EventArgs

        Private ReadOnly _IconIndex As Integer
        Private ReadOnly _Message As String

        Public Sub New(ByVal iconIndex As Integer, ByVal message As String, ByVal ParamArray args() As Object)
            _IconIndex = iconIndex
            If args Is Nothing OrElse args.Length = 0 OrElse message Is Nothing Then
                _Message = message
            Else
                _Message = String.Format(Globalization.CultureInfo.CurrentCulture, message, args)
            End If
        End Sub

        Public ReadOnly Property IconIndex As Integer
            Get
                Return _IconIndex
            End Get
        End Property

        Public ReadOnly Property Message As String
            Get
                Return _Message
            End Get
        End Property

    End Class

End Namespace
