using System;
using System.Windows.Forms;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;
using Lordaren.ComptaMuse.Data;
using Lordaren.ComptaMuse.Process;
using Lordaren.Facturation.Objets;
using Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers;
using Lordaren.Facturation.Winforms.Krypton.Forms.Maintenance;
using Lordaren.Elevage.Winforms.Krypton.Forms.Ipg;
using Lordaren.Elevage.Winforms.Krypton.Forms.ManifElevage;
using Lordaren.Elevage.Winforms.Krypton.Forms.Statistiques;

namespace Lordaren.Progs.GestIpg.ClientWinforms {
    public sealed partial class MenuPrincipal : GallaTor.Winforms.Krypton.Forms.BaseForm {

        private void Mnu_Fact_Maintenance_SyncMuse_CAIA_Click(object sender, EventArgs e) {
            SyncMuse(TypeComptaMuse.Caia);
        }

        /// <summary>
        /// Reloads the latest MUSE updates for the given accounting type and reports success or
        /// failure; the type name is shown in every message so the user knows which accounting
        /// system was reloaded.
        /// </summary>
        private void SyncMuse(TypeComptaMuse tyCompta) {
            MuseLoader loader = new MuseLoader();
            CursorSetHourglass();
            StatusSetInfo(FormIcons.Processing, "Rechargement des mises à jour MUSE ({0}) en cours ...", tyCompta.ToString());
            // Only the latest updates are reloaded, not the full data set; the returned flag alone
            // decides which message the user sees.
            bool reloaded = loader.ReloadFromMuse(ModeRechargementMuse.Differentiel, tyCompta);
            // The cursor is restored before the message box so the user does not wait on an
            // hourglass while reading the result.
            CursorSetDefaut();
            if (reloaded) {
                UserMessage.MessageInformation("Mise à jour terminée", "Le rechargement des dernières mises à jour faites dans MUSE ({0}) est terminé.", tyCompta.ToString());
            } else {
                UserMessage.MessageCritical("Mise à jour en erreur", "Une erreur s'est produite lors du rechargement des mises à jour faites dans MUSE ({0}).", tyCompta.ToString());
            }
            // The status line is cleared only after the user dismisses the message, so it keeps
            // showing the running task until then.
            StatusClearInfo();
        }

        private void Mnu_Fact_Maintenance_SyncTitres_Click(object sender, EventArgs e) {
            StatusSetInfo(FormIcons.Processing, "Chargement des titres .....");
            TitreMuseCollection titres = TitreMuseCollection.Load(IndicateurSynchroTitreMuse.NonSynchronise);
            // Titles flagged as never synchronised and those flagged for resynchronisation are
            // merged into one list, so both groups are processed in a single pass and counted in
            // the same total.
            titres.AddRange(TitreMuseCollection.Load(IndicateurSynchroTitreMuse.TotalNonIdentique));

            int nbMisAJour = 0;
            int nbTitres = 0;
            if (titres != null && titres.Count != 0) {
                nbTitres = titres.Count;
                StatusSetInfo(FormIcons.Processing, "Recherche et enregistrement des informations MUSE .....");
                ProgressBarInitialize(nbTitres);
                int position = 0;
                foreach (TitreMuse titre in titres) {
                    position++;
                    titre.LoadFromMuse();
                    // A title is only written back when loading from MUSE changed it; an unchanged
                    // title costs no database write and is not counted. For example, 12 loaded
                    // titles of which 3 changed give "3 ont été mis à jour sur 12".
                    if (titre.IsDirty && titre.SaveToDatabase()) {
                        nbMisAJour++;
                    }
                    ProgressBarSetValue(position);
                }
                ProgressBarReset();
                StatusClearInfo();
            }
            // The summary is shown even when no title was found, in which case it reports 0 out of
            // 0.
            UserMessage.MessageInformation("Traitement terminé", "{0} ont été mis à jour sur {1}", nbMisAJour, nbTitres);
        }

        private void Mnu_Fact_Maintenance_RecalculStatut_Click(object sender, EventArgs e) {
            // The wait cursor covers only the creation and display of the child window, not any
            // work that window does later.
            this.Cursor = Cursors.WaitCursor;
            // Opened as an MDI child of this window so it stays inside the main frame and closes
            // with it.
            FactRecalculStatut form = new FactRecalculStatut() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Maintenance_TraitementsDivers_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            DiversTraitements form = new DiversTraitements() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ActivitesEDE_LocaliserExploit_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
#if SCREEN_MAP_ELEVAGE // MapElevage: no file holds this screen yet; the entry waits for it.
            MapElevage form = new MapElevage() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
#endif
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ActivitesEDE_SuiviImpayeIpgCpb_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            // The loader shares this window's invoicing worker, so the unpaid-accounts screen
            // works with the same invoicing context as the main window.
            ElevageMajFormLoader loader = new ElevageMajFormLoader(_factureUIWorker);
            // The mode selects which unpaid accounts are followed; the dairy control menu opens
            // the same screen in another mode.
            SuiviImpayeTiers form = new SuiviImpayeTiers(loader, ModeSuiviImpayeTiers.IpgFlagPasseport) { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ActivitesEDE_StockDocCirc_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            StockDocCirc form = new StockDocCirc() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ActivitesEDE_OpCom_Vse_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            OpComVersVse form = new OpComVersVse() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ActivitesEDE_ExportEco68_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            ExportEco68 form = new ExportEco68() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Cheptels_Equarrisseur_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            ConsultEqua form = new ConsultEqua() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Cheptels_VerifCheptBellemex_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            VerifCheptelsBellemex form = new VerifCheptelsBellemex() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_CPL_SuiviImpaye_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            ElevageMajFormLoader loader = new ElevageMajFormLoader(_factureUIWorker);
            // Same screen as the livestock unpaid-accounts entry, opened in dairy control mode.
            SuiviImpayeTiers form = new SuiviImpayeTiers(loader, ModeSuiviImpayeTiers.ControleLaitier) { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_CPL_SuiviActivite_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            SuiviActiviteCL form = new SuiviActiviteCL() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_GestEvents_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            MajEvenement form = new MajEvenement() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_GestBovins_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            GestBovinInscritManif form = new GestBovinInscritManif() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_Sections_Param_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            GestSectionManif form = new GestSectionManif() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_Sections_Affectations_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            AffectationSection form = new AffectationSection() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_Extractions_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            GestExtractions form = new GestExtractions() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Concours_Panneaux_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            ImpressionPanneaux form = new ImpressionPanneaux() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Statistique_EffCategorie_ExtractEffectif_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            ExtractEffectifParCategorie form = new ExtractEffectifParCategorie() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_Statistiques_ListeElevCommune_Click(object sender, EventArgs e) {
        }

        private void Mnu_Statistique_DelaiSuiviQual_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            VisuStatsHorsDelai form = new VisuStatsHorsDelai() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void Mnu_ModeTest_FenTest_Click(object sender, EventArgs e) {
            TestForm form = new TestForm() { MdiParent = this };
            // Unlike the other screens, the test window is positioned relative to this window as
            // owner instead of its MDI parent.
            form.Show(InitialFormPosition.CenterOwner, this);
        }

        private void Mnu_ModeTest_Printing_CheckedChanged(object sender, EventArgs e) {
            // Sets printing for the whole application, not just this window, so every screen
            // opened afterwards follows this switch.
            GallaTor.Config.ApplicationContext.PrintingEnabled = Mnu_ModeTest_Printing.Checked;
            MajStatus();
        }

        private void Mnu_ModeTest_Historiser_CheckedChanged(object sender, EventArgs e) {
            // Sets history recording for the whole application, in the same way as the printing
            // switch.
            GallaTor.Config.ApplicationContext.HistorisationEnabled = Mnu_ModeTest_Historiser.Checked;
            MajStatus();
        }

        private void Mnu_ModeTest_ActiverLogSQL_CheckedChanged(object sender, EventArgs e) {
            if (Mnu_ModeTest_ActiverLogSQL.Checked) {
                // The identifier returned here is kept so the same logging session can be stopped
                // when the menu entry is unchecked.
                _dataAccessSpyUid = GallaTor.Data.DataAccessSpy.BeginLogging("ACTIVATION PAR LE MENU TEST", true);
            } else {
                // Stops the session started when the entry was checked, using the identifier
                // stored at that time.
                GallaTor.Data.DataAccessSpy.StopLogging(_dataAccessSpyUid);
            }
            // The status bar is refreshed after every toggle so it reflects the current test
            // switches.
            MajStatus();
        }

        private void Mnu_ModeTest_GcCollect_Click(object sender, EventArgs e) {
            // Forces a full garbage collection on demand, for testing memory behaviour.
            GC.Collect();
        }

        private void Mnu_Help_APropos_Click(object sender, EventArgs e) {
            Lordaren.Progs.GestIpg.Wpf.Views.SplashScreenWpf2013 splash = new Lordaren.Progs.GestIpg.Wpf.Views.SplashScreenWpf2013();
            // Needed so that keyboard input reaches this WPF window when it is hosted by a Windows
            // Forms application.
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(splash);
            // Buttons are shown here because the same splash view is opened from the help menu
            // rather than at start-up.
            Lordaren.Progs.GestIpg.Wpf.ViewModels.SplashScreenViewModel viewModel = new Lordaren.Progs.GestIpg.Wpf.ViewModels.SplashScreenViewModel() { ShowButtons = true };
            splash.DataContext = viewModel;
            // Shown modally, so the main window stays blocked until the splash is closed.
            splash.ShowDialog();
        }

        private void Mnu_Help_MachineInfo_Click(object sender, EventArgs e) {
            TestMachineInfo form = new TestMachineInfo() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
        }

        private void Mnu_Help_Correctifs_Click(object sender, EventArgs e) {
            this.Cursor = Cursors.WaitCursor;
            DiversCorrectifs form = new DiversCorrectifs() { MdiParent = this };
            form.Show(InitialFormPosition.CenterParent);
            this.Cursor = Cursors.Default;
        }

        private void LblStatut_BaseDeDonnee_Click(object sender, EventArgs e) {
            // New workers are created only to read which database and server each data area uses
            // in this session.
            Lordaren.Belterex.Data.BelterexDataWorker belterexWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance();
            Lordaren.Elevage.Data.EdeDataWorker edeWorker = Lordaren.Elevage.Data.EdeDataWorker.NewInstance();
            Lordaren.InterServices.Data.InterServicesDataWorker interWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance();

            // One line per data area, each giving the database name followed by its server.
            string message = "Liste des bases actives pour cette session :" + Environment.NewLine
                + "- Données BELTEREX : " + belterexWorker.DatabaseName + " (Serveur : " + belterexWorker.Serveur + ")" + Environment.NewLine
                + "- Données EDE : " + edeWorker.DatabaseName + " (Serveur : " + edeWorker.Serveur + ")" + Environment.NewLine
                + "- Données Interservices/Facturation : " + interWorker.DatabaseName + " (Serveur : " + interWorker.Serveur + ")";
            UserMessage.MessageInformation("Liste des bases utilisées", message);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing) {
            // Designer components are released only on an explicit dispose, not when called from a
            // finaliser.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
