using GallaTor.UI.Wpf.Core;

namespace Lordaren.Progs.GestIpg.Wpf.Views
{
    /// <summary>
    /// Logique d'interaction pour SplashScreenWpf.xaml
    /// </summary>
    public partial class SplashScreenWpf:BaseWindow
    {
        /// <summary>
        /// InitializeComponent creates lblVersion from the XAML, so the label is null before this
        /// call.
        /// </summary>
        public SplashScreenWpf()
        {
            InitializeComponent();
        }
    }
}
