Namespace GallaTor.UI.Core

    ''' <summary>Shows the <see cref="UserMessage"/> messages in Windows Forms message boxes.</summary>
    Public Class WinformMessageBox
        Implements IUserMessageDisplay

        ''' <summary>
        ''' Read on each call to Show rather than resolved here, so the owner is whichever form is
        ''' active when the box appears, not when this object was built.
        ''' </summary>
        Private ReadOnly _OwnedByActiveForm As Boolean

        ''' <param name="ownedByActiveForm">True: the box is owned by the active form of the program, so it stays above it.</param>
        Public Sub New(ByVal ownedByActiveForm As Boolean)
            _OwnedByActiveForm = ownedByActiveForm
        End Sub

        ''' <summary>
        ''' Overridable so a derived display can change how the box is shown, while ShowMessage,
        ''' AskQuestion and ShowException all pass through here.
        ''' </summary>
        Protected Overridable Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
            ' Form.ActiveForm is Nothing when no form of the program is active, e.g. while it is
            ' in the background; the box is then shown without an owner even when ownership was
            ' asked for.
            Dim owner As Form = If(_OwnedByActiveForm, Form.ActiveForm, Nothing)
            If owner IsNot Nothing Then Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End Function

        Public Sub ShowMessage(ByVal kind As UserMessageKind, ByVal title As String, ByVal message As String) Implements IUserMessageDisplay.ShowMessage
            ' Information and Warning map to their own icons; any other kind, Error included, gets
            ' the error icon.
            Dim icon As MessageBoxIcon = If(kind = UserMessageKind.Information, MessageBoxIcon.Information, If(kind = UserMessageKind.Warning, MessageBoxIcon.Warning, MessageBoxIcon.Error))
            Show(message, title, MessageBoxButtons.OK, icon, MessageBoxDefaultButton.Button1)
        End Sub

        Public Function AskQuestion(ByVal type As MessageQuestionType, ByVal title As String, ByVal message As String) As UserMessageResponse Implements IUserMessageDisplay.AskQuestion
            ' Defaults: Yes/No with the question icon and Yes as default; a question type not
            ' listed below keeps all three.
            Dim buttons As MessageBoxButtons = MessageBoxButtons.YesNo
            Dim icon As MessageBoxIcon = MessageBoxIcon.Question
            Dim defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
            Select Case type
                ' Only this type adds a Cancel button.
                Case MessageQuestionType.OuiNonAnnuleOuAbandonner
                    buttons = MessageBoxButtons.YesNoCancel
                Case MessageQuestionType.Warning, MessageQuestionType.WarningYesNo, MessageQuestionType.YesNoWarning
                    icon = MessageBoxIcon.Warning
                Case MessageQuestionType.Important
                    ' No becomes the default button, so pressing Enter on an important question
                    ' does not confirm it.
                    icon = MessageBoxIcon.Error
                    defaultButton = MessageBoxDefaultButton.Button2
            End Select
            ' The box's result is translated into the program's own response; a result outside the
            ' four listed gives None.
            Select Case Show(message, title, buttons, icon, defaultButton)
                Case DialogResult.Yes : Return UserMessageResponse.Yes
                Case DialogResult.No : Return UserMessageResponse.No
                Case DialogResult.Cancel : Return UserMessageResponse.Cancel
                Case DialogResult.OK : Return UserMessageResponse.OK
                Case Else : Return UserMessageResponse.None
            End Select
        End Function

        Public Sub ShowException(ByVal ex As Exception) Implements IUserMessageDisplay.ShowException
            ' Joins the message of the exception and of each inner one, outermost first, one per
            ' line; an exception wrapping one inner exception gives two lines. The box title is
            ' the short type name of the outer exception only.
            Dim sb As New Text.StringBuilder(ex.Message)
            Dim inner As Exception = ex.InnerException
            While inner IsNot Nothing
                sb.AppendLine().Append(inner.Message)
                inner = inner.InnerException
            End While
            Show(sb.ToString(), ex.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Sub

    End Class

End Namespace
