/*
 * Builds a generic host whose container registers the main window as a singleton, then shows that
 * window from OnStartup.
 */
using System.Windows;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Progs.GestIpg.Wpf.Views;

namespace Lordaren.Progs.GestIpg.Wpf
{
    public class Startup
    {
        private readonly IHost _Host ;

        public Startup()
        {
            _Host = Host
                .CreateDefaultBuilder()
                .ConfigureServices((context,services)=> {
                    // Singleton lifetime means every resolution from this host returns the same
                    // window.
                    services.AddSingleton<MainWindow>(service => new MainWindow() ) ;
                })
                .Build();
        }

        /// <summary>
        /// Resolves the window from the host's container and shows it; the window is created on
        /// first resolution.
        /// </summary>
        public void OnStartup(StartupEventArgs e, Window mainWindow)
        {
            mainWindow = _Host.Services.GetRequiredService<MainWindow>() ;
            mainWindow.Show() ;
        }
    }
}
