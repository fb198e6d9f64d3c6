using System;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    /// <summary>
    /// Start of GestIpg. The command line (/T) asks for the test databases; site, mode and update
    /// check come from the program's settings, as does the host on which every server of the
    /// context is reached.
    /// </summary>
    internal static class Demarrage
    {
        /// <summary>Code of the application in the rights system, as GestIpgDroitUpdater names it.</summary>
        internal const string CodeApplication = "GESTIPG";

        [STAThread]
        private static void Main(string[] args)
        {
            var ligneCommande = new LigneCommande(args);
            GallaTor.Common.ServerInformation.RedirectedHost = Settings.Default.RedirectedHost;
            new Programme(CodeApplication, false, ligneCommande.ReleaseTest, Settings.Default.CheckForUpdate,
                          Settings.Default.Site, Settings.Default.Mode, null, args).Run();
        }
    }
}
