' Holds the result of a model validation: a message type and its text, both fixed at construction.
' HasError is true for every message type except Passed, so callers test HasError or MessageType.
' The shared Passed property builds a new instance with empty text on each read, so two results
' can't be compared by reference.
Namespace GallaTor.DesignPatterns.Mvvm.Model


    Public NotInheritable Class ModelValidatorResponse
#Region "Constructors"

        Public Sub New(messageType As ModelValidatorMessageType, message As String)
            Me._MessageType = messageType
            Me._Message = message
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property MessageType As ModelValidatorMessageType
            Get
                Return _MessageType
            End Get
        End Property
        Private _MessageType As ModelValidatorMessageType

        Public ReadOnly Property Message As String
            Get
                Return _Message
            End Get
        End Property
        Private _Message As String

        Public ReadOnly Property HasError As Boolean
            Get
                Return (MessageType <> ModelValidatorMessageType.Passed)
            End Get
        End Property

#End Region

        Public Shared ReadOnly Property Passed As ModelValidatorResponse
            Get
                Return New ModelValidatorResponse(ModelValidatorMessageType.Passed,
                                                  String.Empty)
            End Get
        End Property

    End Class

End Namespace
