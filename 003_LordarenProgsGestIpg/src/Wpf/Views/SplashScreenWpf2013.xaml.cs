using GallaTor.UI.Wpf.Core;

namespace Lordaren.Progs.GestIpg.Wpf.Views
{
    /// <summary>
    /// Logique d'interaction pour SplashScreenWpf2013.xaml
    /// </summary>
    public partial class SplashScreenWpf2013:BaseWindow
    {
        /// <summary>
        /// Loads the markup of this splash screen, whose grid is empty in the XAML.
        /// </summary>
        public SplashScreenWpf2013()
        {
            InitializeComponent();
        }
    }
}
