Namespace GallaTor.UI.Core

    ''' <summary>Titles of the usual messages to the user.</summary>
    Public NotInheritable Class UserMessageTitles

        Private Sub New()
        End Sub

        Public Const QuestionTitle As String = "Question"

    End Class

End Namespace
