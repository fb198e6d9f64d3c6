Imports System.IO
Imports System.Data.Common
Imports System.Text

Namespace GallaTor.Data

	''' <summary>
	''' Journal des commandes envoyées par les workers. Actif tant qu'au moins une session ouverte
	''' par BeginLogging n'a pas été fermée par StopLogging. Les lignes sont ajoutées au fichier
	''' <see cref="FileName"/>.
	''' </summary>
	Public NotInheritable Class DataAccessSpy

		Private Shared ReadOnly _Lock As New Object
		Private Shared ReadOnly _Sessions As New Dictionary(Of Guid, String)
		Private Shared _FileName As String = Path.Combine(Path.GetTempPath(), "GallaTor_DataAccessSpy.log")

		Private Sub New()
		End Sub


#Region " Properties "
		''' <summary>
		''' Vrai tant qu'une session de journalisation est ouverte.
		''' </summary>
		Public Shared ReadOnly Property SpyActive As Boolean
			Get
				SyncLock _Lock
					Return (_Sessions.Count > 0)
				End SyncLock
			End Get
		End Property

		''' <summary>
		''' Fichier du journal (dans le dossier temporaire par défaut).
		''' </summary>
		Public Shared Property FileName As String
			Get
				Return _FileName
			End Get
			Set(ByVal value As String)
				If (String.IsNullOrWhiteSpace(value)) Then
					Throw New ArgumentNullException("value")
				End If
				_FileName = value
			End Set
		End Property
#End Region


#Region " Sessions "
		''' <summary>
		''' Ouvre une session et écrit une ligne d'ouverture portant le titre. Avec withHeader, la
		''' ligne porte aussi l'utilisateur, le poste et le processus.
		''' </summary>
		Public Shared Function BeginLogging(ByVal title As String, ByVal withHeader As Boolean) As Guid
			Dim id As Guid = Guid.NewGuid()
			Dim line As String = "=== DEBUT " & title
			If (withHeader) Then
				line &= " (" & Environment.UserDomainName & "\" & Environment.UserName & " sur " & Environment.MachineName & ", processus " & Process.GetCurrentProcess().Id.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
			End If

			SyncLock _Lock
				_Sessions.Add(id, title)
				WriteLine(line)
			End SyncLock

			Return id
		End Function

		''' <summary>
		''' Ferme la session ; une session inconnue ou déjà fermée est ignorée.
		''' </summary>
		Public Shared Sub StopLogging(ByVal sessionId As Guid)
			SyncLock _Lock
				Dim title As String = Nothing
				If (_Sessions.TryGetValue(sessionId, title)) Then
					WriteLine("=== FIN " & title)
					_Sessions.Remove(sessionId)
				End If
			End SyncLock
		End Sub
#End Region


#Region " Logging "
		''' <summary>
		''' Appelé par les workers avant chaque commande, quand le journal est actif.
		''' </summary>
		Friend Shared Sub LogCommand(ByVal databaseName As String, ByVal command As DbCommand)
			Dim sb As New StringBuilder()
			sb.Append("[").Append(databaseName).Append("] ").Append(command.CommandType.ToString()).Append(" : ").Append(command.CommandText)
			For Each prm As DbParameter In command.Parameters
				sb.AppendLine()
				sb.Append("    ").Append(prm.ParameterName).Append(" = ")
				If (prm.Value Is Nothing OrElse prm.Value Is DBNull.Value) Then
					sb.Append("NULL")
				Else
					sb.Append(Convert.ToString(prm.Value, Globalization.CultureInfo.InvariantCulture))
				End If
			Next

			SyncLock _Lock
				If (_Sessions.Count = 0) Then Return
				WriteLine(sb.ToString())
			End SyncLock
		End Sub

		''' <summary>
		''' Appelé avec le _Lock tenu.
		''' </summary>
		Private Shared Sub WriteLine(ByVal text As String)
			File.AppendAllText(_FileName, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & " " & text & Environment.NewLine, Encoding.UTF8)
		End Sub
#End Region

	End Class

End Namespace
