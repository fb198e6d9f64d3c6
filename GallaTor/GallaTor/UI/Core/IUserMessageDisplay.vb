Namespace GallaTor.UI.Core

    ''' <summary>
    ''' A channel that shows <see cref="UserMessage"/> messages (message box, console...). One
    ''' channel is given to <see cref="UserMessage.Initialize"/> for each kind of message.
    ''' </summary>
    Public Interface IUserMessageDisplay

        ''' <summary>Shows an information, warning or error message; the text is already formatted.</summary>
        Sub ShowMessage(ByVal kind As UserMessageKind, ByVal title As String, ByVal message As String)

        ''' <summary>Asks a question and returns the answer.</summary>
        Function AskQuestion(ByVal type As MessageQuestionType, ByVal title As String, ByVal message As String) As UserMessageResponse

        ''' <summary>Shows an exception.</summary>
        Sub ShowException(ByVal ex As Exception)

    End Interface

End Namespace
