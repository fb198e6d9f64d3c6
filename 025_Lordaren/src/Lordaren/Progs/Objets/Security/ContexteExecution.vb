' Holds the settings one run of the program works with: publication directory, database, SMTP and
' other server entries, a designer mail address and the tester flag, plus the site and mode they
' were chosen for. The constructor is Friend, so outside code gets an instance through
' ContexteExecutionBuilder, which picks the values per site. Every value is set once in the
' constructor and only read afterwards. GetSmtpClient is the one member that computes anything,
' turning the SMTP entry into a ready mail client.
Imports System.Net
Imports System.Net.Mail
Imports GallaTor
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Objets.Security

Namespace Lordaren.Progs.Objets.Security


	''' <summary>
	''' Stocke les informations de contexte sur la machine virtuelle courante
	''' </summary>
	Public NotInheritable Class ContexteExecution

		Private _Site As SiteExecProg
		Private _Mode As ModeExecProg
		Private _PublicationDirectory As String

		Private _OldServeurSql As ServerInformation
		Private _NewServeurSql As ServerInformation
		Private _ServeurSmtp As ServerInformation

		Private _MuseServeurGE As ServerInformation
		Private _MuseServeur As ServerInformation
		Private _MuseServeurOld As ServerInformation

		Private _MailConcepteur As String
		Private _RunningWithAppTesteur As Boolean


		''' <summary>
		''' Only the SMTP entry is checked, since GetSmtpClient reads its members; the other
		''' arguments, Nothing included, are stored as given.
		''' </summary>
		Friend Sub New(site As SiteExecProg,
					   mode As ModeExecProg,
					   pubDir As String,
					   oldDbServer As ServerInformation,
					   newDbServer As ServerInformation,
					   smtpServer As ServerInformation,
					   museServeurGE As ServerInformation,
					   museServeur As ServerInformation,
					   oldMuseServer As ServerInformation,
					   mailConcepteur As String,
					   isRunningAppTesteur As Boolean)

			If (smtpServer Is Nothing) Then
				Throw New System.ArgumentNullException(NameOf(smtpServer))
			End If

			_Site = site
			_Mode = mode
			_PublicationDirectory = pubDir
			_OldServeurSql = oldDbServer
			_NewServeurSql = newDbServer
			_ServeurSmtp = smtpServer
			_MuseServeurGE = museServeurGE
			_MuseServeur = museServeur
			_MuseServeurOld = oldMuseServer
			_MailConcepteur = mailConcepteur
			_RunningWithAppTesteur = isRunningAppTesteur
		End Sub

		Public ReadOnly Property Site As SiteExecProg
			Get
				Return _Site
			End Get
		End Property


		Public ReadOnly Property Mode As ModeExecProg
			Get
				Return _Mode
			End Get
		End Property


		Public ReadOnly Property PublicationDirectory As String
			Get
				Return _PublicationDirectory
			End Get
		End Property

		Public ReadOnly Property OldServeurSql As ServerInformation
			Get
				Return _OldServeurSql
			End Get
		End Property

		Public ReadOnly Property NewServeurSql As ServerInformation
			Get
				Return _NewServeurSql
			End Get
		End Property

		Public ReadOnly Property ServeurSmtp As ServerInformation
			Get
				Return _ServeurSmtp
			End Get
		End Property

		Public ReadOnly Property MuseServeurGE As ServerInformation
			Get
				Return _MuseServeurGE
			End Get
		End Property


		Public ReadOnly Property MuseServeur As ServerInformation
			Get
				Return _MuseServeur
			End Get
		End Property

		Public ReadOnly Property MuseServeurOld As ServerInformation
			Get
				Return _MuseServeurOld
			End Get
		End Property

		Public ReadOnly Property MailConcepteur As String
			Get
				Return _MailConcepteur
			End Get
		End Property

		Public ReadOnly Property RunningWithAppTesteur As Boolean
			Get
				Return _RunningWithAppTesteur
			End Get
		End Property

		''' <summary>
		''' A new client is built on each call and the caller owns it. Credentials depend on the
		''' entry's user name: null or empty selects the process's default network credentials,
		''' anything else an explicit user and password. The builder's on-site entries have an empty
		''' name and so take the default credentials. SSL follows the entry's UseSSL flag.
		''' </summary>
		Public Function GetSmtpClient() As SmtpClient
			Return New SmtpClient(_ServeurSmtp.ServerNameOrIp, _ServeurSmtp.ServerPort) With
			 {
			  .EnableSsl = _ServeurSmtp.UseSSL,
			  .Credentials = If(String.IsNullOrEmpty(_ServeurSmtp.UserName),
								CredentialCache.DefaultNetworkCredentials,
								New NetworkCredential(_ServeurSmtp.UserName, _ServeurSmtp.Password))
			  }
		End Function

	End Class

End Namespace
