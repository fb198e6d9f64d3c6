' Picks the settings that fit the machine's site and the run mode and packs them into a
' ContexteExecution. GetContexte calls one private helper per setting; each helper is a Select
' Case on the site, and the publication helper also checks the mode. A value the helpers don't map
' raises ContexteInitialisationException, which GetContexte catches, shows to the user and turns
' into a Nothing result. The Unknown site takes the same values as the on-site group, so it fails
' only on an unmapped mode.
Imports GallaTor.Config
Imports GallaTor.Common


Namespace Lordaren.Progs.Objets.Security

	Public Class ContexteExecutionBuilder


		''' <summary>
		''' Callers must test for Nothing, since it comes back whenever a helper rejects the site or
		''' mode. Exceptions of any other type are not caught and reach the caller.
		''' isRunningWithAppTesteur goes straight into the context, and modeTestForData only changes
		''' the new database server for the Home site.
		''' </summary>
		Public Shared Function GetContexte(site As SiteExecProg, mode As ModeExecProg, isRunningWithAppTesteur As Boolean, modeTestForData As Boolean) As ContexteExecution

			Dim contexteResult As ContexteExecution = Nothing
			Try
				Dim pubDir As String = GivePublicationDirectory(site, mode)

				Dim oldDbServer As ServerInformation = GiveOldDbServer(site, modeTestForData)
				Dim newDbServer As ServerInformation = GiveNewDbServer(site, modeTestForData)

				Dim smtpServer As ServerInformation = GiveSmtpServer(site)
				' These three entries are fixed on port 1521 for every site and mode.
				Dim museServeurGE As ServerInformation = New ServerInformation("10.108.2.30", 1521)

				Dim museServeur As ServerInformation = New ServerInformation("10.67.16.109", 1521)
				Dim museServeurOld As ServerInformation = New ServerInformation("10.67.16.13", 1521)

				Dim mailConcepteur As String = GiveMailConcepteur(site)

				contexteResult = New ContexteExecution(
						  site, mode, pubDir,
						  oldDbServer, newDbServer,
						  smtpServer,
						  museServeurGE,
						  museServeur, museServeurOld,
						  mailConcepteur, isRunningWithAppTesteur)
			Catch ex As ContexteInitialisationException
				GallaTor.UI.Core.UserMessage.MessageException(ex)
			End Try
			Return contexteResult

		End Function


		''' <summary>
		''' The base directory and subfolder are joined with no separator, so each base ends in a
		''' backslash; for example Gds68 in TESTEUR mode yields the Gds base followed by PreProd.
		''' The site is checked first, so an unmapped site is reported before an unmapped mode.
		''' </summary>
		Private Shared Function GivePublicationDirectory(site As SiteExecProg, mode As ModeExecProg) As String

			Dim pubDir As String
			Dim pubSubDir As String


			' Déterminer le répertoire de publication
			Select Case site

				Case SiteExecProg.CA67, SiteExecProg.CA68, SiteExecProg.VpnCrage
					pubDir = "S:\IPG\99 - Deploiement GestIPG\"
				Case SiteExecProg.Gds67, SiteExecProg.Gds68
					pubDir = "\\10.67.2.2\Déploiement\gestIPG\"
				Case SiteExecProg.Home
					pubDir = "\\progs.maison.example\ReleasedProgs\"
				Case SiteExecProg.Unknown
					' Pour que ca compile hors site
					pubDir = "S:\IPG\99 - Deploiement GestIPG\"
				Case Else
					Throw New ContexteInitialisationException("PublicationDirectory", site, mode)
			End Select

			Select Case mode

				Case ModeExecProg.TESTEUR
					pubSubDir = "PreProd"
				Case ModeExecProg.NORMAL
					pubSubDir = "Prod"
				Case Else
					Throw New ContexteInitialisationException("PublicationDirectory", site, mode)

			End Select

			Return pubDir & pubSubDir

		End Function


		Private Shared Function GiveOldDbServer(site As SiteExecProg, modeTestForData As Boolean) As ServerInformation

			Select Case site

				Case SiteExecProg.CA67, SiteExecProg.CA68, SiteExecProg.VpnCrage, SiteExecProg.Gds67, SiteExecProg.Gds68
					Return New ServerInformation("10.67.2.5", 10433)
				Case SiteExecProg.Home
					Return New ServerInformation("mssql-test-01.maison.example", 1433)
				Case SiteExecProg.Unknown
					' Pour que ca compile hos site
					Return New ServerInformation("10.67.2.5", 10433)
				Case Else
					Throw New ContexteInitialisationException("DbServer", site)
			End Select

		End Function

		''' <summary>
		''' On the on-site sites this differs from the old server only by port, 1433 instead of
		''' 10433. Home picks a development host when modeTestForData is True.
		''' </summary>
		Private Shared Function GiveNewDbServer(site As SiteExecProg, modeTestForData As Boolean) As ServerInformation

			Select Case site

				Case SiteExecProg.CA67, SiteExecProg.CA68, SiteExecProg.VpnCrage, SiteExecProg.Gds67, SiteExecProg.Gds68
					Return New ServerInformation("10.67.2.5", 1433)
				Case SiteExecProg.Home
					If modeTestForData Then
						Return New ServerInformation("mssql-dev-01.maison.example", 1433)
					Else
						Return New ServerInformation("mssql-caa.maison.example", 1433)
					End If
				Case SiteExecProg.Unknown
					' Pour que ca compile hos site
					Return New ServerInformation("10.67.2.5", 1433)
				Case Else
					Throw New ContexteInitialisationException("NewDbServer", site)
			End Select

		End Function

		''' <summary>
		''' The on-site entry has an empty user name, so GetSmtpClient uses default credentials on
		''' port 25. The Home entry carries a user name and takes explicit credentials on port 587.
		''' SSL is off in both.
		''' </summary>
		Private Shared Function GiveSmtpServer(site As SiteExecProg) As ServerInformation

			Select Case site


				Case SiteExecProg.CA67, SiteExecProg.CA68, SiteExecProg.VpnCrage, SiteExecProg.Gds67, SiteExecProg.Gds68
					Return New ServerInformation("10.108.10.11", 25, False, "", "")
				Case SiteExecProg.Home
					Return New ServerInformation("mail.gandi.net", 587, False, "smtp-user@maison.example", "<SMTP_PASSWORD>")
				Case SiteExecProg.Unknown
					' Pour que ca compile hos site
					Return New ServerInformation("10.108.10.11", 25, False, "", "")
				Case Else
					Throw New ContexteInitialisationException("SmptServer", site)
			End Select

		End Function

		Private Shared Function GiveMailConcepteur(site As SiteExecProg) As String

			Select Case site

				Case SiteExecProg.CA67, SiteExecProg.CA68, SiteExecProg.VpnCrage, SiteExecProg.Gds67, SiteExecProg.Gds68
					Return "concepteur@chambre.example"
				Case SiteExecProg.Home
					Return "gestipg.test@maison.example"
				Case SiteExecProg.Unknown
					' Pour que ca compile hos site
					Return "concepteur@chambre.example"
				Case Else
					Throw New ContexteInitialisationException("MailConcepteur", site)
			End Select

		End Function

	End Class

End Namespace
