namespace Lordaren.Progs.GestIpg.Wpf.Models
{
    /// <summary>
    /// Texts and state that a splash screen shows.
    /// </summary>
    public interface ISplashScreenModel
    {
        string Message { get; set; }

        string VersionInfo { get; set; }

        string BuildInfo { get; set; }

        bool ShowButtons { get; set; }
    }
}
