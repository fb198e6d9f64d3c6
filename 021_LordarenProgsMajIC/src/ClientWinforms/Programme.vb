' Starts the client: Run wires message boxes and application-wide exception and exit handlers,
' archives the log, then loads an execution context from the site and mode given to the
' constructor. That context is stored in a shared application-context entry and on the SQL Server
' and Oracle workers before anything touches a database. Startup then passes through an optional
' update check, a database reachability check, a rights lookup for the program and an
' authorization check on the calling user. Only when every step succeeds is the main form shown.
' Any step that fails falls through to a final Application.Exit, unless running under the tester.
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Objets.Security
Imports GallaTor.UI.Core
Imports GallaTor.Update
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Belterex.Core.Data
Imports Lordaren.Belterex.Data
Imports Lordaren.Core.Data
Imports Lordaren.Core.Update
Imports Lordaren.Progs.Objets.Security
Imports Microsoft.Data.SqlClient


Namespace ClientWinforms
   ''' <summary>
   ''' Holds launch options fixed at construction; Run is the only public action and reads all of
   ''' them.
   ''' </summary>
   Public NotInheritable Class Programme

#Region "Champs privés"

      ''' <summary>
      ''' When True, Run skips visual-style setup, the unhandled-exception mode, the update check
      ''' and Application.Exit, and shows the main form modally instead of starting a message loop.
      ''' </summary>
      Private ReadOnly _IsRunningWithAppTesteur As Boolean
      Private ReadOnly _UseTestDatabases As Boolean
      Private ReadOnly _ProgName As String
      Private ReadOnly _CheckForUpdate As Boolean
      Private ReadOnly _SiteExec As SiteExecProg
      Private ReadOnly _ModeExec As ModeExecProg
      ''' <summary>
      ''' Optional; when Nothing the calling user is built from the context alone, otherwise from
      ''' this registered user.
      ''' </summary>
      Private ReadOnly _SpecificUser As RegisteredUser

#End Region

#Region "Constructeur"

      ''' <summary>
      ''' Only stores the values; no validation happens here, so a bad name or site surfaces later
      ''' inside Run.
      ''' </summary>
      Public Sub New(progName As String, runningWithAppTesteur As Boolean, useTestDatabases As Boolean, checkForUpdate As Boolean,
            siteExecutionProg As SiteExecProg, modeExecutionProg As ModeExecProg, specificUser As RegisteredUser)
         Me._ProgName = progName
         Me._IsRunningWithAppTesteur = runningWithAppTesteur
         Me._UseTestDatabases = useTestDatabases
         Me._CheckForUpdate = checkForUpdate
         Me._SiteExec = siteExecutionProg
         Me._ModeExec = modeExecutionProg
         Me._SpecificUser = specificUser
      End Sub

#End Region

#Region "Interface publique de la classe avec le programme appelant"

#Region "Méthodes"

#Region "Public"

#End Region

#Region "Protégé ou privé"

      ''' <summary>
      '''    Point d'entrée principal de l'application.
      ''' </summary>
      Public Sub Run()
         ' These calls must come before any window is created, so they sit ahead of every message
         ' box or form.
         If Not Me._IsRunningWithAppTesteur Then
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
         End If
         ' Message boxes are set up first so that failures during the rest of startup can be
         ' reported to the user.
         UserMessage.Initialize(New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True))

         'ExceptionHandling.imp:
         AddHandler Application.ThreadException, AddressOf UIThreadException

         AddHandler Application.ApplicationExit, AddressOf ApplicationExit

         'Ce bout de code ne doit pas être exécuté lorsqu'on passe par un appel via BelterexTesteur car sinon un deuxième
         '  arrêt du programme sera exécuté à la fin de AppTesteur !
         'ExceptionHandling.imp:
         If Not Me._IsRunningWithAppTesteur Then Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)

         'ExceptionHandling.imp:
         AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException

         'SpyController.imp
         MessageLogger.Archiver()

         'ContexteExecution: Lecture des données du contexte d'exécution
         Dim contexte As ContexteExecution = ContexteExecutionBuilder.GetContexte(Me._SiteExec, Me._ModeExec, Me._IsRunningWithAppTesteur, Me._UseTestDatabases)
         ' A missing context ends startup right after the message, through the final Exit below.
         If contexte Is Nothing Then
            UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "Le contexte d'exécution 'Site {0} / Mode {1}' n'a pas pu être chargé.",
                                        Me._SiteExec.ToString, Me._ModeExec.ToString)
         Else
            'VeryImportantsData: 
            GallaTor.Config.ApplicationContext.SetContextValue("MAJIC_CONTEXT", contexte)
            ' Both workers and the application-context key receive the same instance, so later
            ' data access and the update checker share one configuration.
            LordarenSqlServerWorker.Contexte = contexte
            LordarenOracleWorker.Contexte = contexte

            'Vérification des mises à jour
'SecurityActionsList.UpdateChecker:
            Dim mustContinue As Boolean = True
            ' Without an update check mustContinue stays True, so startup proceeds directly.
            If Not Me._IsRunningWithAppTesteur And Me._CheckForUpdate Then
               ' With progName "MAJ_IC", the package is
               ' <PublicationDirectory>\MAJ_IC\MAJ_IC_Update.zip.
               Dim updateFolder As IO.DirectoryInfo = New IO.DirectoryInfo(IO.Path.Combine(contexte.PublicationDirectory, Me._ProgName))
               Dim localUpdateFile As New IO.FileInfo(IO.Path.Combine(updateFolder.FullName, Me._ProgName & "_Update.zip"))
               Dim updateChecker As New LordarenUpdateChecker(Me._ProgName, updateFolder, Nothing, contexte)
               ' Only the AbortProgram result stops startup; every other action lets the program
               ' go on.
               mustContinue = (updateChecker.Check(localUpdateFile) <> UpdateCheckerAction.AbortProgram)
            End If

            If mustContinue Then
               'SpyController.start:
               DataAccessSpy.StopLogging(DataAccessSpy.BeginLogging("Debut du programme", True))

               Dim belterexDataChecker As New BelterexDataChecker
               Dim sp As ServerInformation = contexte.OldServeurSql
               ' Tests the server named by OldServeurSql; a False result shows nothing here and
               ' simply reaches the final Exit.
               If belterexDataChecker.CheckDatabase(sp.ServerNameOrIp, sp.ServerPort, 2000, Me._IsRunningWithAppTesteur) Then

                  'Vérification des droits d'accès au programme pour l'utilisateur Windows connecté
                  'SecurityCheck: IDENTIFICATION/AUTORISATION
'SecurityCheck:
                  Dim app As LordarenApplication = LordarenApplication.GetApplication(Me._ProgName)
                  ' The program must be registered under _ProgName in the rights system or no user
                  ' check is attempted.
                  If app Is Nothing Then
                     UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "L'application '{0}' n'est pas référencée dans le système de gestion des droits.",
                                                 Me._ProgName)
                  Else
                     Dim callingUser As LordarenUser = Nothing
                     Try
                        callingUser = If(Me._SpecificUser Is Nothing, New LordarenUser(app, contexte), New LordarenUser(app, contexte, Me._SpecificUser))
                        ' Access needs the "MAIN" grant of type Utilisateur; a refused user is
                        ' logged with their info text and cleared so the form is never shown.
                        If Not callingUser.IsGranted("MAIN", TypeAutorisation.Utilisateur) Then
                           UserMessage.MessageCritical("UTILISATION INTERDITE", "Votre profil ne permet pas d'utiliser ce programme.")
                           MessageLogger.Logger(LogMode.Warning, callingUser.UserInfoText)
                           callingUser = Nothing
                        Else
                           ' Publishing the user as the thread principal lets code run from the
                           ' main form read the identity through Thread.CurrentPrincipal.
                           System.Threading.Thread.CurrentPrincipal = callingUser
                        End If
                     Catch ex As UserNotRegistredException
                        ' Only an unregistered user is caught; any other exception from the user
                        ' construction or IsGranted propagates out of Run.
                        UserMessage.MessageCritical("UTILISATEUR NON REFERENCE !", ex.Message)
                        callingUser = Nothing
                     End Try

                     ' Reached with a non-Nothing user only after a successful grant check.
                     If callingUser IsNot Nothing Then
                        'SpyController.action
                        Dim belterexWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
                        ' Removes this user's rows with CdProg 'DI' before the session; the
                        ' identical statement runs again after the form closes.
                        belterexWorker.ExecuteNonQuery(CommandType.Text, "DELETE FROM progs.MAJIC_PROG WHERE ((CdProg='DI') AND (NomUtil=@NomUtil))",
                                                    New SqlParameter("@NomUtil", callingUser.NomUtilisateur))

                        Using monAppli As New FenetrePrincipale
                           ' The form is configured as the main Krypton form, and message boxes
                           ' are re-created before it is shown.
                           monAppli.KryptonMode = KryptonConfigurationMode.AppMainForm
                           'ExceptionHandling.catching:
                           UserMessage.Initialize(New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True), New WinformMessageBox(True))
                           ' Under the tester the form is shown with ShowDialog, centered, rather
                           ' than through Application.Run.
                           If Me._IsRunningWithAppTesteur Then
                              monAppli.ShowDialog(InitialFormPosition.CenterScreen)
                           Else
                              Application.Run(monAppli)

                           End If
                        End Using

                        ' Runs once the form has closed, because ShowDialog and Application.Run
                        ' both block until then.
                        belterexWorker.ExecuteNonQuery(CommandType.Text, "DELETE FROM progs.MAJIC_PROG WHERE ((CdProg='DI') AND (NomUtil=@NomUtil))",
                                                    New SqlParameter("@NomUtil", callingUser.NomUtilisateur))
                        ' Returning here skips the final Application.Exit, since the session has
                        ' already ended normally.
                        Return
                     End If
                  End If
               End If
            End If
         End If
         ' Every failed startup path lands here.
         If Not Me._IsRunningWithAppTesteur Then Application.Exit()
      End Sub

#End Region

#End Region

#End Region

#Region "Actions spécifiques à l'application"

#Region "Start/Exit application"

      ''' <summary>
      ''' Action performed when the main form has unloaded
      ''' </summary>      
      Private Shared Sub ApplicationExit(sender As Object, e As EventArgs)
         'SpyController.action:
         MessageLogger.Logger(LogMode.Close, "Arrêt du programme")

         'SpyController.stop:
         MessageLogger.Logger(LogMode.Log, "Fin du programme")

         ' The handler detaches itself so the closing log entries are written only once.
         RemoveHandler Application.ApplicationExit, AddressOf ApplicationExit
      End Sub

#End Region

#Region "ExceptionHandling"

      Private Shared Sub UIThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
         'Les Exceptions d'une UI sont captées ici car non interceptées par les Try/Catch du code appelant lorsqu'elles
         '   se produisent latéralement. Exemple: Edition et validation d'une cellule uGrid.
         UserMessage.MessageException(e.Exception)
         ' After a UI-thread exception is reported the application is always shut down rather than
         ' resumed.
         Application.Exit()
      End Sub

      ''' <summary>
      ''' Informations sur une exception logique non dispatchée dans ExceptionHandling.imp
      ''' </summary>      
      Private Shared Sub UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
         ' Handles exceptions raised on any thread of the AppDomain, reporting them the same way
         ' and then exiting.
         Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)
         UserMessage.MessageException(ex)
         Application.Exit()
      End Sub

#End Region

#End Region

   End Class

End Namespace
