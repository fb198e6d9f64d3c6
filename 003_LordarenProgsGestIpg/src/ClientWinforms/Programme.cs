/*
 * Starts the client program. It loads an execution context and publishes it application-wide, then
 * runs a fixed chain of steps: log archiving, an optional update check, data worker setup, three
 * database checks, an application registration check, a cache reset and a user authorization
 * check. The main menu opens only if the chain completes. Run and LoadDll share that chain; only
 * Run installs the WinForms exception and exit handlers and shows the WPF splash. Every failing
 * step returns false and stops the chain where it is. The class also supplies the Tiers loading
 * callback and a reload of the editions catalogues into two databases.
 */
using System;
using System.IO;
using GallaTor.Common;
using GallaTor.Config;
using GallaTor.Data;
using GallaTor.Update;
using GallaTor.UI.Core;
using Lordaren.Belterex.Data;
using Lordaren.Core.Data;
using Lordaren.Core.Update;
using Lordaren.Elevage.Data;
using Lordaren.Elevage.Editions;
using Lordaren.Elevage.Objets.Belterex;
using Lordaren.InterServices.Data;
using Lordaren.InterServices.Objets;
using Lordaren.Bellemex.Objets;
using Lordaren.Progs.Objets.Security;
using Lordaren.Progs.GestIpg.Wpf.ViewModels;
using Lordaren.Progs.GestIpg.Wpf.Views;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Performance", "MA0048:Le nom du fichier doit correspondre au nom du type")]
    public sealed partial class Programme
    {

        /// <summary>
        /// ModeExe adds the global handlers and the splash, and ModeDll runs the same steps without
        /// a splash. Neither Run nor LoadDll passes NonDefini.
        /// </summary>
        private enum ExecMode
        {
            NonDefini,
            ModeExe,
            ModeDll
        }

        /// <summary>
        /// When true, the update check is skipped and the menu opens through ShowDialog instead of
        /// Application.Run. The value is also passed to every database check and copied into
        /// ApplicationContext.ModeTest.
        /// </summary>
        private readonly bool _isRunningWithAppTesteur;
        private readonly bool _useTestDatabases;
        private readonly string[] _args;

        private readonly string _progName;
        /// <summary>
        /// This flag is read only when the program is not running under the tester.
        /// </summary>
        private readonly bool _checkForUpdate;

        /// <summary>
        /// Pour trouver les logs des humains
        /// </summary>
        private readonly SiteExecProg _siteExec;

        /// <summary>
        /// Pour trouver le fichier des paramètres, ...
        /// </summary>
        private readonly ModeExecProg _modeExec;

        /// <summary>
        /// N'existe que pour la config unique du démarrage automatique
        /// </summary>
        private readonly RegisteredUser _specificUser;


        /// <summary>
        /// The constructor only stores its arguments, and nothing runs until Run or LoadDll.
        /// ModelesDirectory should be set before then, because InitCheckUser copies it onto the
        /// user.
        /// </summary>
        public Programme(string progName, bool runningWithAppTesteur, bool useTestDatabases, bool checkForUpdate, SiteExecProg siteExecutionProg, ModeExecProg modeExecutionProg, RegisteredUser specificUser, string[] args)
        {
            _args = args;
            _progName = progName;
            _isRunningWithAppTesteur = runningWithAppTesteur;
            _useTestDatabases = useTestDatabases;
            _checkForUpdate = checkForUpdate;
            _siteExec = siteExecutionProg;
            _modeExec = modeExecutionProg;
            _specificUser = specificUser;
        }

        /// <summary>The directory for the modeles folder</summary>
        public string ModelesDirectory { get; set; }

        public void Run()
        {
            InitApp(ExecMode.ModeExe);
        }

        public void LoadDll()
        {
            InitApp(ExecMode.ModeDll);
        }

        /// <summary>
        /// Loads the execution context that the main menu reads, then runs the startup steps: as a
        /// program (ModeExe) with the program's exception and exit handlers and the WPF splash, as a
        /// library loaded by a harness (ModeDll) without them. The main menu opens once every step
        /// has passed.
        /// </summary>
        private void InitApp(ExecMode mode)
        {
            // A null context ends startup at once, after a critical message; nothing is registered
            // and no step runs.
            ContexteExecution context = ContexteExecutionBuilder.GetContexte(_siteExec, _modeExec, _isRunningWithAppTesteur, _useTestDatabases);
            if (context == null)
            {
                UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "Le contexte d'exécution 'Site {0} / Mode {1}' n'a pas pu être chargé.", _siteExec, _modeExec);
                return;
            }
            // The context is published before the mode branch, so it is set in both modes even if
            // a later step fails.
            GallaTor.Config.ApplicationContext.SetContextValue("GESTIPG_CONTEXT", context);

            if (mode == ExecMode.ModeExe)
            {
                System.Windows.Forms.Application.EnableVisualStyles();
                System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
                // CatchException sends exceptions from the UI message loop to ThreadException,
                // which gives them the same show-then-exit handling as the AppDomain handler
                // below.
                System.Windows.Forms.Application.SetUnhandledExceptionMode(System.Windows.Forms.UnhandledExceptionMode.CatchException);
                System.Windows.Forms.Application.ThreadException += UIThreadException;
                System.Windows.Forms.Application.ApplicationExit += ApplicationExit;
                // This handler covers exceptions raised outside the WinForms message loop, for
                // example on other threads.
                AppDomain.CurrentDomain.UnhandledException += UnhandledException;
                if (!LoadWithSplashScreen(context))
                {
                    return;
                }
            }
            else if (!InitProgram(null, context))
            {
                // In ModeDll no splash exists, so InitProgram receives null and every progress
                // message is skipped.
                return;
            }

            // The menu is reached only after every step of InitProgram has returned true.
            OpenMainScreen();
        }

        private bool LoadWithSplashScreen(ContexteExecution context)
        {
            var splash = new SplashScreenWpf2013();
            // This call lets the modeless WPF splash receive keyboard input while it runs inside a
            // WinForms application.
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(splash);

            var splashViewModel = new SplashScreenViewModel();
            splash.DataContext = splashViewModel;

            splash.Show();

            if(!InitProgram(splashViewModel, context))
            {
                return false;
            }

            splashViewModel.SetMessage(500, "Lancement du programme ...");
            // The splash is closed only on the success path, after its final message.
            splash.Close();

            return true;
        }

        private void OpenMainScreen()
        {
            using MenuPrincipal mnuPrincipal = new();
            mnuPrincipal.KryptonMode = GallaTor.Winforms.Krypton.KryptonConfigurationMode.ToutBeige;

            // Message boxes are set up only once startup has passed, so messages shown during
            // startup use whatever UserMessage was configured with before.
            UserMessage.Initialize(new WinformMessageBox(true), new WinformMessageBox(true), new WinformMessageBox(true), new WinformMessageBox(true), new WinformMessageBox(true));

            // ShowDialog returns control to the test harness when the menu closes. Application.Run
            // drives the message loop until the form closes, which later raises ApplicationExit.
            // Either way, the using block disposes the form afterwards.
            if (_isRunningWithAppTesteur)
            {
                _= mnuPrincipal.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen);
            }
            else
            {
                System.Windows.Forms.Application.Run(mnuPrincipal);
            }
        }

        private bool InitProgram(IUpdateSplashScreen splash, ContexteExecution context)
        {
            // A null splash means ModeDll, and every SetMessage call below is then skipped.
            bool bEstAfficheMessageSplash = (splash != null);

            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Archivage des anciens logs ...");
            }
            InitArchiveLogs();

            // The single & evaluates both flags, which gives the same result as && for bools. The
            // check runs only outside the tester and when the update flag is set.
            if (!_isRunningWithAppTesteur & _checkForUpdate)
            {
                if (bEstAfficheMessageSplash)
                {
                    splash.SetMessage(500, "Recherche d'une mise à jour du programme ...");
                }
                // A false result means the update checker returned Cancel, or AbortProgram once the
                // update is launched; launch is abandoned before any database is touched.
                if (!InitCheckForUpdates(context))
                {
                    return false;
                }
            }

            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Initialisation de la couche d'accès aux données ...");
            }
            // The context is given to the static workers before the database checks and before
            // every later step.
            InitDataProviders(context);
            
            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Test de la connexion à la base de données ...");
            }
            if (!InitCheckDbConnectivity(context))
            {
                return false;
            }

            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Initialisation de l'application ...");
            }
            // Null is passed, so InitCurrentApp never closes the splash itself.
            if (!InitCurrentApp(null))
            {
                return false;
            }

            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Réinitialisation du cache ...");
            }
            // The caches are reset only after the application is found and before the user is
            // built.
            InitResetCache();

            if (bEstAfficheMessageSplash)
            {
                splash.SetMessage(500, "Initialisation de l'utilisateur ...");
            }
            // Null is passed here as well, so InitCheckUser shows its own messages without closing
            // the splash.
            if (!InitCheckUser(null, context))
            {
                return false;
            }

            // The callback is assigned last, so it is set only after all checks succeed; a failed
            // startup leaves LoadTiersCallback as it was.
            InterServices.Objets.Tiers.LoadTiersCallback = LoadTiers;

            return true;
        }

        /// <summary>Archive des fichiers inutiles</summary>
        /// <remarks></remarks>
        private static void InitArchiveLogs()
        {
            MessageLogger.Archiver();
        }

        /// <summary>
        /// Ajoute les datas worker de tous les datactx nécessaires au programme.
        /// </summary>
        /// <param name="context"></param>
        private static void InitDataProviders(ContexteExecution context)
        {
            // The same context object goes to the SQL Server, Oracle and PostgreSQL worker types,
            // so all three share it.
            LordarenSqlServerWorker.Contexte = context;
            LordarenOracleWorker.Contexte = context;
            LordarenPostgreSqlWorker.Contexte = context;
        }

        /// <summary>Initialise et vérifie l'existence d'une mise à jour</summary>
        /// <param name="context"></param>
        private bool InitCheckForUpdates(ContexteExecution context)
        {
            // The expected package is <publication directory>/<progName>/<progName>_Update.zip,
            // e.g. for progName "GESTIPG": .../GESTIPG/GESTIPG_Update.zip.
            DirectoryInfo localDirectory = new DirectoryInfo(Path.Combine(context.PublicationDirectory, _progName));
            FileInfo localFile = new FileInfo(Path.Combine(localDirectory.FullName, _progName + "_Update.zip"));

            LordarenUpdateChecker update = new LordarenUpdateChecker(_progName, localDirectory, null, context);
            UpdateCheckerAction result = update.Check(localFile);
            // Any other checker result lets startup go on to the data layer.
            if (result == UpdateCheckerAction.Cancel || result == UpdateCheckerAction.AbortProgram)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Vérifie la connectivité à la base de données.
        /// </summary>
        private bool InitCheckDbConnectivity(ContexteExecution context)
        {
            // A logging session labelled with the start message is opened and closed at once,
            // before any check runs.
            Guid log = DataAccessSpy.BeginLogging("Début du programme", true);
            DataAccessSpy.StopLogging(log);

            // All three checks use the OldServeurSql host and port with the same 2000 argument.
            // They run in order and stop at the first failure, so the later checks are then
            // skipped.
            ServerInformation serverInformation = context.OldServeurSql;
            EdeDataChecker edeChecker = new EdeDataChecker();
            if (!edeChecker.CheckDatabase(serverInformation.ServerNameOrIp, serverInformation.ServerPort, 2000, _isRunningWithAppTesteur))
            {
                return false;
            }

            InterServicesDataChecker idChecker = new InterServicesDataChecker();
            if (!idChecker.CheckDatabase(serverInformation.ServerNameOrIp, serverInformation.ServerPort, 2000, _isRunningWithAppTesteur))
            {
                return false;
            }

            BelterexDataChecker ardChecker = new BelterexDataChecker();
            if (!ardChecker.CheckDatabase(serverInformation.ServerNameOrIp, serverInformation.ServerPort, 2000, _isRunningWithAppTesteur))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Vérifie que l'application cliente en cours est gérée par le système de sécurité.
        /// </summary>
        /// <param name="splash"></param>
        /// <returns>True si l'application est trouvée, false sinon</returns>
        private bool InitCurrentApp(IUpdateSplashScreen splash)
        {
            // The application is looked up by _progName; when it is not found, a critical message
            // is shown and false is returned.
            LordarenApplication currentApp = LordarenApplication.GetApplication(_progName);
            if (currentApp == null)
            {
                if (splash != null)
                {
                    splash.CloseSplash();
                }

                GallaTor.UI.Core.UserMessage.MessageCritical("UTILISATION IMPOSSIBLE", "L'application '{0}' n'est pas référencée dans le système de gestion des droits.", _progName);
                 
                return false;
            }
            return true;
        }

        /// <summary>Réinitialisation du cache</summary>
        /// <remarks></remarks>
        private static void InitResetCache()
        {
            Organisme.ResetDictionary();
            Comptabilite.ResetDictionaries();
        }

        /// <summary>
        /// Vérifie que l'utilisateur en cours correspond à a un profil déclaré dans le système de sécurité.
        /// </summary>
        /// <param name="splash"></param>
        /// <returns>True si l'utilisateur est valide, false sinon</returns>
        private bool InitCheckUser(IUpdateSplashScreen splash, ContexteExecution context)
        {
            // ModeTest is set before the user is built, so it is already set even when
            // authorization then fails.
            GallaTor.Config.ApplicationContext.ModeTest = _isRunningWithAppTesteur;

            try
            {
                LordarenUser currentUser;
                LordarenApplication currentApp = LordarenApplication.GetApplication(_progName);
                // Without a specific user, the user is built from the application and the context
                // alone. Otherwise the registered user given to the constructor is used.
                if (_specificUser == null)
                {
                    currentUser = new LordarenUser(currentApp, context);
                }
                else
                {
                    currentUser = new LordarenUser(currentApp, context, _specificUser);
                }

                // The user needs the Execution right on "MAIN". When refused, the user's info text
                // is logged at Niveau2 and startup stops.
                if (!currentUser.IsGranted("MAIN", GallaTor.Objets.Security.TypeAutorisation.Execution))
                {
                    if (splash != null)
                    {
                        splash.CloseSplash();
                    }

                    UserMessage.MessageCritical("UTILISATION INTERDITE", "Votre profil ne permet pas d'utiliser ce programme.");
                    MessageLogger.Logger(LogMode.Niveau2, currentUser.UserInfoText);
                    return false;
                }

                currentUser.ModeleDirectory = ModelesDirectory;
                // The principal is set for the current thread only, so later code on this thread
                // can read the user from Thread.CurrentPrincipal.
                System.Threading.Thread.CurrentPrincipal = currentUser;
            }
            catch (UserNotRegistredException exc)
            {
                if (splash != null)
                {
                    splash.CloseSplash();
                }
                UserMessage.MessageCritical("UTILISATEUR NON REFERENCE !", exc.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Vérifie que les Fonts choisies par la charte graphique sont bien installées.
        /// </summary>
        /// <param name="splash"></param>
        /// <returns>True si la fonte est trouvée, false sinon</returns>
        private static bool InitCheckFont(IUpdateSplashScreen splash)
        {
            // The method returns true whether the font was already present or has just been
            // installed. When it is missing, the splash is closed before the install runs.
            if (GallaTor.Common.WindowsFont.CheckFont("Code 128"))
            {
                return true;
            }
            if (splash != null)
            {
                splash.CloseSplash();
            }
            WindowsFont.InstallFont("Code 128", "Code 128 Normal (TrueType)", "code128.ttf");
            return true;
        }

        private static void ApplicationExit(object sender, System.EventArgs e)
        {
            MessageLogger.Logger(LogMode.Niveau4, "Arrêt du programme");
            MessageLogger.Logger(LogMode.Niveau1, "Fin du programme");

            // The handler removes itself, so the two log lines are written once per subscription.
            // A new delegate over the same static method compares equal to the one added in
            // InitApp.
            System.Windows.Forms.Application.ApplicationExit -= new System.EventHandler(ApplicationExit);
        }

        private static void UIThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            UserMessage.MessageException(e.Exception);
            // Both exception handlers show the exception and then call Application.Exit, which
            // closes the open forms and raises ApplicationExit.
            System.Windows.Forms.Application.Exit();
        }

        private static void UnhandledException(object sender, System.UnhandledExceptionEventArgs e)
        {
            UserMessage.MessageException((Exception)e.ExceptionObject);

            System.Windows.Forms.Application.Exit();
        }

        /// <summary>
        /// A null identifier returns null. For either Cheptel type, a date other than MinValue
        /// takes precedence over the holder number. With MinValue and an empty numDetenteur,
        /// Cheptel.Load(numCheptel) is used.
        /// </summary>
        private static Tiers LoadTiers(IdentifiantTiers numeroTiers, DateTime dtRech, string numDetenteur)
        {
            if (numeroTiers is null)
            {
                return null;
            }

            switch (numeroTiers.TypeTiers)
            {
                case TypeTiersEnum.Cheptel:
                case TypeTiersEnum.CheptelAncienFormat:
                    IdentifiantCheptel numCheptel = new IdentifiantCheptel(numeroTiers);
                    Tiers tiers;
                    if (dtRech != DateTime.MinValue)
                    {
                        tiers = Cheptel.Load(numCheptel, dtRech);
                    }
                    else if (!string.IsNullOrEmpty(numDetenteur))
                    {
                        tiers = Cheptel.Load(numCheptel, numDetenteur);
                    }
                    else
                    {
                        tiers = Cheptel.Load(numCheptel);
                    }
                    // When the Cheptel load finds nothing, CheptelVosgienne is tried with the same
                    // identifier.
                    tiers ??= CheptelVosgienne.Load(numCheptel);

                    return tiers;

                case TypeTiersEnum.EntrepriseBellemex:
                    return EntrepriseBellemex.LoadNumTiers(numeroTiers);
                // Any other tiers type yields null.
                default:
                    return null;
            }
        }

        /// <summary>
        /// Updates the editions catalogue commands in two databases, each in its own transaction.
        /// The second runs only when the first succeeded, and a failure in the second does not undo
        /// the first. A failure always shows a critical message, while success is reported only
        /// when bWithMessageIfSuccess is true.
        /// </summary>
        internal static void ReloadEdition(bool bWithMessageIfSuccess)
        {
            bool bSucces;

            using (EdeDataWorker db1 = EdeDataWorker.NewInstance())
            {
                ElevageEditionsCatalogue elevageCatalogues = ElevageEditionsCatalogue.NewInstance();
                bSucces = db1.ExecuteCommandsInTransaction(false, 30, true, null, elevageCatalogues.UpdateEditionsCommands);
            }

            if (bSucces)
            {
                using (InterServicesDataWorker db2 = InterServicesDataWorker.NewInstance())
                {
                    Lordaren.Facturation.Editions.Publipostages.FacturationEditionsCatalogue facturationCatalogues = Lordaren.Facturation.Editions.Publipostages.FacturationEditionsCatalogue.NewInstance();
                    // bSucces now carries the second result, so a failure here triggers the error
                    // message below.
                    bSucces = db2.ExecuteCommandsInTransaction(false, 30, true, null, facturationCatalogues.UpdateEditionsCommands);
                }
            }

            if (!bSucces)
            {
                GallaTor.UI.Core.UserMessage.MessageCritical("Mise à jour en erreur !", "La resynchronisation des publipostages internes avec la base de donnée à générée une erreur. Il y risque de désynchronisation et il faudra revoir en détail les causes de l'erreur et les corriger.");
                return;
            }

            if (bWithMessageIfSuccess)
            {
                GallaTor.UI.Core.UserMessage.MessageInformation("Mise à jour terminée.", "La resynchronisation des publipostages internes avec la base de donnée s'est terminée avec succès.");
            }
        }
    }
}
