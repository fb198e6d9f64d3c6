' Describes one server endpoint (host, optional port, SSL flag and credentials) whose values are
' fixed once constructed, and probes whether that endpoint can be reached. Every shorter
' constructor chains to the five-argument one, and that constructor is the only place the shared
' RedirectedHost is applied. CheckAvailabilityAsync can ping the host first and then races a TCP
' connect against a delay, with both steps using the same timeout.
Imports GallaTor.Extensions

Namespace GallaTor.Common

	Public Class ServerInformation
		Private _ServerNameOrIp As String
		Private _ServerPort As Int32
		Private _UseSSL As Boolean
		Private _UserName As String
		Private _Password As String

		''' <summary>
		''' When set (from a program's settings), every server created afterwards is reached on this host instead of the one written in the code.
		''' </summary>
		Public Shared Property RedirectedHost As String

		Public Sub New(ByVal serverName As String)
			Me.New(serverName, 0, False, String.Empty, String.Empty)
		End Sub

		Public Sub New(ByVal serverName As String, ByVal serverPort As Int32)
			Me.New(serverName, serverPort, False, String.Empty, String.Empty)
		End Sub

		Public Sub New(ByVal serverName As String, ByVal serverPort As Int32, ByVal useSSL As Boolean)
			Me.New(serverName, serverPort, useSSL, String.Empty, String.Empty)
		End Sub

		Public Sub New(ByVal serverName As String, ByVal serverPort As Int32, ByVal useSSL As Boolean, ByVal userName As String, ByVal password As String)
			' RedirectedHost is read only here, so changing it later leaves existing instances
			' alone. When it is Nothing or empty, serverName is kept as given.
			Me._ServerNameOrIp = If(String.IsNullOrEmpty(RedirectedHost), serverName, RedirectedHost)
			Me._ServerPort = serverPort
			Me._UseSSL = useSSL
			Me._UserName = userName
			Me._Password = password
		End Sub


		Public ReadOnly Property ServerNameOrIp As String
			Get
				Return Me._ServerNameOrIp
			End Get
		End Property

		Public ReadOnly Property ServerPort As Int32
			Get
				Return Me._ServerPort
			End Get
		End Property

		Public ReadOnly Property UseSSL As Boolean
			Get
				Return Me._UseSSL
			End Get
		End Property

		Public ReadOnly Property UserName As String
			Get
				Return Me._UserName
			End Get
		End Property

		Public ReadOnly Property Password As String
			Get
				Return Me._Password
			End Get
		End Property


		Public ReadOnly Property ServerFullName As String
			Get
				' Port 0, the default from the one-argument constructor, means "no port". For
				' example, "db01" with port 1433 gives "db01:1433", but with port 0 it gives just
				' "db01".
				If (Me._ServerPort > 0) Then
					Return "{0}:{1}".ToFormatInvariant(Me._ServerNameOrIp, Me._ServerPort)
				End If

				Return Me._ServerNameOrIp
			End Get
		End Property


		''' <summary>
		''' timeOut is in milliseconds, both for the ping and for Task.Delay. An empty host fails at
		''' once without any network call.
		''' </summary>
		Public Async Function CheckAvailabilityAsync(ByVal timeOut As Integer, ByVal useIcmp As Boolean) As Task(Of Boolean)
			' Validation
			If (String.IsNullOrEmpty(Me._ServerNameOrIp)) Then
				Return False
			End If

			' Connectivité plus bas niveau
			If (useIcmp) Then
				Using ping As New Net.NetworkInformation.Ping
					' Any ping status other than Success returns False before a TCP attempt is
					' made.
					Dim pingRes As Net.NetworkInformation.PingReply = Await ping.SendPingAsync(Me._ServerNameOrIp, timeOut)

					If (pingRes.Status <> Net.NetworkInformation.IPStatus.Success) Then
						Return False
					End If
				End Using
			End If

			' Server port check
			If (Me._ServerPort = 0) Then Return True

			' A port of 0 has already returned True just above, so only a real port reaches this
			' connect probe.
			Using tcp As New Net.Sockets.TcpClient()
				Dim connect As Task = tcp.ConnectAsync(Me._ServerNameOrIp, Me._ServerPort)
				Dim timeoutTask As Task = Task.Delay(timeOut)

				' WhenAny finishes with whichever task ends first. A connect that is still pending
				' is not cancelled, but the client is disposed when the Using block is left.
				Dim firstTask As Task = Await Task.WhenAny(connect, timeoutTask)

				Try
					' Awaiting the winner rethrows a failed connect, such as a refused connection
					' or an unresolved host, and the Catch turns that into False.
					Await firstTask
				Catch ex As Exception
					Return False
				End Try

				' This is checked after the await, so a connect that ends at about the same moment
				' as the delay is still reported as False.
				If (timeoutTask.IsCompleted) Then
					Return False
				End If

				Return (connect.Status = TaskStatus.RanToCompletion AndAlso tcp.Connected)
			End Using
		End Function

	End Class

End Namespace
