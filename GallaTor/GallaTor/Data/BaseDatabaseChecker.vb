Imports System.Net.Sockets
Imports System.Windows.Forms
Imports GallaTor.Data.Oracle
Imports GallaTor.Data.PostgreSql

Namespace GallaTor.Data

	''' <summary>
	''' Partie non générique des checkers, pour les appelants qui ne connaissent pas le type du
	''' worker (les updaters).
	''' </summary>
	Public MustInherit Class BaseDatabaseChecker

		Private ReadOnly _RequiredVersion As Integer
		Private _LastMessage As String = String.Empty


		Protected Sub New(ByVal requiredVersion As Integer)
			If (requiredVersion < 0) Then Throw New ArgumentOutOfRangeException("requiredVersion")
			Me._RequiredVersion = requiredVersion
		End Sub


#Region " Properties "
		''' <summary>
		''' Version de schéma que le programme demande à la base.
		''' </summary>
		Public ReadOnly Property RequiredVersion As Integer
			Get
				Return Me._RequiredVersion
			End Get
		End Property

		''' <summary>
		''' Explication du dernier échec de CheckDatabase (vide après une réussite).
		''' </summary>
		Public ReadOnly Property LastMessage As String
			Get
				Return Me._LastMessage
			End Get
		End Property

		Public MustOverride ReadOnly Property DataWorker As DBWorker
#End Region


#Region " Checks "
		''' <summary>
		''' Version actuelle de la base, Nothing si elle est injoignable.
		''' </summary>
		Public Function GetDatabaseVersion() As DBVersion
			Return Me.DataWorker.GetDatabaseVersion()
		End Function

		''' <summary>
		''' Vérifie que le serveur répond sur son port dans le délai (millisecondes), que la base
		''' s'ouvre et que sa version atteint <see cref="RequiredVersion"/>. Un port nul ou négatif
		''' prend le port par défaut du moteur. En cas d'échec, l'explication est dans LastMessage et,
		''' sauf en mode silencieux (exécution sous automate de test), elle est donnée à l'utilisateur
		''' par UserMessage (boîte de message d'un programme fenêtré, console d'un traitement).
		''' </summary>
		Public Function CheckDatabase(ByVal serverNameOrIp As String, ByVal port As Integer, ByVal timeout As Integer, Optional ByVal silent As Boolean = False) As Boolean
			Dim message As String = Me.FindProblem(serverNameOrIp, port, timeout)
			Me._LastMessage = If(message, String.Empty)
			If (message Is Nothing) Then Return True

			If (Not silent) Then
				UI.Core.UserMessage.MessageCritical("Base de données " & Me.DataWorker.DatabaseName, "{0}", message)
			End If
			Return False
		End Function

		Private Function FindProblem(ByVal serverNameOrIp As String, ByVal port As Integer, ByVal timeout As Integer) As String
			Dim dbName As String = Me.DataWorker.DatabaseName

			If (String.IsNullOrWhiteSpace(serverNameOrIp)) Then
				Return "Aucun serveur n'est indiqué pour la base '" & dbName & "'."
			End If

			If (port <= 0) Then port = Me.DefaultPort()
			If (Not IsReachable(serverNameOrIp, port, timeout)) Then
				Return "Le serveur '" & serverNameOrIp & "' ne répond pas sur le port " & port.ToString(Globalization.CultureInfo.InvariantCulture) & " (base '" & dbName & "')."
			End If

			Dim failure As Exception = Me.DataWorker.TestConnection()
			If (failure IsNot Nothing) Then
				Return "Connexion impossible à la base '" & dbName & "' : " & failure.Message
			End If

			Dim version As DBVersion = Me.GetDatabaseVersion()
			If (version Is Nothing) Then
				Return "La version de la base '" & dbName & "' n'a pas pu être lue."
			End If

			If (version.Value < Me._RequiredVersion) Then
				Return "La base '" & dbName & "' est en version " & version.ToString() & " alors que ce programme demande la version " &
					   Me._RequiredVersion.ToString(Globalization.CultureInfo.InvariantCulture) & ". La base doit être mise à jour."
			End If

			Return Nothing
		End Function

		Private Function DefaultPort() As Integer
			If (TypeOf Me.DataWorker Is PostgreSqlWorker) Then Return 5432
			If (TypeOf Me.DataWorker Is OracleWorker) Then Return 1521
			Return 1433
		End Function

		Private Shared Function IsReachable(ByVal host As String, ByVal port As Integer, ByVal timeout As Integer) As Boolean
			Using client As New TcpClient()
				Try
					Dim connecting As Task = client.ConnectAsync(host, port)
					Return connecting.Wait(Math.Max(timeout, 0)) AndAlso client.Connected
				Catch ex As AggregateException
					Return False
				Catch ex As SocketException
					Return False
				End Try
			End Using
		End Function
#End Region

	End Class


	''' <summary>
	''' Checker d'une base atteinte par un worker de type TWorker.
	''' </summary>
	Public MustInherit Class BaseDatabaseChecker(Of TWorker As DBWorker)
		Inherits BaseDatabaseChecker

		Private ReadOnly _Worker As TWorker


		Protected Sub New(ByVal worker As TWorker, ByVal requiredVersion As Integer)
			MyBase.New(requiredVersion)
			If (worker Is Nothing) Then Throw New ArgumentNullException("worker")
			Me._Worker = worker
		End Sub


		Public ReadOnly Property Worker As TWorker
			Get
				Return Me._Worker
			End Get
		End Property

		Public Overrides ReadOnly Property DataWorker As DBWorker
			Get
				Return Me._Worker
			End Get
		End Property

	End Class

End Namespace
