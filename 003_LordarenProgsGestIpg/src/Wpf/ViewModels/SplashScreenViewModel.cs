/*
 * Splash screen view model that fills version and build text once from the running program's info
 * and then shows progress messages. Values live in a SplashScreenModel passed to the base class;
 * properties read through to it and raise change notifications only for Message and ShowButtons.
 * Startup code drives it through SetMessage, ClearMessage and CloseSplash.
 */
using System;
using System.Threading.Tasks;
using GallaTor.DesignPatterns.Mvvm.ViewModel;
using GallaTor.Config;
using GallaTor.Extensions;
using GallaTor.Common;
using static GallaTor.Common.MessageLogger;
using Lordaren.Progs.GestIpg.Wpf.Models;
using System.Diagnostics.CodeAnalysis;

namespace Lordaren.Progs.GestIpg.Wpf.ViewModels
{
    public class SplashScreenViewModel : ClosableViewModel, ISplashScreenViewModel, IUpdateSplashScreen
    {
        #region Constructors

        [SuppressMessage("Viual", "CA1416")]
        public SplashScreenViewModel()
            : base(new SplashScreenModel())
        {
            ProgramInfo versionInfo = new ProgramInfo();
            // Produces text such as "Version 1.2.0" from the executable's semantic version.
            Model.VersionInfo = "Version {0}".ToFormatInvariant(versionInfo.ExeSemanticVersion);
            var dt = versionInfo.CompileDate;
            // Placeholder {2} comes first, so the architecture name leads and is followed by the
            // short date and long time, e.g. "(Build x64: <date> <time>)".
            Model.BuildInfo = "(Build {2}: {0} {1})".ToFormatInvariant(dt.ToShortDateString(),
                                                                       dt.ToLongTimeString(),
                                                                       versionInfo.ArchitectureName);
            Logger(LogMode.INFO, "Valeurs programme info :");
            Logger(LogMode.Debug, "Name = {0}".ToFormatInvariant(versionInfo.Name));
            Logger(LogMode.Debug, "Location = {0}".ToFormatInvariant(versionInfo.Location.FullName));
            Logger(LogMode.Debug, "CompileDate = {0}".ToFormatInvariant(versionInfo.CompileDate.ToString(System.Globalization.CultureInfo.CurrentCulture)));
            Logger(LogMode.Debug, "CompileDateUtc = {0}".ToFormatInvariant(versionInfo.CompileDateUtc.ToString(System.Globalization.CultureInfo.CurrentCulture)));
            Logger(LogMode.Debug, "ExeSementicVersion = {0}".ToFormatInvariant(versionInfo.ExeSemanticVersion));
            Logger(LogMode.Debug, "Architecture = {0}".ToFormatInvariant(versionInfo.ArchitectureName));

            Model.ShowButtons = false;
        }

        #endregion

        #region  Helpers

        /// <summary>
        /// The cast holds because the constructor always hands the base a SplashScreenModel.
        /// </summary>
        protected SplashScreenModel Model { get { return (SplashScreenModel)InnerModel; } }

        #endregion

        #region ISplashScreenViewModel

        /// <summary>
        /// Settable only through ClearMessage and SetMessage, which both go through this setter so
        /// the view is notified.
        /// </summary>
        public string Message
        {
            get { return Model.Message; }
            private set
            {
                Model.Message = value;
                RaisePropertyChanged("Message");
            }
        }

        /// <summary>
        /// No change notification: the value is set once in the constructor, before any binding
        /// reads it.
        /// </summary>
        public string VersionInfo
        {
            get { return Model.VersionInfo; }
        }

        public string BuildInfo
        {
            get { return Model.BuildInfo; }
        }

        public bool ShowButtons
        {
            get { return Model.ShowButtons; }
            set
            {
                Model.ShowButtons = value;
                RaisePropertyChanged("ShowButtons");
            }
        }

        #endregion

        #region ISplashScreen 

        public void ClearMessage()
        {
            Message = string.Empty;
            DoEvents();
        }

        public void CloseSplash()
        {
            Close();
        }

        /// <summary>
        /// A null or empty message becomes an empty string and args are ignored; otherwise args are
        /// formatted into message. When waitMilliseconds is above zero the calling thread blocks
        /// for that long; zero or a negative value returns at once.
        /// </summary>
        public void SetMessage(int waitMilliseconds, string message, params object[] args)
        {
            // Checking for empty first means formatting is never attempted on a null message.
            string newMsg = (string.IsNullOrEmpty(message)) ? string.Empty : message.ToFormat(args);
            Message = newMsg;
            DoEvents();
            if (waitMilliseconds > 0)
            {
                Task.Delay(waitMilliseconds).Wait();
            }
        }

        #endregion
    }
}
