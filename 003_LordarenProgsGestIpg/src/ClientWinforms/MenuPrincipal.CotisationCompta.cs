/*
 * Opens the billing, contribution, accounting-link, edition and parameter screens of the main MDI
 * window, one click handler per menu entry. Most handlers follow one pattern: show the wait
 * cursor, build a child form, make this window its MDI parent, show it aligned bottom-right, then
 * restore the default cursor. Many forms receive the `_factureUIWorker` field, so they all share
 * that one worker instance, while other forms get a worker created for that single call. Three
 * handlers do more: one counts ordered pliers and reports a quota, one gathers user-ignored
 * cheptel anomalies before opening its form, and one runs anomaly regeneration synchronously with
 * the form's events wired in.
 */
#region "Using"

using System;
using System.Collections.Generic;

using System.Windows.Forms;

using Lordaren.Elevage.Objets.Statistiques;

using GallaTor.UI.Core;
using GallaTor.Objets.References;





using Lordaren.Elevage.Process;
using Lordaren.Elevage.Objets.Belterex;

using Lordaren.Elevage.UIWorkers;

using Lordaren.Elevage.Editions.Publipostages.GaldeNia;


using Lordaren.Facturation.Objets;
using Lordaren.Facturation.UIWorkers;

using Lordaren.Elevage.Winforms.Krypton.Forms.Statistiques;

using Lordaren.Facturation.Winforms.Krypton.Forms.Commandes;
using Lordaren.Facturation.Winforms.Krypton.Forms.Extractions;
using Lordaren.Facturation.Winforms.Krypton.Forms.GestionCotisation;
using Lordaren.Facturation.Winforms.Krypton.Forms.Compta;
using Lordaren.Facturation.Winforms.Krypton.Forms.Editions;
using Lordaren.Facturation.Winforms.Krypton.Forms.Parametres;
using Lordaren.Winforms.Krypton.Forms.Editions;
using Lordaren.Core.UI;
using Lordaren.Bellemex.Process;

#endregion

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    public sealed partial class MenuPrincipal : GallaTor.Winforms.Krypton.Forms.BaseForm
    {
        #region "Methodes"

        /// <summary>
        /// Opens the mass order entry form, which takes no worker and so shares no state with the
        /// other forms.
        /// </summary>
        private void Mnu_Fact_GestMat_AutresServ_SaisieMasse_Click(Object sender, EventArgs e)
        {
            // The wait cursor covers the form's construction; the handler resets it to the default
            // once `Show` returns.
            this.Cursor = Cursors.WaitCursor;

            CommandesMasse frm = new CommandesMasse();
            // Setting `MdiParent` makes the new form a child window inside this main window rather
            // than a separate top-level window.
            frm.MdiParent = this;
            // Every handler uses the same `InitialFormPosition` value, so child windows open in
            // the same corner of the MDI area.
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_GestMat_AutresServ_CdeEnCours_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The current-orders form receives the shared `_factureUIWorker`, the same instance
            // passed to many other forms in this file.
            CdeCoursGeneric frm = new CdeCoursGeneric(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Counts "Pince Fet" order lines for the DalteRio and Haut-Rhin over the fixed period
        /// 11/01/2017 to 31/12/2019, then tells how many free pliers were still available and when
        /// the data was last refreshed.
        /// </summary>
        private void Mnu_Fact_GestMat_SuiviPinceFetTag_Click(Object sender, EventArgs e)
        {
            // `nb67` and `nb68` hold the counts for the two departments, and `nbTotal` holds their
            // sum, which is compared with the quota below.
            Int32 nb67, nb68, nbTotal;

            // Maps each trimmed local table name to the latest `DateMajOk` found for it; the
            // handler later reads one entry from it to show the refresh date.
            Dictionary<String, DateTime> dicTables = new Dictionary<string, DateTime>();

            // The `DateTime` constructor takes year, month and day, so the period starts on the
            // 11th of January 2017 and ends on the 31st of December 2019. The same bounds are used
            // for both departments.
            nb67 = LigneCdeOvinCaprinCollection.GetCountProduitPeriode("Pince Fet",
                                                                        new DateTime(2017, 01, 11), new DateTime(2019, 12, 31),
                                                                        Departement.DalteRio);

            // This is the same product and period as the call above, for the other department, so
            // the two counts can be added without overlap between departments.
            nb68 = LigneCdeOvinCaprinCollection.GetCountProduitPeriode("Pince Fet",
                                                                        new DateTime(2017, 01, 11), new DateTime(2019, 12, 31),
                                                                        Departement.Haut_Rhin);

            // Each loaded table row either adds its name or raises the stored date to a later one.
            // For example, two rows whose names trim to the same key, one with an earlier date and
            // one with a later date, leave only the later date, whichever order they arrive in.
            foreach (Lordaren.Elevage.Objets.MajIC.Table t in Lordaren.Elevage.Objets.MajIC.TableCollection.Load())
            {
                // Trimming makes names that differ only by surrounding spaces share one key, so
                // `ContainsKey` and the later lookup both match them.
                String key = t.NomTableLocale.Trim();

                if (dicTables.ContainsKey(key))
                {
                    // An existing entry is replaced only when the new date is strictly later, so
                    // the dictionary ends up holding the maximum date per name.
                    if (dicTables[key] < t.DateMajOk)
                        dicTables[key] = t.DateMajOk;
                }
                else
                    dicTables.Add(key, t.DateMajOk);
            }

            // Worked example: 60 pliers for DalteRio and 50 for Haut-Rhin give a total of 110.
            nbTotal = nb67 + nb68;

            // The message is built step by step, and each count is formatted with the current UI
            // culture.
            String strResult = "Nombre de pinces <Fet Tag> de DATAMARS commandées entre le 11/01/2017 et le 31/12/2019 dans le cadre de l'appel d'offre (2017-2019) :" + Environment.NewLine;
            strResult += "- DalteRio : " + nb67.ToString(System.Globalization.CultureInfo.CurrentCulture) + Environment.NewLine;
            strResult += "- Haut-Rhin : " + nb68.ToString(System.Globalization.CultureInfo.CurrentCulture) + Environment.NewLine;
            strResult += "TOTAL : " + nbTotal.ToString(System.Globalization.CultureInfo.CurrentCulture) + Environment.NewLine + Environment.NewLine;

            // The quota is 3 × 48 = 144. With the total of 110 above, the first branch runs and
            // reports 144 − 110 = 34 free pliers. Any total of 144 or more takes the second
            // branch.
            if (nbTotal < 3 * 48)
                strResult += "Il était encore possible d'avoir " + (3 * 48 - nbTotal).ToString(System.Globalization.CultureInfo.CurrentCulture) + " pince(s) gratuite(s) au 31/12/2019." + Environment.NewLine + Environment.NewLine;
            else
                strResult += "Il n'est plus possible d'avoir des pinces gratuites." + Environment.NewLine + Environment.NewLine;

            // The indexer throws KeyNotFoundException when no loaded table has the trimmed local
            // name "belterex.COMOC", so the message is never shown in that case.
            strResult += "Dernière actualisation des données : " + dicTables["belterex.COMOC"].ToShortDateString();

            // The whole report appears in a single information box; the handler never changes the
            // cursor.
            UserMessage.MessageInformation("Décompte des pinces commandées", strResult);
        }

        private void Mnu_Fact_Extractions_BovBoucElec_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // This handler builds a new worker on each click, typed with the
            // `ListeBouclesElectroniques` edition type, instead of using the shared
            // `_factureUIWorker`.
            BilanBoucBovinElecUIWorker worker = new BilanBoucBovinElecUIWorker(typeof(ListeBouclesElectroniques));

            ExtrListBouclesBovElec frm = new ExtrListBouclesBovElec(worker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }        

        private void Mnu_Fact_Cotisation_Init_ImportCVO_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the import screen for the `ImportationCalculUbe` form, which takes no worker.
            ImportationCalculUbe frm = new ImportationCalculUbe();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Init_ParamTypeCotis_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the contribution-type parameter screen, which takes no worker.
            GestionTypeCotis frm = new GestionTypeCotis();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Init_ExtractCotisation_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The extraction form is given the shared `_factureUIWorker`.
            ExtractCotisation frm = new ExtractCotisation(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The bovine headcount check and the bovine movements check below both receive the
            // shared worker and differ only in the form type.
            VerifCotisationEffBovin frm = new VerifCotisationEffBovin(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            VerifCotisationMvtBovin frm = new VerifCotisationMvtBovin(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Init_MiseEnFact_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the contribution billing screen without a worker.
            MiseFacturationCotisation frm = new MiseFacturationCotisation();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_EditListe_Complet_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Passing `false` opens `CotisationPrintListe` for the complete list. The Impaye
            // handler below opens the same form with `true`.
            CotisationPrintListe frm = new CotisationPrintListe(false);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_EditListe_Impaye_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // This is the same form as the complete-list handler; only the Boolean argument
            // differs.
            CotisationPrintListe frm = new CotisationPrintListe(true);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_EditListe_ListeCompta_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the accounting list form, which takes no constructor arguments.
            FactListeCompta frm = new FactListeCompta();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_ValidationArtFacultatif_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the optional-articles validation screen, which takes no worker.
            ValideArticlesFacultatifs frm = new ValideArticlesFacultatifs();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_ValidationPaiement_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the payment-slip validation screen, which takes no worker.
            ValidePaiementBordereau frm = new ValidePaiementBordereau();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Bordereaux_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // This handler receives the shared worker; unlike most handlers, it also calls a load
            // method after showing the form.
            GestBordereaux frm = new GestBordereaux(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);
            // `LoadBordereaux` runs after `Show`, so the form is already displayed in the MDI area
            // while its slips load, and the wait cursor stays on until loading returns.
            frm.LoadBordereaux();

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_BordereauxATM_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The ATM slip form and the ATM debt-transfer slip form below both receive the shared
            // worker but load nothing explicitly here.
            GestBordereauAtm frm = new GestBordereauAtm(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_RetraitCvo_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the CVO withdrawal form, which takes no constructor arguments.
            RetraitCvoCotisation frm = new RetraitCvoCotisation();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_BordereauxTransDetteATM_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            GestBordereauTransDetteAtm frm = new GestBordereauTransDetteAtm(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Bilan_TypeCotis_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The two summary handlers, by contribution type and by slip period, both pass the
            // shared worker.
            CotisationBilan frm = new CotisationBilan(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Cotisation_Bilan_PeriodeBord_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            CotisationBilanPeriode frm = new CotisationBilanPeriode(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the accounting-number search form, which takes no constructor arguments.
            RechNumCompta frm = new RechNumCompta();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the items-to-bill form, passing it the shared worker.
            FactAFacturer frm = new FactAFacturer(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            CheptelAnoBellemexCollection cheptelAnomaliesIgnorees;
            AnomalieTiersSet ignoressSet;

            // List of ignored elevages, with anomalies generating errors and ignored by the user 
            cheptelAnomaliesIgnorees = CheptelAnoBellemexCollection.LoadOnlyStatut("X");

            // The set is created even when nothing is loaded, so the form always receives a
            // non-null set, possibly empty.
            ignoressSet = new AnomalieTiersSet();

            // List of "non regeneré" tiers and anomalies
            if (cheptelAnomaliesIgnorees != null)
            {
                // Each ignored anomaly adds a pair made of its cheptel, cast to
                // `IdentifiantTiers`, and its anomaly code. A null collection skips the loop and
                // leaves the set empty.
                foreach (CheptelAnoBellemex anoCheptel in cheptelAnomaliesIgnorees)
                    ignoressSet.Add((Lordaren.InterServices.Objets.IdentifiantTiers)anoCheptel.Cheptel, anoCheptel.CodeAnomalie);
            }

            // Display
            GestDemFact frm = new GestDemFact(_factureUIWorker);
            // The set is assigned before `Show`, so it is already in place when the form is first
            // displayed.
            frm.IgnoredAnomaliesSet = ignoressSet;
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement_TitreQualiac_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ValidePaiementQualiac frm;
            
            // `canValider: true` opens the Qualiac form for validation. The list handler further
            // down opens the same form with `false`.
            frm = new ValidePaiementQualiac(canValider: true);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement_TitreMuse_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ValidePaiementMuse frm;

            // This is the Muse counterpart of the Qualiac handler; the `true` argument matches the
            // validation menu entry.
            frm = new ValidePaiementMuse(canValider: true);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement_TitreQualiac_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ValidePaiementQualiac frm;
            
            // This is the same Qualiac form as the validation handler, with `canValider` set to
            // `false` for the list-only menu entry.
            frm = new ValidePaiementQualiac(canValider: false);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement_TitreMuse_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ValidePaiementMuse frm;

            // This is the list-only counterpart of the Muse validation handler above.
            frm = new ValidePaiementMuse(canValider: false);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the payment batch management form with the shared worker.
            GestLotsPaiements frm = new GestLotsPaiements(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_ComptaCARA_MajEtatRestes_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Opens the Muse balance-update form, which takes no constructor arguments.
            MajRestesMuse frm = new MajRestesMuse();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_ComptaCARA_ExportEncaisBord_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // This follows the same order as the slip management handler: show the form with the
            // shared worker, then call `LoadBordereaux` while the wait cursor is still set.
            EncaisBordereaux frm = new EncaisBordereaux(_factureUIWorker);
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);
            frm.LoadBordereaux();

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_GestionEditions_EditMasse_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The constructor receives the window title, the numeric argument as written and a new
            // elevage contribution worker created for this form only.
            EditionMasseCotis frm = new EditionMasseCotis("Facturation - Edition de masse des cotisations", 2000, new EditionMasseCotisationElevageUIWorker());
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_GestionEditions_EditRappel_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The reminders edition form is generic: the billing-specific behaviour comes from the
            // `EditionRelancesFactureUIWorker` passed with the title.
            Lordaren.Winforms.Krypton.Forms.Editions.EditionRelances frm = new Lordaren.Winforms.Krypton.Forms.Editions.EditionRelances("Facturation - Edition des rappels",
                                                                                                                                                                                        new Lordaren.Facturation.UIWorkers.EditionRelancesFactureUIWorker());
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_GestionEditions_GestionReponses_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The same generic pattern applies here: the tracked-mail replies form gets a billing
            // title and a new billing worker.
            EnregistreReponses frm = new EnregistreReponses("Factures - Enregistrement des réponses aux courriers suivis",
                                                                        new EnregistreReponsesFactureUIWorker());
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_GestionEditions_HistoEdit_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // The edition history form also gets a billing title and its own new worker, not the
            // shared one.
            HistoriqueEditions frm = new HistoriqueEditions("Facturation - Historique des éditions d'un tiers", new HistoriqueEditionsFactureUIWorker());
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Para_Tarifs_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Each parameter screen opens without a worker: tariffs here, then service offers and
            // services below.
            ParamTarif frm = new ParamTarif();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Para_OffreService_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ParamOffreService frm = new ParamOffreService();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Para_Prestations_Click(Object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            ParamPrestation frm = new ParamPrestation();
            frm.MdiParent = this;
            frm.Show(GallaTor.Winforms.Core.InitialFormPosition.FormAlignedBottomRight);

            this.Cursor = Cursors.Default;
        }

        private void Mnu_Fact_Para_Comptabilites_Click(Object sender, EventArgs e)
        {
        }

        private void Mnu_Fact_Para_Organismes_Click(Object sender, EventArgs e)
        {
        }

        private void Mnu_Fact_Para_Imputations_Click(Object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Regenerates cheptel/BELLEMEX anomalies on this thread. The generator's events are wired
        /// to this form only for the length of the call.
        /// </summary>
        private void Mnu_Fact_Maintenance_RegenerateAnoBellemex_Click(Object sender, EventArgs e)
        {
            AnomalieBellemexGenerator generator = new AnomalieBellemexGenerator();
            // The generator's events are connected before regeneration starts, so events raised
            // during the run reach this form.
            ConnectBaseFormEvents(generator);

            // The call runs on the UI thread, so the window stays busy until it returns; this
            // handler never sets the wait cursor.
            Boolean success = generator.RegenererAnomalies();

            // The events are disconnected right after the call, so the generator instance is no
            // longer tied to the form once the handler ends.
            DisconnectBaseFormEvents(generator);

            // Only a `true` result produces a message here; on `false` the handler ends silently.
            if (success)
                UserMessage.MessageInformation("Fin du recalcul des anomalies cheptels/BELLEMEX.",
                                                    "Le recalcul des anomalies cheptel/BELLEMEX s'est terminé avec succès.");
        }

        #endregion
    }
}
