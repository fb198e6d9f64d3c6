/*
 * Backs a tabbed form of separate tools, each driven by button or selector events. One page chains
 * selector controls together: zone to department, organisme to department, and tiers to holder.
 * Others run SQL against a MUSE connection, synchronise or reload MUSE titles, sort a fixed list
 * of tiers identifiers, and rebuild rows of ref.NUM_ENTITE_POSSIBLE. The last pages search CL
 * activity and recalculate or open a cotisation and its CVO summaries. The constructor must fill
 * the combos and selectors before the chained handlers and the connection-mode display are synced,
 * because those read the combos and selectors.
 */
#pragma warning disable CA1506 // Avoid excessive class coupling
#pragma warning disable CA1502 // Avoid excessive complexity
#pragma warning disable S1135 // Sonar FixMe

using Lordaren.ComptaMuse.Data;
using Lordaren.ComptaMuse.Process;
using Lordaren.Core.UI;
using Lordaren.Elevage.Data;
using Lordaren.Elevage.Objets.Belterex;
using Lordaren.Elevage.Objets.ControlePerfLait;
using Lordaren.Facturation.Objets;
using Lordaren.Facturation.Process.Export;
using Lordaren.Facturation.UIWorkers;
using Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers;
using GallaTor.Config;
using GallaTor.Extensions;
using GallaTor.Objets.Core;
using GallaTor.Objets.References;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;
using GallaTor.Winforms.Krypton.Forms;
using Lordaren.InterServices.Objets;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GallaTor.UI.Specialized;
using Microsoft.Data.SqlClient;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{

    internal partial class TestForm : BaseForm
    {
        /// <summary>
        /// Readonly, so it can be set only in the constructor. It is true only while
        /// InitUserControlTests runs and false once construction ends. The change handlers read it
        /// to clear their dependent control instead of loading it.
        /// </summary>
        private readonly bool _isLoading;

        public TestForm()
        {
            InitializeComponent();

            // The checkbox is disabled in the designer, so it only displays what the organisme
            // selector reports about design mode.
            ckIsDesingMode.Checked = ctlOrganisme.IsDesignMode;

            BoxRechargementMuse.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent;
            BoxSynchroMuse.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent;
            BoxDiversMuse.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent;
            // Must run before MajAfficheCnxMuse and before any handler that casts
            // CmbExistingCnx.SelectedValue, because it gives both MUSE combos their items and
            // their selected value.
            LoadMuseCombos();
            txtMuseSql.Text = "SELECT * FROM <schema>.MS_ENL WHERE COETAB='00001' and COCOMP='BU' and TYLIQU='OR' and EXERCI='2010' and JOLIQU='IF' and NULIQU='4633'";
            lblDateResult.Text = string.Empty;
            txtBellemexSql.Text = "SELECT count(entcodeid_) FROM public.enterprise;";
            txtBellemexNbEnr.Text = "0";

            cmbDepartement.InitializeFromZone(Departement.Quarelia);
            // Each item keeps the Secteur itself as its model, which ChercheAgentPeriode and
            // ChercheAgentAnnee cast back from SelectedModel. Both sector combos are initialised
            // from this same collection.
            var lstSecteur = new StringComboItemCollection();
            foreach (var secteur in SecteurCollection.Load())
            {
                lstSecteur.Add(secteur.NumeroSecteur, secteur.NomControleurComplet, secteur);
            }

            cmbSecteur1.Initialize(lstSecteur);
            cmbSecteur2.Initialize(lstSecteur);

            ctlAnnee.FillAnnees(2008);

            // "BC" is the only piece type offered, and it is the only kind BtnForceRecalculPiece
            // handles.
            var lstTypeBord = new StringComboItemCollection
            {
                { "BC", "Bordereau de cotisation" }
            };
            cmbTypePiece.Initialize(lstTypeBord);

            // Any DepartementChanged that ctlZone raises during this call reaches
            // CtlZone_DepartementChanged while the flag is true, so ctlDept1 is only cleared.
            _isLoading = true;
            InitUserControlTests();
            _isLoading = false;

            // Runs the organisme handler by hand, now that the flag is false, so ctlDept2 matches
            // the organisme already shown in the selector.
            CtlOrganisme_OrganismeChanged(this, EventArgs.Empty);

            // Shows or hides the manual connection panel to match the radio button that is checked
            // by default.
            MajAfficheCnxMuse();
        }

        private void InitUserControlTests()
        {
            ctlZone.InitializeRegions();
            lblDtDetenteur.Value = DateTime.Now;
        }

        /// <summary>
        /// Relies on IdentifiantBovin.Equals, so the result depends on how that type compares its
        /// country and number parts.
        /// </summary>
        private void BtnCompare_Click(object sender, EventArgs e)
        {
            txtResult.Text = ctlBov1.Bovin.Equals(ctlBov2.Bovin)
                             ? "EGAL"
                             : "DIFFERENT";
        }

        private void BtnVoirPeriode_Click(object sender, EventArgs e)
        {
            _ = UserMessage.MessageInformation("Période sélectionnée :", "La période sélectionnée est '{0}'.", ctlPeriode.Periode);
        }

        private void BtnDept1_Click(object sender, EventArgs e)
        {
            _ = UserMessage.MessageInformation("Département sélectionné :", "Le département sélectionné est '{0}'.", ctlDept1.Departement);
        }

        private void BtnDept2_Click(object sender, EventArgs e)
        {
            _ = UserMessage.MessageInformation("Département sélectionné :", "Le département sélectionné est '{0}'.", ctlDept2.Departement);
        }

        private void BtnDetenteur1_Click(object sender, EventArgs e)
        {
            // The null-conditional passes null to the message when no holder is selected, instead
            // of throwing.
            _ = UserMessage.MessageInformation("Détenteur sélectionné :", "Le détenteur sélectionné est '{0}'.", ctlDetenteur1.SelectedTiers?.TiersUniqueId);
        }

        /// <summary>
        /// Keeps ctlDept1 limited to the departments of the chosen zone. The Aucun value, or a
        /// change raised during construction, empties it instead.
        /// </summary>
        private void CtlZone_DepartementChanged(object sender, EventArgs e)
        {
            if (_isLoading || ctlZone.Departement == Departement.Aucun)
            {
                ctlDept1.Clear();
                return;
            }

            try
            {
                ctlDept1.InitializeFromZone(ctlZone.Departement);
            }
            catch (ArgumentException ex)
            {
                // Only ArgumentException is caught and shown. Any other exception from
                // InitializeFromZone leaves the handler.
                _ = UserMessage.MessageException(ex);
            }
        }

        /// <summary>
        /// Same pattern as the zone handler, but ctlDept2 is filled from the organisme. A null
        /// organisme clears it.
        /// </summary>
        private void CtlOrganisme_OrganismeChanged(object sender, EventArgs e)
        {
            if (_isLoading || ctlOrganisme.Organisme is null)
            {
                ctlDept2.Clear();
                return;
            }

            try
            {
                ctlDept2.InitializeFromOrganisme(ctlOrganisme.Organisme);
            }
            catch (ArgumentException ex)
            {
                _ = UserMessage.MessageException(ex);
            }
        }

        /// <summary>
        /// Passes the loaded tiers to the holder selector as its base tiers. During construction,
        /// or when the selector holds no tiers, the base is reset to null.
        /// </summary>
        private void CtlTiers1_TiersLoaded(object sender, Lordaren.Winforms.Krypton.Controls.TiersEventArgs e)
        {
            if (_isLoading || ctlTiers1.Tiers is null)
            {
                ctlDetenteur1.BaseTiers = null;
                return;
            }

            try
            {
                ctlDetenteur1.BaseTiers = ctlTiers1.Tiers;
            }
            catch (ArgumentException ex)
            {
                _ = UserMessage.MessageException(ex);
            }
        }

        /// <summary>
        /// Erasing the tiers always drops the holder selector's base, whatever the loading state.
        /// </summary>
        private void CtlTiers1_TiersErased(object sender, Lordaren.Winforms.Krypton.Controls.TiersEventArgs e)
        {
            ctlDetenteur1.BaseTiers = null;
        }

        private void BtnSelectDetenteurFromDate_Click(object sender, EventArgs e)
        {
            // Asks the holder selector to pick the holder active on the chosen date, which the
            // constructor set to now.
            ctlDetenteur1.SelectDetenteurActif(lblDtDetenteur.Value);
        }

        private void BtnConvertOracleDate_Click(object sender, EventArgs e)
        {
            try
            {
                // The decimal is truncated to int before conversion. A value outside the int range
                // throws OverflowException, which the catch below turns into the error text just
                // like a failed conversion.
                lblDateResult.Text = ((int)txtDateOracle.Value).ToOracleDate(false).ToShortDateString();
            }
            catch (Exception ex)
            {
                _ = UserMessage.MessageException(ex);
                lblDateResult.Text = "## ERROR ##";
            }
        }

        private void BtnExecuteCommand_Click(object sender, EventArgs e)
        {
            // GiveDBWorker chooses the preconfigured or the manual connection, depending on which
            // radio button is checked.
            ComptaMuseDataWorker db = GiveDBWorker();

            if (db is null)
            {
                _ = UserMessage.MessageWarning("Erreur de sélection de la source de données", "La connexion à la base de donnée n'a pas pû être intialisée correctement.");
                return;
            }

            // The query text runs as-is with CommandType.Text, and the grid generates its columns
            // from whatever columns come back.
            var dtSource = db.GetDataTable(null, CommandType.Text, txtMuseSql.Text);
            dgwSqlMuse.AutoGenerateColumns = true;
            dgwSqlMuse.DataSource = dtSource;

            db.Dispose();
        }

        /// <summary>
        /// In preconfigured mode the unboxing cast needs the combo to hold a TypeComptaMuse value,
        /// as LoadMuseCombos sets. In manual mode the six text boxes are passed in the order
        /// server, service, user, password, database, schema.
        /// </summary>
        private ComptaMuseDataWorker GiveDBWorker()
        {
            if (RadExistingCnx.Checked)
            {
                var typeCompta = (TypeComptaMuse)CmbExistingCnx.SelectedValue;
                return ComptaMuseDataWorker.NewInstance(typeCompta);
            }
            else
            {
                return ComptaMuseDataWorker.NewInstance(TxtServeur.Text, TxtService.Text, TxtUserId.Text, TxtPassword.Text, TxtDatabaseName.Text, TxtSchema.Text);
            }
        }

        private void BtnSynchroniserTitres_Click(object sender, EventArgs e)
        {
            StatusSetInfo(FormIcons.Processing, "Chargement des titres .....");

            // Titles never synchronised and titles whose totals differ are merged into one list,
            // so both groups get one pass and share one progress bar.
            TitreMuseCollection lsttitres = TitreMuseCollection.Load(IndicateurSynchroTitreMuse.NonSynchronise);
            lsttitres.AddRange(TitreMuseCollection.Load(IndicateurSynchroTitreMuse.TotalNonIdentique));

            int nbSaveOk = 0;
            int nbTotal = 0;

            if (lsttitres is not null && lsttitres.Count > 0)
            {
                nbTotal = lsttitres.Count;

                StatusSetInfo(FormIcons.Processing, "Recherche et enregistrement des informations MUSE .....");

                ProgressBarInitialize(nbTotal);

                int step = 0;
                foreach (TitreMuse titre in lsttitres)
                {
                    step++;

                    // Refreshes each title from MUSE. Only titles that the refresh made dirty and
                    // that then save with success are counted. For example, 10 titles with 3
                    // changed and saved give "3 ... sur 10".
                    titre.LoadFromMuse();

                    if (titre.IsDirty && titre.SaveToDatabase())
                    {
                        nbSaveOk++;
                    }

                    // The step counter advances for every title, saved or not, so the bar always
                    // reaches the total set at initialisation.
                    ProgressBarSetValue(step);
                }

                ProgressBarReset();
                StatusClearInfo();
            }

            _ = UserMessage.MessageInformation("Traitement terminé", "{0} ont été mis à jour sur {1}", nbSaveOk, nbTotal);
        }

        /// <summary>
        /// Gives each synchronised title the tiers of its first MUSE reste when they differ, and
        /// saves the titles changed.
        /// </summary>
        private void Btn_SynchroTiersTitres_Click(object sender, EventArgs e)
        {
            StatusSetInfo(FormIcons.Processing, "Synchronisation des tiers des titres .....");

            // The fallback to an empty collection keeps the loop and titres.Count working when
            // Load returns null.
            TitreMuseCollection titres = TitreMuseCollection.Load(IndicateurSynchroTitreMuse.SynchroOk) ?? TitreMuseCollection.NewInstance();
            int nbSaveOk = 0;
            foreach (TitreMuse titre in titres)
            {
                // Titles with no reste are skipped. They are still counted in the total shown at
                // the end.
                ResteMuse reste = titre.Restes?.FirstOrDefault();
                if (reste is null)
                {
                    continue;
                }

                titre.MajTiersFromReste(reste);
                if (titre.IsDirty && titre.SaveToDatabase())
                {
                    nbSaveOk++;
                }
            }

            StatusClearInfo();
            _ = UserMessage.MessageInformation("Traitement terminé", "{0} ont été mis à jour sur {1}", nbSaveOk, titres.Count);
        }

        private void Btn_Reload_Muse_Click(object sender, EventArgs e)
        {
            var loader = new MuseLoader();

            // The target is taken from the connection combo of the SQL page. A NonDefini value
            // returns with no message and no reload.
            var typeCompta = (TypeComptaMuse)CmbExistingCnx.SelectedValue;

            if (typeCompta == TypeComptaMuse.NonDefini)
            {
                return;
            }

            if (!loader.ReloadFromMuse(ModeRechargementMuse.Complet, typeCompta))
            {
                _ = UserMessage.MessageCritical("Import en erreur", "Une erreur s'est produite lors de l'import");
                return;
            }

            _ = UserMessage.MessageInformation("Import terminé", "Import terminé");
        }

        private void BtnRechargementMuseTotal_Click(object sender, EventArgs e)
        {
            var loader = new MuseLoader();

            // Because && short-circuits, the reload runs only after a Yes. The error message
            // appears only when that reload returns false; every other path reaches the completion
            // message.
            if (UserMessage.MessageQuestion(MessageQuestionType.OuiNon, "Charger CAIA ?", "Voulez-vous recharger les éléments de la comptabilité <CAIA> ?") == UserMessageResponse.Yes
                && !loader.ReloadFromMuse(ModeRechargementMuse.Complet, TypeComptaMuse.Caia))
            {
                _ = UserMessage.MessageCritical("Import en erreur", "Une erreur s'est produite lors de l'import");
                return;
            }

            _ = UserMessage.MessageInformation("Import terminé", "Import terminé");
        }

        private void BtnGenMsTiersRazRemise_Click(object sender, EventArgs e)
        {
            // The comptabilité comes from the connection combo of the SQL page, not from
            // CmbMuseToUse.
            var typeCompta = (TypeComptaMuse)CmbExistingCnx.SelectedValue;
            var compta = Comptabilite.GetComptabilite(typeCompta);
            var exporter = new ExportMuse(compta);

            CursorSetHourglass();

            // The desktop becomes the dialog's starting folder only if it exists. Otherwise the
            // dialog keeps its own default path.
            DirectoryInfo folder = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));

            if (!Directory.Exists(folder.FullName))
            {
                folder = null;
            }

            StatusSetInfo(FormIcons.Ouvrir, "Sélection du répertoire de destination des fichiers d'export MUSE ...");

            dial_Folder.Description = "Sélectionner le répertoire d'extraction des fichiers MUSE";

            if(folder is not null)
            {
                dial_Folder.SelectedPath = folder.FullName;
            }

            // The export runs only when the dialog is confirmed with a non-empty path. Cancelling
            // still reaches the status and cursor reset below.
            if (dial_Folder.ShowDialog() == DialogResult.OK && !string.IsNullOrEmpty(dial_Folder.SelectedPath))
            {
                StatusSetInfo(FormIcons.Disquette, "Création des fichiers d'export MUSE ...");

                // In test mode the tiers file is written unsorted. Otherwise it is sorted by tiers
                // number.
                FileInfo fi = GallaTor.Config.ApplicationContext.ModeTest ? exporter.ExporterInterfaceTiers(dial_Folder.SelectedPath, ModeTriExport.Aucun) : exporter.ExporterInterfaceTiers(dial_Folder.SelectedPath, ModeTriExport.ParNumeroTiers);
            }

            ResetAllStatusInfo();
            CursorSetDefaut();
        }

        /// <summary>
        /// Builds a new list on every call. It holds 25 identifiers of two tiers types, and three
        /// of them appear twice (LU14524, E000024888, FR67065071), so the sort pages also show how
        /// equal keys are ordered.
        /// </summary>
        private static List<IdentifiantTiers> LoadIdentifiantTiersForTest()
        {
            var lstAvecDetenteur = new List<IdentifiantTiers>
            {
                new("FR67499001", TypeTiersEnum.Cheptel),
                new("FR68900001", TypeTiersEnum.Cheptel),
                new("FR67065071", TypeTiersEnum.Cheptel),
                new("LU65475", TypeTiersEnum.Cheptel),
                new("FR71450142", TypeTiersEnum.Cheptel),
                new("FR67065070", TypeTiersEnum.Cheptel),
                new("FR67001001", TypeTiersEnum.Cheptel),
                new("E000024888", TypeTiersEnum.EntrepriseBellemex),
                new("DE185421542145", TypeTiersEnum.Cheptel),
                new("DE685241542145",TypeTiersEnum.Cheptel),
                new("LU42145", TypeTiersEnum.Cheptel),
                new("LU14524", TypeTiersEnum.Cheptel),
                new("E000000008", TypeTiersEnum.EntrepriseBellemex),
                new("E000015808", TypeTiersEnum.EntrepriseBellemex),
                new("E000000888", TypeTiersEnum.EntrepriseBellemex),
                new("FR67065001", TypeTiersEnum.Cheptel),
                new("E000012000", TypeTiersEnum.EntrepriseBellemex),
                new("LU14524", TypeTiersEnum.Cheptel),
                new("E000011111", TypeTiersEnum.EntrepriseBellemex),
                new("FR03852024", TypeTiersEnum.Cheptel),
                new("E000024888", TypeTiersEnum.EntrepriseBellemex),
                new("FR67065071", TypeTiersEnum.Cheptel),
                new("E000005421", TypeTiersEnum.EntrepriseBellemex),
                new("E000000088", TypeTiersEnum.EntrepriseBellemex),
                new("DE481024451142", TypeTiersEnum.Cheptel)
            };
            return lstAvecDetenteur;
        }

        private void BtnSortAsc_Click(object sender, EventArgs e)
        {
            var lstAvecDetenteur = LoadIdentifiantTiersForTest();

            // Sorting by the element itself uses IdentifiantTiers's own comparison. OrderBy is
            // stable, so duplicates keep their list order, and the sort only runs when the loop
            // below enumerates it.
            var lstTriee = lstAvecDetenteur.OrderBy(elt => elt);

            // Cleared first, so clicking again replaces the listing instead of appending to it.
            lboTriTiers.Items.Clear();

            foreach (var elt in lstTriee)
            {
                lboTriTiers.Items.Add(elt.ToString());
            }
        }

        private void BtnSortDesc_Click(object sender, EventArgs e)
        {
            var lstAvecDetenteur = LoadIdentifiantTiersForTest();

            // Same comparison in reverse. The stable sort keeps duplicates in their original
            // relative order.
            var lstTriee = lstAvecDetenteur.OrderByDescending(elt => elt);

            lboTriTiers.Items.Clear();

            foreach (var elt in lstTriee)
            {
                lboTriTiers.Items.Add(elt.ToString());
            }
        }

        private void BtnRecreerTable_Click(object sender, EventArgs e)
        {
            // Only an explicit No stops here; closing the question any other way goes on to drop
            // the table.
            if (UserMessage.MessageQuestion(MessageQuestionType.OuiNon, "ATTENTION", "Vous êtes sur le point de récrer la table 'ref.NUM_ENTITE_POSSIBLE'. Voulez-vous continuer ?") == UserMessageResponse.No)
            {
                return;
            }

            using (var db = EdeDataWorker.NewInstance())
            {
                // The table must be dropped before CREATE TABLE, and the indexes can only be
                // created after it. The primary key is (CpEntite, Entite), so an entity code is
                // unique per country prefix across all departments and species.
                _ = db.ExecuteNonQuery(CommandType.Text, "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'ref.NUM_ENTITE_POSSIBLE') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) DROP TABLE ref.NUM_ENTITE_POSSIBLE");
                _ = db.ExecuteNonQuery(CommandType.Text, "CREATE TABLE [ref].[NUM_ENTITE_POSSIBLE] ([Departement] char(2) COLLATE French_CI_AS NOT NULL, [CpEntite] char(2) COLLATE French_CI_AS NOT NULL, [Entite] varchar(12) COLLATE French_CI_AS NOT NULL, [Espece] char(1) COLLATE French_CI_AS NOT NULL, [Lisibilite] bit NOT NULL CONSTRAINT [NUM_ENTITE_POSSIBLE_pk] PRIMARY KEY CLUSTERED ([CpEntite], [Entite])) ON [EDE]");
                _ = db.ExecuteNonQuery(CommandType.Text, "CREATE NONCLUSTERED INDEX [NUM_ENTITE_POSSIBLE_idx] ON [ref].[NUM_ENTITE_POSSIBLE] ([Departement]) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [INDEX]");
                _ = db.ExecuteNonQuery(CommandType.Text, "CREATE NONCLUSTERED INDEX [NUM_ENTITE_POSSIBLE_idx2] ON [ref].[NUM_ENTITE_POSSIBLE] ([Espece]) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [INDEX]");
                _ = db.ExecuteNonQuery(CommandType.Text, "CREATE NONCLUSTERED INDEX [NUM_ENTITE_POSSIBLE_idx3] ON [ref].[NUM_ENTITE_POSSIBLE] ([Lisibilite]) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [INDEX]");
            }

            _ = UserMessage.MessageInformation("Opération terminée", "La table 'ref.NUM_ENTITE_POSSIBLE' a été recréée.");
        }

        private void BtnMajPorc_Click(object sender, EventArgs e)
        {
            var dept = cmbDepartement.Departement;
            string dpt;

            // Only the two departments mapped here have a code. Any other choice, including none,
            // stops with an error before the table is touched.
            if (dept == Departement.DalteRio)
            {
                dpt = "67";
            }
            else if (dept == Departement.HautRhin)
            {
                dpt = "68";
            }
            else
            {
                _ = UserMessage.MessageCritical("ERREUR", "Veuillez choisir un département.");
                return;
            }

            int nbAjoute = 0;
            EdeDataWorker db;

            db = EdeDataWorker.NewInstance();

            try
            {
                // Removes every pig entity of this department before the full set is inserted
                // again, so running it twice does not hit the primary key.
                _ = db.ExecuteNonQuery(CommandType.Text, "DELETE FROM ref.NUM_ENTITE_POSSIBLE WHERE Departement='{0}' AND Espece='P';".ToFormat(dpt));

                // The (char) casts make i1 and i2 the letters A to Z. i3 covers the digits 0 to 9
                // and then jumps to A to Z. That gives 26 × 26 × 36 = 24,336 inserts, each a
                // separate statement on the same worker.
                for (int i1 = 65; i1 <= 90; i1++)
                {
                    for (int i2 = 65; i2 <= 90; i2++)
                    {
                        for (int i3 = 48; i3 <= 90; i3++)
                        {
                            // Jumps over the codes that lie between '9' and 'A', so the third
                            // character is only ever a digit or a capital letter.
                            if (i3 == 58)
                            {
                                i3 = 65;
                            }

                            // A code is marked not readable ("0") when any of its characters is I,
                            // J, U or V, or when its third character is a digit. For example, with
                            // department 67, ABC gives 67ABC with "1", and AB5 gives 67AB5 with
                            // "0".
                            string lisible = i1 == 73 | i1 == 74 | i1 == 85 | i1 == 86 | i2 == 73 | i2 == 74 | i2 == 85 | i2 == 86 | i3 == 73 | i3 == 74 | i3 == 85 | i3 == 86 | i3 < 65 ? "0" : "1";

                            _ = db.ExecuteNonQuery(
                                                   CommandType.Text, "INSERT INTO ref.NUM_ENTITE_POSSIBLE (Departement, CpEntite, Entite, Espece, Lisibilite) VALUES " + "('{0}', 'FR','{0}{1}{2}{3}','P',{4})".ToFormatInvariant(dpt, (char)i1, (char)i2, (char)i3, lisible)
                                                  );

                            nbAjoute++;
                        }
                    }
                }
            }
            finally
            {
                // The finally disposes the worker even when an insert throws, but the rows already
                // inserted stay in place.
                db?.Dispose();
            }

            _ = UserMessage.MessageInformation("Opération terminée", "La table 'ref.NUM_ENTITE_POSSIBLE' a mise à jour par la recréation de {0} entités porcines.".ToFormatInvariant(nbAjoute));
        }

        private void BtnMajVolaille_Click(object sender, EventArgs e)
        {
            Departement dept = cmbDepartement.Departement;
            string dpt;

            if (dept == Departement.DalteRio)
            {
                dpt = "67";
            }
            else if (dept == Departement.HautRhin)
            {
                dpt = "68";
            }
            else
            {
                _ = UserMessage.MessageCritical("ERREUR", "Veuillez choisir un département.");
                return;
            }

            string sequence = txtSequenceVolaille.Text;

            // The null or empty check runs before Trim, so the length test below applies to the
            // trimmed text. The designer already limits the box to 2 upper-case characters.
            if (string.IsNullOrEmpty(sequence))
            {
                _ = UserMessage.MessageCritical("ERREUR", "Veuillez noter une séquence.");
                return;
            }

            sequence = sequence.Trim();

            if (sequence.Length != 2)
            {
                _ = UserMessage.MessageCritical("ERREUR", "Veuillez noter une séquence de 2 lettres.");
                return;
            }

            int nbAjoute = 0;
            EdeDataWorker db;
            db = EdeDataWorker.NewInstance();

            try
            {
                // The delete matches on the sequence prefix and species only, so V entities with
                // that prefix are removed whatever their department.
                _ = db.ExecuteNonQuery(CommandType.Text, "DELETE FROM ref.NUM_ENTITE_POSSIBLE WHERE Entite like @Sequence + '%' AND Espece='V';", new[] { new SqlParameter("@Sequence", sequence) });

                // Appends each letter A to Z to the two-letter sequence. For example, "AB" gives
                // ABA through ABZ: 26 rows, all marked readable.
                for (int i3 = 65; i3 <= 90; i3++)
                {
                    _ = db.ExecuteNonQuery(CommandType.Text, "INSERT INTO ref.NUM_ENTITE_POSSIBLE (Departement, CpEntite, Entite, Espece, Lisibilite) VALUES " + "('{0}', 'FR',@Entite,'V',1)".ToFormatInvariant(dpt), new[] { new SqlParameter("@Entite", sequence + (char)i3) });

                    nbAjoute++;
                }
            }
            finally
            {
                db?.Dispose();
            }

            _ = UserMessage.MessageInformation("Opération terminée", "La table 'ref.NUM_ENTITE_POSSIBLE' a mise à jour par la recréation de {0} entités volailles.".ToFormatInvariant(nbAjoute));
        }

        private void BtnExecuteSqlBellemex_Click(object sender, EventArgs e)
        {
        }

        private void BtnSyncDataBellemex_Click(object sender, EventArgs e)
        {
        }

        private void BtnRechercherActivite_Click(object sender, EventArgs e)
        {
            // The button is disabled while the search runs and enabled again once the bindings are
            // reset.
            btnRechercherActivite.Enabled = false;

            dGridActiviteCL.AutoGenerateColumns = true;

            // Each checked mode runs its own search into the same binding source.
            if (rdAgentPeriode.Checked)
            {
                ChercheAgentPeriode();
            }

            if (rdAgentAnnee.Checked)
            {
                ChercheAgentAnnee();
            }

            // Passing true signals a metadata change. The data source can switch between a list of
            // activities and a single annual summary object, so the columns must be regenerated.
            dBindActiviteCL.ResetBindings(true);

            btnRechercherActivite.Enabled = true;
        }

        private void ChercheAgentPeriode()
        {
            // The cast reads back the Secteur stored as the item's model in the constructor.
            var secteur = (Secteur)cmbSecteur1.SelectedModel;
            var lst = ActiviteCLCollection.Load(secteur, txtDtDebActiviteCL.Value, txtDtFinActiviteCL.Value);

            dBindActiviteCL.DataSource = lst;
            txtNbEnrActiviteCL.Text = lst.Count.ToString(System.Globalization.CultureInfo.CurrentCulture);
        }

        private void ChercheAgentAnnee()
        {
            Annee annee = ctlAnnee.Annee;
            var secteur = (Secteur)cmbSecteur2.SelectedModel;
            // One annual summary object is filled from the database and bound on its own, so the
            // row count shown is always 1.
            var bilan = new BilanAnnuelActiviteCL(secteur, annee, false);
            bilan.FillFromDatabase();

            dBindActiviteCL.DataSource = bilan;
            txtNbEnrActiviteCL.Text = "1";
        }

        /// <summary>
        /// An id of 0 means no id was entered and returns null with no message. An unknown id shows
        /// an error and also returns null, so callers only need the null check.
        /// </summary>
        private Cotisation LoadCotisation()
        {
            int numId = (int)lblNumIdCotisation.Value;

            if (numId == 0)
            {
                return null;
            }

            Cotisation cot = Cotisation.Load(numId);

            if (cot is null)
            {
                _ = UserMessage.MessageCritical("Impossible de charger la cotisation demandée !", "La cotisation n°{0} n'existe pas.", numId);
                return null;
            }

            return cot;
        }

        private void Btn_RecalculCVO_Click(object sender, EventArgs e)
        {
            var cot = LoadCotisation();

            if (cot is null)
            {
                return;
            }

            dGrid_CVO.AutoGenerateColumns = true;

            // Both CVO buttons stay disabled while the totals are recalculated and the grid is
            // rebuilt.
            btn_RecalculCVO.Enabled = false;
            btn_CvoViewCotisation.Enabled = false;

            // The totals are recalculated first so that the summary marked as modified below
            // reflects them.
            cot.RecalculTotaux();

            // BilanCvo is never null: a contribution without a stored CVO summary gets a new one.
            cot.BilanCvo.ForceModified();

            // Collects the cotisation's own CVO summary and, when present, its invoice's, so the
            // grid shows one or two rows.
            var lstCvo = new List<BaseBilanCvo>();

            if (cot.BilanCvo is not null)
            {
                lstCvo.Add(cot.BilanCvo);
            }

            if (cot.Facture.BilanCvo is not null)
            {
                lstCvo.Add(cot.Facture.BilanCvo);
            }

            dBindCVO.DataSource = lstCvo;
            dBindCVO.ResetBindings(true);

            lblTxtNbEnrCvo.Text = lstCvo.Count.ToString(System.Globalization.CultureInfo.CurrentCulture);

            btn_RecalculCVO.Enabled = true;
            btn_CvoViewCotisation.Enabled = true;
        }

        private void Btn_CvoViewCotisation_Click(object sender, EventArgs e)
        {
            var cot = LoadCotisation();

            if (cot is null)
            {
                return;
            }

            // Maps each of four organisme codes to its own cheque-return letter type. The detail
            // dictionary below maps the same organismes to their title-detail types.
            LordarenPublipostageDictionary pubRenvoi = new LordarenPublipostageDictionary
            {
                { Organisme.GetOrganisme("EDE67"), typeof(Lordaren.Facturation.Editions.Publipostages.DalteRio.LettreRenvoiCheque) },
                { Organisme.GetOrganisme("CRAEL"), typeof(Lordaren.Facturation.Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia) },
                { Organisme.GetOrganisme("CARAE"), typeof(Lordaren.Facturation.Editions.Publipostages.FenbeLor.LettreRenvoiChequeFenbeLor) },
                { Organisme.GetOrganisme("CAIAE"), typeof(Lordaren.Facturation.Editions.Publipostages.GaldeNia.LettreRenvoiChequeGaldeNia) }
            };

            LordarenPublipostageDictionary pubDetail = new LordarenPublipostageDictionary
            {
                { Organisme.GetOrganisme("EDE67"), typeof(Lordaren.Facturation.Editions.Publipostages.DalteRio.DetailTitre) },
                { Organisme.GetOrganisme("CRAEL"), typeof(Lordaren.Facturation.Editions.Publipostages.Quarelia.DetailTitre) },
                { Organisme.GetOrganisme("CARAE"), typeof(Lordaren.Facturation.Editions.Publipostages.FenbeLor.DetailTitre) },
                { Organisme.GetOrganisme("CAIAE"), typeof(Lordaren.Facturation.Editions.Publipostages.GaldeNia.DetailTitre) }
            };

            // The edition worker receives both dictionaries, and the form loader uses it to build
            // the update form for this cotisation.
            var edit = new EditionFactureUIWorker(pubRenvoi, pubDetail);
            var loaderFormSmt = new ElevageMajFormLoader(edit);

            // The form is shown modally, centred on this form, and disposed when the using block
            // ends.
            using (IMajCotisationForm frmMajSmt = loaderFormSmt.NewMajCotisationForm(cot))
            {
                frmMajSmt.ShowDialog(InitialFormPosition.CenterParent, this);
            }

        }

        private void BtnForceRecalculPiece_Click(object sender, EventArgs e)
        {
            // Only "BC" is handled, matching the single item the constructor puts in the combo.
            // Any other value reaches the final else.
            var kind = cmbTypePiece.SelectedValue.ToString() ?? "";

            if (kind == "BC")
            {
                // The decimal id is truncated to int before the bordereau is loaded.
                var bord = Bordereau.Load((int)txtNumIdPiece.Value);
                if (bord is null)
                {
                    _ = UserMessage.MessageCritical("Bordereau inexistant", "Le bordereau n°{0} n'a pas été trouvé.", txtNumIdPiece.Value);
                    return;
                }

                // Totals are recalculated with true before saving. A failed save is reported and
                // ends the handler before the success message.
                bord.CalculerTotaux(true);

                if (!bord.SaveToDatabase())
                {
                    _ = UserMessage.MessageCritical("Erreur de sauvegarde", "Le bordereau n°{0} n'a pas pu être sauvegarder.", txtNumIdPiece.Value);
                    return;
                }

                _ = UserMessage.MessageInformation("Traitement terminé", "Le bordereau n°{0} a été traité correctement.", txtNumIdPiece.Value);
            }
            else
            {
                _ = UserMessage.MessageCritical("Type de pièce non géré", "Le type de pièce sélectionné n'est pas géré.");
            }
        }

        /// <summary>
        /// Both radio buttons call the same refresh, so changing the mode fires it twice. The
        /// refresh only copies the checked states, so the second call changes nothing.
        /// </summary>
        private void RadExistingCnx_CheckedChanged(object sender, EventArgs e)
        {
            MajAfficheCnxMuse();
        }

        private void RadManuel_CheckedChanged(object sender, EventArgs e)
        {
            MajAfficheCnxMuse();
        }

        /// <summary>
        /// The preconfigured combo list is enabled only in preconfigured mode, and the manual
        /// fields are visible only in manual mode.
        /// </summary>
        private void MajAfficheCnxMuse()
        {
            CmbExistingCnx.ListeEnabled = RadExistingCnx.Checked;
            PanCnxManuelle.Visible = RadManuel.Checked;
        }

        /// <summary>
        /// Pairs a TypeComptaMuse value with its display text, so a combo's SelectedValue can be
        /// cast straight to TypeComptaMuse.
        /// </summary>
        private class TypeComptaMuseComboItem : GallaTor.UI.Core.ComboItem<TypeComptaMuse, string>
        {
            public TypeComptaMuseComboItem(TypeComptaMuse typeCompta, string description)
                : base(typeCompta, description)
            {
            }
        }

        private class TypeComptaMuseComboItemCollection : GallaTor.UI.Core.ComboItemCollection<TypeComptaMuse, string, TypeComptaMuseComboItem>
        {
            public TypeComptaMuseComboItemCollection()
                : base(false)
            { }
        }

        /// <summary>
        /// Both MUSE combos share one collection with a single Caia entry and start with Caia
        /// selected, so the SelectedValue casts elsewhere get a TypeComptaMuse.
        /// </summary>
        private void LoadMuseCombos()
        {
            var lst = new TypeComptaMuseComboItemCollection
            {
                new TypeComptaMuseComboItem(TypeComptaMuse.Caia, "MUSE CAIA")
            };

            CmbExistingCnx.Initialize(lst);
            CmbExistingCnx.SelectedValue = TypeComptaMuse.Caia;
            CmbMuseToUse.Initialize(lst);
            CmbMuseToUse.SelectedValue = TypeComptaMuse.Caia;
        }
    }
}
