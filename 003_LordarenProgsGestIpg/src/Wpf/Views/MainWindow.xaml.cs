using System.Windows;

namespace Lordaren.Progs.GestIpg.Wpf.Views
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow:Window
    {
        /// <summary>
        /// Loads the XAML markup, whose grid is empty.
        /// </summary>
        public MainWindow()
        {
            InitializeComponent();
        }
    }
}
