Namespace GallaTor.UI.Core

    ''' <summary>
    ''' One step of a long task reported through <see cref="IProgress(Of T)"/>: the step reached
    ''' (1 to <see cref="Total"/>) and what it is working on.
    ''' </summary>
    Public NotInheritable Class ProgressInfo

        Private ReadOnly _Valeur As Integer
        Private ReadOnly _Total As Integer
        Private ReadOnly _Message As String

        Public Sub New(ByVal valeur As Integer, ByVal total As Integer, ByVal message As String)
            _Valeur = valeur
            _Total = total
            _Message = message
        End Sub

        Public ReadOnly Property Valeur() As Integer
            Get
                Return _Valeur
            End Get
        End Property

        Public ReadOnly Property Total() As Integer
            Get
                Return _Total
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get
                Return _Message
            End Get
        End Property

    End Class

End Namespace
