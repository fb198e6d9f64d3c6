Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Principal

Namespace GallaTor.Objets.Security

	''' <summary>
	''' A user known by a Windows account "DOMAIN\name": by default the account of the session,
	''' or a specific account given to <see cref="Init"/> (to compute the rights of another user).
	''' </summary>
	Public MustInherit Class WinUser
		Inherits BaseUser

#Region "Champs"
		Private _ApplicationUserName As String
		Private _IsSpecificUser As Boolean
		Private _AdresseIP As IPAddress
#End Region

#Region "Constructeurs"
		''' <summary>
		''' The user of the current session.
		''' </summary>
		Protected Sub New()
			MyBase.New()
			If String.IsNullOrEmpty(Environment.UserDomainName) Then
				_ApplicationUserName = Environment.UserName
			Else
				_ApplicationUserName = Environment.UserDomainName & "\" & Environment.UserName
			End If
		End Sub

		''' <summary>
		''' Makes this user stand for the given account instead of the session's one.
		''' </summary>
		Protected Sub Init(ByVal applicationUserName As String)
			If String.IsNullOrEmpty(applicationUserName) Then Throw New ArgumentNullException(NameOf(applicationUserName))
			_ApplicationUserName = applicationUserName
			_IsSpecificUser = True
			ResetSecurity()
		End Sub
#End Region

#Region "Compte"
		''' <summary>
		''' Account the user stands for: "DOMAIN\name", or "name" for an account without domain.
		''' </summary>
		Public ReadOnly Property ApplicationUserName As String
			Get
				Return _ApplicationUserName
			End Get
		End Property

		''' <summary>
		''' True when the account was given to Init rather than taken from the session.
		''' </summary>
		Public ReadOnly Property IsSpecificUser As Boolean
			Get
				Return _IsSpecificUser
			End Get
		End Property

		''' <summary>
		''' Domain of the account, upper-cased; empty for an account without domain.
		''' </summary>
		Public ReadOnly Property Domaine As String
			Get
				Dim pos As Integer = _ApplicationUserName.IndexOf("\"c)
				Return If(pos < 0, String.Empty, _ApplicationUserName.Substring(0, pos).ToUpperInvariant())
			End Get
		End Property

		''' <summary>
		''' Account name without its domain.
		''' </summary>
		Public ReadOnly Property NomUtilisateur As String
			Get
				Dim pos As Integer = _ApplicationUserName.IndexOf("\"c)
				Return If(pos < 0, _ApplicationUserName, _ApplicationUserName.Substring(pos + 1))
			End Get
		End Property

		''' <summary>
		''' Account name without its domain, cut to at most maxLength characters (for columns of
		''' fixed width).
		''' </summary>
		Public Function GetNomUtilisateurTruncated(ByVal maxLength As Integer) As String
			Dim nom As String = NomUtilisateur
			Return If(nom.Length > maxLength, nom.Substring(0, maxLength), nom)
		End Function

		''' <summary>
		''' True for a domain account; an account of the local machine (no domain, or the machine
		''' name as domain) is not.
		''' </summary>
		Public ReadOnly Property IsDomainUser As Boolean
			Get
				Dim dom As String = Domaine
				Return dom.Length > 0 AndAlso Not String.Equals(dom, MachineName, StringComparison.OrdinalIgnoreCase)
			End Get
		End Property

		''' <summary>
		''' The account name.
		''' </summary>
		Public Overrides ReadOnly Property Name As String
			Get
				Return _ApplicationUserName
			End Get
		End Property

		''' <summary>
		''' Windows identity of the running session (whatever account Init was given).
		''' </summary>
		Public ReadOnly Property SessionRelatedIdentity As WindowsIdentity
			Get
				Return WindowsIdentity.GetCurrent()
			End Get
		End Property
#End Region

#Region "Poste"
		Public ReadOnly Property MachineName As String
			Get
				Return Environment.MachineName
			End Get
		End Property

		''' <summary>
		''' First IPv4 address of the machine (the loopback address when it has none).
		''' </summary>
		Public ReadOnly Property AdresseIP As IPAddress
			Get
				If _AdresseIP Is Nothing Then
					Dim found As IPAddress = IPAddress.Loopback
					Try
						For Each address As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList
							If address.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(address) Then
								found = address
								Exit For
							End If
						Next
					Catch ex As SocketException
						' Name resolution unavailable: the loopback address is kept.
					End Try
					_AdresseIP = found
				End If
				Return _AdresseIP
			End Get
		End Property

		''' <summary>
		''' True when the program runs on the home network (decided by the derived class).
		''' </summary>
		Public ReadOnly Property IsRunningHome As Boolean
			Get
				Return CheckIsRunningHome()
			End Get
		End Property

		''' <summary>
		''' True for the designer's own accounts (decided by the derived class).
		''' </summary>
		Public ReadOnly Property IsGallebexCalnovel As Boolean
			Get
				Return CheckIsGallebexCalnovel()
			End Get
		End Property

		''' <summary>
		''' True for a user with the designer's privileges: administration screens and special
		''' modes. The same accounts as <see cref="IsGallebexCalnovel"/>.
		''' </summary>
		Public ReadOnly Property IsVelbeTro As Boolean
			Get
				Return IsGallebexCalnovel
			End Get
		End Property

		Protected Overridable Function CheckIsRunningHome() As Boolean
			Return False
		End Function

		Protected Overridable Function CheckIsGallebexCalnovel() As Boolean
			Return False
		End Function
#End Region

		Public Overrides ReadOnly Property UserInfoText As String
			Get
				Return "ApplicationUserName : " & ApplicationUserName & Environment.NewLine &
					   "MachineName : " & MachineName & Environment.NewLine &
					   "IsSpecificUser : " & IsSpecificUser.ToString(CultureInfo.CurrentCulture) & Environment.NewLine &
					   "IsDomainUser : " & IsDomainUser.ToString(CultureInfo.CurrentCulture) & Environment.NewLine &
					   MyBase.UserInfoText
			End Get
		End Property

	End Class

End Namespace
