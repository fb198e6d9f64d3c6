using System.Windows.Input;

namespace Lordaren.Progs.GestIpg.Wpf.ViewModels
{
    /// <summary>
    /// What the splash screen's view binds to, served by the running view model and by the
    /// design-time sample alike.
    /// </summary>
    public interface ISplashScreenViewModel
    {
        string Message { get; }

        string VersionInfo { get; }

        string BuildInfo { get; }

        bool ShowButtons { get; set; }

        ICommand CloseCommand { get; }
    }
}
