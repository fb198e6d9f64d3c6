' Runs one scheduled update of the Infocentre database from the console and can mail a report
' afterwards. Run sends user messages to the console, archives the log, and decodes the command
' line. It then loads the execution context for the site and mode given to the constructor and
' shares that context with the application and both data workers. If the old SQL server answers
' the database check, an InfocentreLoader runs the named program and its events are echoed to the
' console. When recipients were given and a result exists, an HTML report is mailed with a copy of
' the log attached.
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports Lordaren.Elevage.Process.MajIC
Imports Lordaren.Progs.Objets.Security
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Extensions
Imports GallaTor.SqlServer
Imports GallaTor.UI.Core

Namespace Background

    Public NotInheritable Class Programme

        ''' <summary>
        ''' Declared WithEvents so that the Handles clauses below attach to whatever loader is
        ''' assigned here and detach when it is set back to Nothing.
        ''' </summary>
        Private WithEvents ProcessIC As InfocentreLoader

        Private ReadOnly _Args As String()
        Private ReadOnly _SiteExec As SiteExecProg
        Private ReadOnly _ModeExec As ModeExecProg

        Public Sub New(siteExecutionProg As SiteExecProg, modeExecutionProg As ModeExecProg, args As String())

            _SiteExec = siteExecutionProg
            _ModeExec = modeExecutionProg
            _Args = args

        End Sub

        Public Sub Run()

            ' Stays Nothing unless the loader actually ran. That makes it the single gate for
            ' sending mail: a missing context or a failed server check both leave it Nothing.
            Dim bilan As BilanTraitement = Nothing

            Call UserMessage.Initialize(
                    New ConsoleMessage(True),
                    New ConsoleMessage(True),
                    New ConsoleMessage(True),
                    New ConsoleMessage(True),
                    New ConsoleMessage(True))

            ' Called before any line of this run is logged.
            Call MessageLogger.Archiver()

            Dim ligneCmd As New LigneCommande(_Args)

            ' When no argument was decoded, the flow jumps to the critical message at the end, and
            ' the run still logs its closing lines.
            If ligneCmd.Initialized Then

                Call MessageLogger.Logger(LogMode.INFO, "Lecture des paramètres de ligne de commande")
                Call MessageLogger.Logger(LogMode.DETAIL, ("Message = {0}").ToFormatInvariant(ligneCmd.Message))

                ' This covers both a missing "/P:" switch and one with a blank value.
                If String.IsNullOrWhiteSpace(ligneCmd.Programme) Then
                    Call UserMessage.MessageCritical("Erreur !", "Aucun programme n'a été défini par ligne de commande.")
                Else

                    Call MessageLogger.Logger(LogMode.DETAIL, "Programme = " & ligneCmd.Programme)

                    If ligneCmd.AvecCourriel Then

                        Dim i As Integer = 1
                        ' Recipients are numbered from 1. Empty entries produced by the split are
                        ' logged here too, even though they are skipped when the mail is
                        ' addressed.
                        For Each courriel As String In ligneCmd.Courriel
                            Call MessageLogger.Logger(LogMode.DETAIL, ("Courriel {0} = {1}").ToFormatInvariant(i, courriel))
                            i += 1
                        Next

                    Else
                        Call MessageLogger.Logger(LogMode.DETAIL, "Aucun destinataire par mail n'est définit pour ce traitement")
                    End If

                    Dim contexte As ContexteExecution = ContexteExecutionBuilder.GetContexte(_SiteExec, _ModeExec, False, False)

                    If contexte Is Nothing Then

                        Call UserMessage.MessageCritical(
                                ("UTILISATION IMPOSSIBLE"),
                                ("Le contexte d'exécution 'Site {0} / Mode {1}' n'a pas pu être chargé."),
                                _SiteExec.ToString, _ModeExec.ToString)

                    Else

                        ' The context is published in three places before the loader is created,
                        ' so that code reading it from the application or the workers finds it
                        ' set.
                        Call ApplicationContext.SetContextValue("MAJIC_CONTEXT", contexte)
                        Core.Data.LordarenSqlServerWorker.Contexte = contexte
                        Core.Data.LordarenOracleWorker.Contexte = contexte

                        Dim belterexDatachecker As New Belterex.Data.BelterexDataChecker

                        Dim ip As ServerInformation = contexte.OldServeurSql

                        ' If this check fails, nothing is processed: bilan stays Nothing, so no
                        ' mail is sent and only the closing log lines follow.
                        If belterexDatachecker.CheckDatabase(ip.ServerNameOrIp, ip.ServerPort, 2000) Then

                            ProcessIC = New InfocentreLoader
                            bilan = ProcessIC.TraitementMaj(ligneCmd.Programme)

                        End If

                    End If

                    ' Releasing the reference also detaches the console event handlers.
                    If ProcessIC IsNot Nothing Then
                        ProcessIC = Nothing
                    End If

                    ' A non-null bilan implies that contexte was loaded, which the later
                    ' GetSmtpClient call relies on.
                    If ligneCmd.AvecCourriel AndAlso bilan IsNot Nothing Then

                        MessageLogger.Logger(LogMode.INFO, "Envoi du mail de fin de traitement")

                        Dim mailBody As String = "Programme : " & bilan.Titre & Environment.NewLine & Environment.NewLine &
                                                   "Listes des éléments traités : " & Environment.NewLine & bilan.MessageTableauHtmlElementsTraites & Environment.NewLine &
                                                   "Résultat final : " & Environment.NewLine & bilan.MessageFinTraitement

                        ' Every line break becomes <BR> because the body is sent as HTML.
                        Dim mailBodyHtml As String = "<HTML><BODY>" & mailBody.Replace(Environment.NewLine, "<BR>") & "</BODY></HTML>"
                        ' Only " ERREUR " with a space on both sides is coloured. An occurrence
                        ' right after a <BR> or at the very end has no surrounding spaces and
                        ' stays plain.
                        mailBodyHtml = mailBodyHtml.Replace(" ERREUR ", "<SPAN style=""color: Red;"">" & " ERREUR " & "</SPAN>")

                        ' For example, "run.log" gives "run_mail.log". Replace changes every
                        ' ".log" in the path, not only the extension.
                        Dim logFileName As String = MessageLogger.LogFileName.Replace(".log", "_mail.log")

                        ' Overwrites any copy left by an earlier run. The attachment is read from
                        ' this copy.
                        File.Copy(MessageLogger.LogFileName, logFileName, True)

                        Using mail As New MailMessage

                            With mail

                                .From = New MailAddress("robot@notifications.example")

                                For Each courriel As String In ligneCmd.Courriel
                                    ' Blank entries are skipped and each address is trimmed. A
                                    ' malformed address throws from the MailAddress constructor
                                    ' here, outside the try block below.
                                    If Not String.IsNullOrWhiteSpace(courriel) Then .To.Add(New MailAddress(courriel.Trim))
                                Next

                                .SubjectEncoding = Encoding.UTF8
                                .BodyEncoding = Encoding.UTF8

                                .Subject = "Rapport de fin de chargement programmé de la Base Infocentre."
                                .Body = mailBodyHtml
                                .IsBodyHtml = True

                                ' The attachment is disposed together with the message by the
                                ' enclosing Using.
                                .Attachments.Add(New Attachment(logFileName))

                            End With

                            Using smtp As SmtpClient = contexte.GetSmtpClient
                                ' The listed send failures are reported to the user and the run
                                ' continues to its closing log lines. Any other exception type
                                ' propagates out of Run.
                                Try
                                    smtp.Send(mail)
                                    Call MessageLogger.Logger(LogMode.DETAIL, "Message envoyé")
                                Catch ex As ArgumentNullException
                                    Call UserMessage.MessageException(ex)
                                Catch ex As ObjectDisposedException
                                    Call UserMessage.MessageException(ex)
                                Catch ex As InvalidOperationException
                                    Call UserMessage.MessageException(ex)
                                Catch ex As SmtpFailedRecipientsException
                                    Call UserMessage.MessageException(ex)
                                Catch ex As SmtpException
                                    Call UserMessage.MessageException(ex)
                                End Try
                            End Using

                        End Using

                    End If

                End If
            Else
                Call UserMessage.MessageCritical("Erreur !", "Aucun argument de ligne de commande n'a été fourni au programme")
            End If

            ' Reached on every path that does not throw, including the early error branches.
            Call MessageLogger.Logger(LogMode.STOP, "Arrêt du programme")
            Call MessageLogger.Logger(LogMode.INFO, "Fin du programme")

        End Sub

#Region " IHM "

        ''' <summary>
        ''' Each handler writes one console line per loader event, using the element's title where
        ''' the event carries one.
        ''' </summary>
        Private Sub ProcessIC_ElementMAJStarted(sender As Object, e As ElementEventArgs) Handles ProcessIC.ElementMajStarted
            Console.WriteLine("Mise à jour de l'élément [{0}] en cours ...", e.Element.Titre)
        End Sub

        Private Sub ProcessIC_ElementMAJError(sender As Object, e As ElementEventArgs) Handles ProcessIC.ElementMajError
            Console.WriteLine("Mise à jour de l'élément [{0}] en erreur !", e.Element.Titre)
        End Sub

        Private Sub ProcessIC_ElementMAJFinished(sender As Object, e As ElementEventArgs) Handles ProcessIC.ElementMajFinished
            Console.WriteLine("Mise à jour de l'élément [{0}] terminée !", e.Element.Titre)
        End Sub

        Private Sub ProcessIC_TraitementMAJFinished(sender As Object, e As LoadInfocentreFinishedEventArgs) Handles ProcessIC.TraitementMajFinished
            Console.WriteLine("Traitement de mise à jour terminé !")
        End Sub

        Private Sub ProcessIC_TraitementMAJStarted(sender As Object, e As RefProgrammeEventArgs) Handles ProcessIC.TraitementMajStarted
            Console.WriteLine("Démarrage du traitement de mise à jour ...")
        End Sub

        Private Sub ProcessIC_ElementMAJIntialize(sender As Object, e As ElementEventArgs) Handles ProcessIC.ElementMajIntialize
            Console.WriteLine("Initialisation du traitement de l'élément [{0}] ...", e.Element.Titre)
        End Sub

#End Region

    End Class

End Namespace
