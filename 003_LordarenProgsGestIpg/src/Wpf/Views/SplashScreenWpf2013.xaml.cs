using GallaTor.UI.Wpf.Core;

namespace Lordaren.Progs.GestIpg.Wpf.Views
{
    /// <summary>
    /// Logique d'interaction pour SplashScreenWpf2013.xaml
    /// </summary>
    public partial class SplashScreenWpf2013:BaseWindow
    {
        /// <summary>
        /// Loads the markup of this splash screen: version, build, message and close button of its view model.
        /// </summary>
        public SplashScreenWpf2013()
        {
            InitializeComponent();
        }
    }
}
