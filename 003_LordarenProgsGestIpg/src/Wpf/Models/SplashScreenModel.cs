/*
 * Plain data holder behind the splash screen view models: its message, version text, build text
 * and whether buttons are shown.
 */
using GallaTor.DesignPatterns.Mvvm.Model;

namespace Lordaren.Progs.GestIpg.Wpf.Models
{
    public class SplashScreenModel : ModelBase, ISplashScreenModel
    {
        #region ISplashScreenModel

        public string Message { get; set; }

        public string VersionInfo { get; set; }

        public string BuildInfo { get; set; }

        public bool ShowButtons { get; set; }

        #endregion
    }
}
