using System.Windows.Input;
using Lordaren.Progs.GestIpg.Wpf.Models;
using Lordaren.Progs.GestIpg.Wpf.ViewModels;

namespace Lordaren.Progs.GestIpg.Wpf.Views.DesignVM
{
    /// <summary>
    /// Design-time view model giving the splash view fixed sample text and visible buttons, so the
    /// layout can be previewed without the runtime code. Its setters write straight to the model
    /// without change notification, and it supplies no close command.
    /// </summary>
    internal class SampleSplashScreenVM:ISplashScreenViewModel
    {
        private readonly SplashScreenModel _model;

        public SampleSplashScreenVM()
        {
            _model = new SplashScreenModel
            {
                Message = "Chargement ...",
                VersionInfo = "Version 1.12.8-Beta2",
                BuildInfo = "(Build : 17/12/2018 14:55:10)",
                ShowButtons = true
            };
        }

        public string Message
        {
            get { return _model.Message; }
            set { _model.Message = value; }
        }

        public string VersionInfo
        {
            get { return _model.VersionInfo; }
        }

        public string BuildInfo
        {
            get { return _model.BuildInfo; }
        }

        public bool ShowButtons
        {
            get { return _model.ShowButtons; }
            set { _model.ShowButtons = value; }
        }

        /// <summary>
        /// Null leaves a bound close button with no command at design time.
        /// </summary>
        public ICommand CloseCommand => null;
    }
}
