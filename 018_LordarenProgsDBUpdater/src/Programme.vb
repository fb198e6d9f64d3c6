' Runs the program's startup sequence and then shows FMain. Run installs plain WinForms message
' boxes and exception handlers and archives the log. It then loads and publishes the execution
' context, optionally checks for an update, and resolves the application and the user's rights.
' Any failed step jumps to Sortie, which calls Application.Exit outside AppTesteur. Under
' AppTesteur, visual styles and the exception mode are left untouched, and the form is shown as a
' modal dialog rather than through Application.Run.
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Update
Imports Lordaren.Core.Data
Imports Lordaren.Core.Update
Imports Lordaren.Progs.Objets.Security
Imports GallaTor.UI.Core
Imports Lordaren.Winforms.Krypton.Forms
Imports GallaTor.Objets.Security

Public NotInheritable Class Programme

    Private ReadOnly _IsRunningWithAppTesteur As Boolean
    Private ReadOnly _UseTestDatabases As Boolean
    Private ReadOnly _ProgName As String
    Private ReadOnly _CheckForUpdate As Boolean
    Private ReadOnly _SiteExec As SiteExecProg
    Private ReadOnly _ModeExec As ModeExecProg
    Private ReadOnly _SpecificUser As RegisteredUser

    ''' <summary>
    ''' The constructor only stores its arguments; all work happens in Run.
    ''' </summary>
    Public Sub New(progName As String, runningWithAppTesteur As Boolean, useTestDatabases As Boolean, checkForUpdate As Boolean, siteExecutionProg As SiteExecProg, modeExecutionProg As ModeExecProg, specificUser As RegisteredUser)
        MyBase.New()

        _ProgName = progName
        _IsRunningWithAppTesteur = runningWithAppTesteur
        _UseTestDatabases = useTestDatabases
        _CheckForUpdate = checkForUpdate
        _SiteExec = siteExecutionProg
        _ModeExec = modeExecutionProg
        _SpecificUser = specificUser
        Return
    End Sub

    Public Sub Run()
        If Not _IsRunningWithAppTesteur Then
            ' Both calls must precede the creation of any window.
            ' SetCompatibleTextRenderingDefault throws once a window exists.
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
        End If


        ' Plain message boxes are installed first so that errors during startup can be shown
        ' before FMain exists. They are replaced by Krypton boxes once the form is created.
        UserMessage.Initialize(New WinformMessageBox(True),
                               New WinformMessageBox(True),
                               New WinformMessageBox(True),
                               New WinformMessageBox(True),
                               New WinformMessageBox(True))

        AddHandler Application.ThreadException, AddressOf UIThreadException
        AddHandler Application.ApplicationExit, AddressOf ApplicationExit
        ' CatchException routes UI-thread exceptions to UIThreadException instead of the default
        ' dialog. It must also be set before any window is created.
        If Not _IsRunningWithAppTesteur Then Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        ' Exceptions raised on other threads reach UnhandledException instead.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException

        MessageLogger.Archiver()
        ' A Nothing context ends startup before FMain or LordarenSqlServerWorker can read it.
        Dim myContext As ContexteExecution = ContexteExecutionBuilder.GetContexte(_SiteExec, _ModeExec, _IsRunningWithAppTesteur, _UseTestDatabases)
        If myContext Is Nothing Then
            UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "Le contexte d'exécution 'Site {0} / Mode {1}' n'a pas pu être chargé.", _SiteExec.ToString, _ModeExec.ToString)
            GoTo Sortie
        End If
        ApplicationContext.SetContextValue("DBUPDATER_CONTEXT", myContext)
        LordarenSqlServerWorker.Contexte = myContext

        If Not _IsRunningWithAppTesteur And _CheckForUpdate Then
            ' With _ProgName "DBUPDATER", the package path is
            ' PublicationDirectory\DBUPDATER\DBUPDATER_Update.zip.
            Dim di As New System.IO.DirectoryInfo(System.IO.Path.Combine(myContext.PublicationDirectory, _ProgName))
            Dim fi As New System.IO.FileInfo(System.IO.Path.Combine(di.FullName, $"{_ProgName}_Update.zip"))
            Dim myController As New LordarenUpdateChecker(_ProgName, di, Nothing, myContext)
            ' Only a Refuse result stops startup; any other result continues.
            If myController.Check(fi) = UpdateCheckerAction.Refuse Then GoTo Sortie
        End If

        ' The program name must be registered in the rights system, or startup ends.
        Dim myProg As LordarenApplication = LordarenApplication.GetApplication(_ProgName)
        If myProg Is Nothing Then
            UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "L'application '{0}' n'est pas référencée dans le système de gestion des droits.", _ProgName)
            GoTo Sortie
        End If
        Dim myUser As LordarenUser
        Try
            ' A supplied RegisteredUser is used to build the user; otherwise the user is built
            ' from the application and context alone.
            myUser = If(_SpecificUser Is Nothing,
                        New LordarenUser(myProg, myContext),
                        New LordarenUser(myProg, myContext, _SpecificUser))
            ' Execution rights on "MAIN" gate the whole program, and a denial is logged with the
            ' user's info text.
            If Not myUser.IsGranted("MAIN", TypeAutorisation.Execution) Then
                UserMessage.MessageCritical("UTILISATION INTERDITE", "Votre profil ne permet pas d'utiliser ce programme.")
                MessageLogger.Logger(LogMode.Acces_Interdit, myUser.UserInfoText)
                GoTo Sortie
            End If
            ' The thread principal is set only after the rights check passes.
            Threading.Thread.CurrentPrincipal = myUser
        Catch ex As UserNotRegistredException
            UserMessage.MessageCritical("UTILISATEUR NON REFERENCE !", ex.Message)
            GoTo Sortie
        End Try

        Using MainFrm As New FMain
            MainFrm.KryptonMode = GallaTor.Winforms.Krypton.KryptonConfigurationMode.GeneralWithRibbon
            UserMessage.Initialize(New CBKryptonMessageBox(True),
                                   New CBKryptonMessageBox(True),
                                   New CBKryptonMessageBox(True),
                                   New CBKryptonMessageBox(True),
                                   New CBKryptonMessageBox(True))

            ' Under AppTesteur no message loop is started, so the form runs as a modal dialog.
            If _IsRunningWithAppTesteur Then
                MainFrm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen)
            Else
                Application.Run(MainFrm)
            End If
        End Using
        ' This Return keeps a normal run from reaching Sortie and calling Application.Exit a
        ' second time.
        Return

Sortie:
        If Not _IsRunningWithAppTesteur Then Application.Exit()
        Return
    End Sub

    ''' <summary>
    ''' Logs the stop and end entries, then detaches itself so a repeated ApplicationExit does not
    ''' log them again.
    ''' </summary>
    Private Shared Sub ApplicationExit(sender As Object, e As EventArgs)
        MessageLogger.Logger(LogMode.Arret_Programme, "Arrêt du programme")
        MessageLogger.Logger(LogMode.Fin_Programme, "Fin du programme")
        RemoveHandler Application.ApplicationExit, AddressOf ApplicationExit
        Return
    End Sub

    Private Shared Sub UIThreadException(sender As Object, e As System.Threading.ThreadExceptionEventArgs)
        UserMessage.MessageException(e.Exception)
        Application.Exit()
        Return
    End Sub

    Private Shared Sub UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        ' ExceptionObject is typed Object, so it is cast to Exception before display.
        UserMessage.MessageException(DirectCast(e.ExceptionObject, Exception))
        Application.Exit()
        Return
    End Sub

End Class
