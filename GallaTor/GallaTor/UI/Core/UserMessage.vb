Imports System.Globalization
Imports System.Text
Imports System.Windows.Forms

Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Shows messages to the user through the channels given to <see cref="Initialize"/>.
    ''' Without a channel: in a running WinForms program the message is a MessageBox; otherwise
    ''' (console program, service, tests) it is written to the error console and to Trace, and
    ''' questions get their negative answer, so nothing ever waits for a click.
    ''' </summary>
    Public NotInheritable Class UserMessage

        Private Shared _Information As IUserMessageDisplay
        Private Shared _Warning As IUserMessageDisplay
        Private Shared _Critical As IUserMessageDisplay
        Private Shared _Question As IUserMessageDisplay
        Private Shared _Exception As IUserMessageDisplay

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Sets the channel of each kind of message. A Nothing channel gives back the default
        ''' behaviour for that kind.
        ''' </summary>
        Public Shared Sub Initialize(ByVal information As IUserMessageDisplay, ByVal warning As IUserMessageDisplay, ByVal critical As IUserMessageDisplay, ByVal question As IUserMessageDisplay, ByVal exception As IUserMessageDisplay)
            _Information = information
            _Warning = warning
            _Critical = critical
            _Question = question
            _Exception = exception
        End Sub

#Region " Messages "

        ''' <summary>Information message. <paramref name="message"/> may hold {0}-style placeholders filled from <paramref name="args"/>. Information, warning and error messages answer OK once shown.</summary>
        Public Shared Function MessageInformation(ByVal title As String, ByVal message As String, ByVal ParamArray args() As Object) As UserMessageResponse
            Show(_Information, UserMessageKind.Information, title, FormatMessage(message, args))
            Return UserMessageResponse.OK
        End Function

        ''' <summary>Warning message, e.g. an incomplete or invalid entry.</summary>
        Public Shared Function MessageWarning(ByVal title As String, ByVal message As String, ByVal ParamArray args() As Object) As UserMessageResponse
            Show(_Warning, UserMessageKind.Warning, title, FormatMessage(message, args))
            Return UserMessageResponse.OK
        End Function

        ''' <summary>Error message, e.g. an operation refused.</summary>
        Public Shared Function MessageCritical(ByVal title As String, ByVal message As String, ByVal ParamArray args() As Object) As UserMessageResponse
            Show(_Critical, UserMessageKind.Critical, title, FormatMessage(message, args))
            Return UserMessageResponse.OK
        End Function

        ''' <summary>Shows an exception: its message and those of its inner exceptions, and the stack trace outside a window.</summary>
        Public Shared Function MessageException(ByVal ex As Exception) As UserMessageResponse
            If ex Is Nothing Then Throw New ArgumentNullException("ex")
            If _Exception IsNot Nothing Then
                _Exception.ShowException(ex)
                Return UserMessageResponse.OK
            End If

            Dim sb As New StringBuilder(ex.Message)
            Dim inner As Exception = ex.InnerException
            While inner IsNot Nothing
                sb.AppendLine().Append(inner.Message)
                inner = inner.InnerException
            End While

            If IsInteractive Then
                MessageBox.Show(sb.ToString(), ex.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                WriteOut("EXCEPTION", ex.GetType().FullName, ex.ToString())
            End If
            Return UserMessageResponse.OK
        End Function

        ''' <summary>
        ''' Asks a question. Outside a window the question is written out and the answer is No
        ''' (Annuler for <see cref="MessageQuestionType.OuiNonAnnuleOuAbandonner"/>).
        ''' </summary>
        Public Shared Function MessageQuestion(ByVal type As MessageQuestionType, ByVal title As String, ByVal message As String, ByVal ParamArray args() As Object) As UserMessageResponse
            Dim text As String = FormatMessage(message, args)
            If _Question IsNot Nothing Then Return _Question.AskQuestion(type, title, text)

            Dim buttons As MessageBoxButtons = MessageBoxButtons.YesNo
            Dim icon As MessageBoxIcon = MessageBoxIcon.Question
            Dim defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1

            Select Case type
                Case MessageQuestionType.OuiNonAnnuleOuAbandonner
                    buttons = MessageBoxButtons.YesNoCancel
                Case MessageQuestionType.Warning, MessageQuestionType.WarningYesNo, MessageQuestionType.YesNoWarning
                    icon = MessageBoxIcon.Warning
                Case MessageQuestionType.Important
                    icon = MessageBoxIcon.Error
                    defaultButton = MessageBoxDefaultButton.Button2
            End Select

            Dim defaultAnswer As UserMessageResponse = If(buttons = MessageBoxButtons.YesNoCancel, UserMessageResponse.Cancel, UserMessageResponse.No)
            If Not IsInteractive Then
                WriteOut("QUESTION", title, text & " -> " & defaultAnswer.ToString())
                Return defaultAnswer
            End If

            Select Case MessageBox.Show(text, title, buttons, icon, defaultButton)
                Case DialogResult.Yes : Return UserMessageResponse.Yes
                Case DialogResult.No : Return UserMessageResponse.No
                Case DialogResult.Cancel : Return UserMessageResponse.Cancel
                Case DialogResult.OK : Return UserMessageResponse.OK
                Case Else : Return UserMessageResponse.None
            End Select
        End Function

#End Region

#Region " Helpers "

        ''' <summary>True while a WinForms program is running (message loop or open form).</summary>
        Private Shared ReadOnly Property IsInteractive() As Boolean
            Get
                Return Application.MessageLoop OrElse Application.OpenForms.Count > 0
            End Get
        End Property

        Private Shared Function FormatMessage(ByVal message As String, ByVal args() As Object) As String
            If message Is Nothing Then Return String.Empty
            If args Is Nothing OrElse args.Length = 0 Then Return message
            Return String.Format(CultureInfo.CurrentCulture, message, args)
        End Function

        Private Shared Sub Show(ByVal channel As IUserMessageDisplay, ByVal kind As UserMessageKind, ByVal title As String, ByVal text As String)
            If channel IsNot Nothing Then
                channel.ShowMessage(kind, title, text)
            ElseIf IsInteractive Then
                Dim icon As MessageBoxIcon = If(kind = UserMessageKind.Information, MessageBoxIcon.Information, If(kind = UserMessageKind.Warning, MessageBoxIcon.Warning, MessageBoxIcon.Error))
                MessageBox.Show(text, title, MessageBoxButtons.OK, icon)
            Else
                WriteOut(kind.ToString().ToUpperInvariant(), title, text)
            End If
        End Sub

        Private Shared Sub WriteOut(ByVal level As String, ByVal title As String, ByVal text As String)
            Dim line As String = String.Format(CultureInfo.InvariantCulture, "[{0}] {1} : {2}", level, title, text)
            Console.Error.WriteLine(line)
            Trace.WriteLine(line)
        End Sub

#End Region

    End Class

End Namespace
