Imports GallaTor.UI.Core

Namespace GallaTor.Common

	''' <summary>
	''' A <see cref="UserMessage"/> channel for console programs: messages are written to the
	''' console (errors to the error stream) and, when asked, to the log as well.
	''' </summary>
	Public Class ConsoleMessage
		Implements IUserMessageDisplay

		Private ReadOnly _Log As Boolean

		''' <param name="log">True also writes every message to <see cref="MessageLogger"/>.</param>
		Public Sub New(ByVal log As Boolean)
			_Log = log
		End Sub

		Public Sub ShowMessage(ByVal kind As UserMessageKind, ByVal title As String, ByVal message As String) Implements IUserMessageDisplay.ShowMessage
			Dim text As String = "[" & title & "] " & message
			If kind = UserMessageKind.Critical Then
				Console.Error.WriteLine(text)
			Else
				Console.WriteLine(text)
			End If
			If _Log Then MessageLogger.Logger(If(kind = UserMessageKind.Information, LogMode.INFO, LogMode.Warning), text)
		End Sub

		''' <summary>
		''' Writes the question and reads the answer from the console: O/Y is yes, A/C is cancel
		''' (when offered), anything else or no input is no.
		''' </summary>
		Public Function AskQuestion(ByVal type As MessageQuestionType, ByVal title As String, ByVal message As String) As UserMessageResponse Implements IUserMessageDisplay.AskQuestion
			Dim withCancel As Boolean = (type = MessageQuestionType.OuiNonAnnuleOuAbandonner)
			Console.WriteLine("[" & title & "] " & message & If(withCancel, " (O/N/A)", " (O/N)"))
			Dim answer As String = Console.ReadLine()
			Dim response As UserMessageResponse = UserMessageResponse.No
			If answer IsNot Nothing Then
				Select Case answer.Trim().ToUpperInvariant()
					Case "O", "OUI", "Y", "YES"
						response = UserMessageResponse.Yes
					Case "A", "C"
						If withCancel Then response = UserMessageResponse.Cancel
				End Select
			End If
			If _Log Then MessageLogger.Logger(LogMode.INFO, "[" & title & "] " & message & " -> " & response.ToString())
			Return response
		End Function

		Public Sub ShowException(ByVal ex As Exception) Implements IUserMessageDisplay.ShowException
			If ex Is Nothing Then Return
			Console.Error.WriteLine(ex.ToString())
			If _Log Then MessageLogger.Logger(LogMode.Warning, ex.ToString())
		End Sub

	End Class

End Namespace
