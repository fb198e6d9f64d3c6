/*
 * Part of the main MDI window. It shows or hides menu entries from the current user's rights and
 * the test mode, refreshes the status-bar icons for printing, edition history and SQL logging,
 * builds the per-organisation letter maps behind the invoice UI worker, and handles the File,
 * Editions and billing menu clicks. MajMenu finishes by calling MajStatus, so the test-mode check
 * boxes and the status bar read the same ApplicationContext flags. The billing handlers pass on
 * the _factureUIWorker that LoadVariables assigns, so LoadVariables has to run before those
 * entries are used. Most click handlers set the wait cursor, open a child form with this window as
 * MdiParent, and then restore the cursor.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using GallaTor.Config;
using GallaTor.Extensions;
using GallaTor.Objets.References;
using GallaTor.Objets.Security;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;
using GallaTor.Winforms.Krypton.Forms;
using Lordaren.Core.UI;
using Lordaren.Elevage.UIWorkers;
using Lordaren.Facturation.Editions.Publipostages.Quarelia;
using Lordaren.Facturation.Editions.Publipostages.DalteRio;
using Lordaren.Facturation.Editions.Publipostages.GdsQuarelia;
using Lordaren.Facturation.Editions.Publipostages.GaldeNia;
using Lordaren.Facturation.Editions.Publipostages.FenbeLor;
using Lordaren.Facturation.Objets.ModeleCommande;
using Lordaren.Facturation.UIWorkers;
using Lordaren.Facturation.Winforms.Krypton.Forms.Commandes;
using Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers;
using Lordaren.Facturation.Winforms.Krypton.Forms.Extractions;
using Lordaren.Facturation.Winforms.Krypton.Forms.Maintenance;
using Lordaren.Progs.Objets.Security;
using Lordaren.Winforms.Krypton.Forms.Editions;
using Lordaren.Winforms.Krypton.Forms.Security;
using ApplicationContext = GallaTor.Config.ApplicationContext;

namespace Lordaren.Progs.GestIpg.ClientWinforms {
	public sealed partial class MenuPrincipal : BaseForm {
		/// <summary>
		/// Adapte le menu en fonction des droits de l'utilisateur.
		/// </summary>
		private void MajMenu() {
			bool isClaude;
			// The test mode is read once here and drives the three test-menu checks below.
			bool estModeTest = ApplicationContext.ModeTest;
			LordarenUser user = CurrentUser as LordarenUser;
			// Users flagged IsVelbeTro see every menu below regardless of their granted rights, and
			// some entries (authorisations, separators, reload, corrections) are shown to them
			// only. The null check covers this line alone; the IsGranted calls that follow still
			// dereference user, so a CurrentUser that is not a LordarenUser fails there.
			isClaude = user is not null && user.IsVelbeTro;
			Mnu_Fichier_Autorisations.Visible = isClaude;
			// The non-short-circuit | means IsGranted is called even when isClaude is already
			// true. Each entry is visible when the user has Acces on the named right or isClaude
			// is set.
			Mnu_Edit.Visible = user.IsGranted("EDITIONS", TypeAutorisation.Acces) | isClaude;
			Mnu_Edit_Separator.Visible = isClaude;
			Mnu_Edit_ReloadEditInDatabase.Visible = isClaude;
			Mnu_Fact.Visible = user.IsGranted("FACTU_BASE", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_AutPrelAuto.Visible = user.IsGranted("PREL_AUTO", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_GestMat.Visible = user.IsGranted("CDE_BASE", TypeAutorisation.Acces) | isClaude;
			// These order-entry, current-order and extraction items are disabled on every call,
			// whatever the rights or isClaude. Their parent menu can still be visible.
			_Mnu_Fact_GestMat_SaisieBC_Bovins_Surcout_Elec.Enabled = false;
			_Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_ControleLait.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_ControleMAT.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_CVB.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_CCOvins.Enabled = false;
			Mnu_Fact_GestMat_SaisieBC_Apiculture.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_ControleLait.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_ControleMAT.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_CPV.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_ApTech.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_ContCroisOvins.Enabled = false;
			Mnu_Fact_GestMat_ComEnCours_Apiculture.Enabled = false;
			Mnu_Fact_GestMat_Extractions_ContLaitier.Enabled = false;
			Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio.Enabled = false;
			Mnu_Fact_Extractions.Visible = user.IsGranted("FACTU_EXTRACT", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation.Visible = user.IsGranted("COTIS", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_Init.Visible = user.IsGranted("COTIS_GENERER", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_Init_ImportCVO.Visible = user.IsGranted("COTIS_CARA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_ValidationArtFacultatif.Visible = user.IsGranted("COTIS_GDS", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_ValidationPaiement.Visible = user.IsGranted("COTIS_ENCAISS", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_Bordereaux.Visible = user.IsGranted("COTIS_ENCAISS", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_EditListe_ListeCompta.Visible = user.IsGranted("COTIS_CARA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_BordereauxATM.Visible = user.IsGranted("COTIS_CARA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_RetraitCvo.Visible = user.IsGranted("COTIS_CARA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Cotisation_BordereauxTransDetteATM.Visible = user.IsGranted("COTIS_CARA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_LiaisonServicesComptaCARA.Visible = user.IsGranted("FACTU_SERVICE_COMPTA", TypeAutorisation.Acces) | isClaude;
			// These two sub-entries ignore FACTU_SERVICE_COMPTA and follow isClaude alone, so a
			// granted user sees the parent without them.
			Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement.Visible = isClaude;
			Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement.Visible = isClaude;
			Mnu_Fact_ComptaCARA.Visible = user.IsGranted("FACTU_SPEC_COMPTA", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_GestionEditions.Visible = user.IsGranted("FACTU_EDITION", TypeAutorisation.Acces) | isClaude;
			// readerOffre and readerPresta both query FACTU_PARAM_PRESTATIONS, so the offer and
			// prestation entries follow the same right.
			bool reader = user.IsGranted("FACTU_PARAM_TARIF", TypeAutorisation.Acces);
			bool readerOffre = user.IsGranted("FACTU_PARAM_PRESTATIONS", TypeAutorisation.Acces);
			bool readerPresta = user.IsGranted("FACTU_PARAM_PRESTATIONS", TypeAutorisation.Acces);
			// The parameters parent is visible when at least one of its right-gated children is.
			// The three children after the tarif and prestation entries depend only on isClaude.
			Mnu_Fact_Param.Visible = readerPresta | reader | isClaude;
			Mnu_Fact_Para_Tarifs.Visible = reader | isClaude;
			Mnu_Fact_Para_OffreService.Visible = readerOffre | isClaude;
			Mnu_Fact_Para_Prestations.Visible = readerPresta | isClaude;
			Mnu_Fact_Para_Comptabilites.Visible = isClaude;
			Mnu_Fact_Para_Organismes.Visible = isClaude;
			Mnu_Fact_Para_Imputations.Visible = isClaude;
			Mnu_Fact_Maintenance.Visible = user.IsGranted("FACTU_MAINTENANCE", TypeAutorisation.Acces) | isClaude;
			Mnu_Fact_Maintenance_TraitementsDivers.Visible = isClaude;
			Mnu_ActivitesEDE.Visible = user.IsGranted("EDE_BASE", TypeAutorisation.Acces) | isClaude;
			Mnu_ActivitesEDE_ExportEco68.Visible = isClaude;
			Mnu_Cheptels.Visible = user.IsGranted("GEST_CHEPT", TypeAutorisation.Acces) | isClaude;
			Mnu_CPL.Visible = user.IsGranted("CPL_BASE", TypeAutorisation.Acces) | isClaude;
			Mnu_CPL_SuiviActivite.Visible = user.IsGranted("CPL_TEST", TypeAutorisation.Acces) | isClaude;
			Mnu_Concours.Visible = user.IsGranted("CONCOURS", TypeAutorisation.Acces) | isClaude;
			Mnu_Statistiques.Visible = user.IsGranted("STATS", TypeAutorisation.Acces) | isClaude;
			// The test menu depends on the test mode or on IsVelbeTro directly, not on isClaude, so
			// it can appear in test mode for any user.
			Mnu_ModeTest.Visible = estModeTest | user.IsVelbeTro;
			Mnu_ModeTest_FenTest.Visible = estModeTest | user.IsVelbeTro;
			// The check boxes are synced with ApplicationContext only when the test menu is
			// visible. Otherwise they keep whatever state they had.
			if (estModeTest | user.IsVelbeTro) {
				Mnu_ModeTest_Printing.Checked = ApplicationContext.PrintingEnabled;
				Mnu_ModeTest_Historiser.Checked = ApplicationContext.HistorisationEnabled;
			}

			Mnu_Help_Sep1.Visible = isClaude;
			Mnu_Help_Correctifs.Visible = isClaude;
			// MajStatus runs last so the status bar matches the flags after each menu refresh.
			MajStatus();
		}

		/// <summary>
		/// Adapte la bande des status.
		/// </summary>
		private void MajStatus() {
			// Each of the three status labels gets a meaningful icon and tooltip when its flag is
			// on. When it is off, it gets the "vide" image, so the label keeps its place in the
			// strip.
			if (ApplicationContext.PrintingEnabled) {
				LblStatut_ImpressionActivee.Image = ImgList.Images["Imprimante"];
				LblStatut_ImpressionActivee.ToolTipText = "Impression activée";
			} else {
				LblStatut_ImpressionActivee.Image = ImgList.Images["vide"];
				LblStatut_ImpressionActivee.ToolTipText = "Impression désactivée";
			}

			if (ApplicationContext.HistorisationEnabled) {
				LblStatut_HistorisationActivee.Image = ImgList.Images["Disquette"];
				LblStatut_HistorisationActivee.ToolTipText = "Historisation des éditions activée";
			} else {
				LblStatut_HistorisationActivee.Image = ImgList.Images["vide"];
				LblStatut_HistorisationActivee.ToolTipText = "Historisation des éditions désactivée";
			}

			// The SQL log indicator reads the static DataAccessSpy.SpyActive flag rather than
			// ApplicationContext.
			if (GallaTor.Data.DataAccessSpy.SpyActive) {
				LblStatut_SQLLogActive.Image = ImgList.Images["WriteDB"];
				LblStatut_SQLLogActive.ToolTipText = "Log des instruction SQL activé";
			} else {
				LblStatut_SQLLogActive.Image = ImgList.Images["vide"];
				LblStatut_SQLLogActive.ToolTipText = "Log des instruction SQL désactivé";
			}
		}

		/// <summary>
		/// Charge les variables de l'application.
		/// </summary>
		private void LoadVariables() {
			// The cheque-return letter map keys each organisation, looked up from its globals
			// constant, to the publipostage type used for it. Five organisations are listed,
			// including GdsQuarelia.
			var dicTitreRenvoiCheque = new LordarenPublipostageDictionary();
			dicTitreRenvoiCheque.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.DalteRioGlobals.ServiceElevage67), typeof(LettreRenvoiCheque));
			dicTitreRenvoiCheque.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), typeof(LettreRenvoiChequeQuarelia));
			dicTitreRenvoiCheque.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), typeof(LettreRenvoiChequeFenbeLor));
			dicTitreRenvoiCheque.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.GaldeNiaGlobals.ServiceElevageCaia), typeof(LettreRenvoiChequeGaldeNia));
			dicTitreRenvoiCheque.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.QuareliaGlobals.GdsQuarelia), typeof(LettreRenvoiChequeGdsQuarelia));
			// The Inter variable refers to the map just built. The worker below receives this map.
			var dicTitreRenvoiChequeInter = dicTitreRenvoiCheque;
			// The CRO detail map has four entries. There is no GdsQuarelia entry, unlike the
			// cheque-return map.
			var dicTitreDetailCRO = new LordarenPublipostageDictionary();
			dicTitreDetailCRO.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.DalteRioGlobals.ServiceElevage67), typeof(Lordaren.Facturation.Editions.Publipostages.DalteRio.DetailTitre));
			dicTitreDetailCRO.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), typeof(Lordaren.Facturation.Editions.Publipostages.Quarelia.DetailTitre));
			dicTitreDetailCRO.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), typeof(Lordaren.Facturation.Editions.Publipostages.FenbeLor.DetailTitre));
			dicTitreDetailCRO.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.GaldeNiaGlobals.ServiceElevageCaia), typeof(Lordaren.Facturation.Editions.Publipostages.GaldeNia.DetailTitre));
			var dicTitreDetailCROInter = dicTitreDetailCRO;
			// The resulting worker is stored in the field that the account, order-entry and manual
			// order-entry handlers pass to their forms.
			_factureUIWorker = new EditionFactureUIWorker(dicTitreRenvoiChequeInter, dicTitreDetailCROInter);
		}

		private void Mnu_Fichier_Autorisations_Utilisateurs_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new GestionUsers() { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Fichier_Autorisations_Profils_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new GestionProfils() { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Fichier_Autorisations_SynchroDroits_Click(object sender, EventArgs e) {
			// The explicit cast throws when CurrentUser is a non-null object that is not a
			// LordarenUser. UpdateDB reports success as a bool, and each outcome gets its own
			// message.
			var updater = new GestIpgDroitUpdater((LordarenUser)CurrentUser);
			if (updater.UpdateDB()) {
				UserMessage.MessageInformation("Synchronisation terminée.", "Les types de droits définis pour ce logiciel ont été synchronisés avec la base de données.");
			} else {
				UserMessage.MessageCritical("Synchronisation en erreur.", "Les types de droits définis pour ce logiciel n'ont pas été synchronisés avec la base de données car une erreur s'est produite dans le processus de mise à jour.");
			}
		}

		private void Mnu_Fichier_Quitter_Click(object sender, EventArgs e) {
			Close();
		}

		private void Mnu_Edit_EditMasse_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new EditionMasse("Editions - Edition de masse", 2010, new EditionMasseElevageUIWorker()) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Edit_EditPonctuelle_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new EditionPonctuelle("Editions - Edition ponctuelle", 2010, new EditionPonctuelleElevageUIWorker()) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Edit_HistoEdit_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new HistoriqueEditions("Editions - Historique des éditions d'un tiers", new HistoriqueEditionsElevageUIWorker()) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Edit_Relance_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new EditionRelances("Editions - Edition des relances", new EditionRelancesElevageUIWorker()) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Edit_GestionReponses_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			var ctl = new EnregistreReponses("Editions - Enregistrement des réponses aux courriers suivis", new EnregistreReponsesElevageUIWorker()) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Edit_ReloadEditInDatabase_Click(object sender, EventArgs e) {
			// Each discard reads a static member of one globals class. This runs that class's
			// static initialisation, if any, before ReloadEdition(true). The values themselves are
			// dropped.
			_ = Elevage.DalteRioGlobals.ServiceElevage67;
			_ = Elevage.QuareliaGlobals.ServiceElevageQuarelia;
			_ = Elevage.FenbeLorGlobals.ServiceElevageCara;
			_ = Elevage.GaldeNiaGlobals.ServiceElevageCaia;
			Programme.ReloadEdition(true);
		}

		private void Mnu_Fact_CompteEleveur_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			// The account form receives a loader that wraps the shared invoice worker, not a new
			// worker.
			var loader = new ElevageMajFormLoader(_factureUIWorker);
			var ctl = new FactTiers(loader) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Fact_AutPrelAuto_Click(object sender, EventArgs e) {
			Cursor = Cursors.WaitCursor;
			// These maps are rebuilt on every click. Adhesion letters exist for three
			// organisations, but avenant letters exist only for Quarelia and FenbeLor.
			var dicLettreAdhesion = new LordarenPublipostageDictionary();
			dicLettreAdhesion.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), typeof(AdhesionPrelevementAutoQuarelia));
			dicLettreAdhesion.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), typeof(AdhesionPrelevementAutoFenbeLor));
			dicLettreAdhesion.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.GaldeNiaGlobals.ServiceElevageCaia), typeof(AdhesionPrelevementAutoGaldeNia));
			var dicLettreAdhesionInter = dicLettreAdhesion;
			var dicLettreAvenant = new LordarenPublipostageDictionary();
			dicLettreAvenant.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.QuareliaGlobals.ServiceElevageQuarelia), typeof(AvenantPrelevementAutoQuarelia));
			dicLettreAvenant.Add(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), typeof(AvenantPrelevementAutoFenbeLor));
			var dicLettreAvenantInter = dicLettreAvenant;
			// The worker receives both maps. The form gets the worker as its loader.
			var loader = new AdhesionPrelAutoElevageUIWorker(dicLettreAdhesionInter, dicLettreAvenantInter);
			var ctl = new TiersAdhPrelAuto(loader) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
			Cursor = Cursors.Default;
		}

		private void Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel_Click(object sender, EventArgs e) {
			// The order-form name is picked from the current year. For example, in August the
			// semester is "S2".
			var anneeCourante = new Annee(DateTime.Now);
			string nomBon;
			// Months 1 to 6 give "S1" and 7 to 12 give "S2". Only the 2022 case uses the semester.
			string semestre = DateTime.Now.Month <= 6 ? "S1" : "S2";
			// Each year range uses its own prefix. For example, any date in 2014 gives
			// "CARAE*IPGBO_" followed by the year's Notation4Chiffres value.
			switch (anneeCourante.AnneeNumber) {
				case 2011:
				case 2012: {
						nomBon = "CRAEL*IPGBO_{0}".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						break;
					}

				case 2013:
				case 2014:
				case 2015: {
						nomBon = "CARAE*IPGBO_{0}".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						break;
					}

				case 2016:
				case 2017:
				case 2018:
				case 2019:
				case 2020:
				case 2021: {
						nomBon = "CAIAE*IPGBO_{0}".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						break;
					}

				case 2022: {
						nomBon = "CAIAE*IPGBO_{0}_{1}".ToFormatInvariant(anneeCourante.Notation4Chiffres, semestre);
						break;
					}

				default: {
						// Years from 2023 onward reuse the 2016–2021 pattern. Years before 2011
						// leave the handler with no message and no form.
						if (anneeCourante.AnneeNumber >= 2023) {
							nomBon = "CAIAE*IPGBO_{0}".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						} else {
							return;
						}

						break;
					}
			}

			var cat = CatalogueBonCommande.NewInstance();
			// An unknown name stops here with a critical message. The same message is shown
			// whichever year-based name was missing.
			if (cat.BonExists(nomBon) == false) {
				UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n'a été trouvée pour le type <Bon classique>.");
				return;
			}

			// The catalogue entry found under that name becomes the validator. The order form gets
			// it together with the shared invoice worker.
			var validateur = cat.GetBon(nomBon);
			var ctl = new MajCommande(validateur, _factureUIWorker) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
		}

		private void Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel_Click(object sender, EventArgs e) {
			var date = DateTime.Now;
			var anneeCourante = new Annee(date);
			string nomBon;

			// Same semester rule as the standard order form: months up to June give "S1".
			string semestre = DateTime.Now.Month <= 6 ? "S1" : "S2";
			// The manual variant appends _MANUEL to the name. For example, a date in 2022's second
			// half gives "CAIAE*IPGBO_2022_MANUEL_S2".
			switch (anneeCourante.AnneeNumber) {
				case 2021: {
						nomBon = "CAIAE*IPGBO_{0}_MANUEL".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						break;
					}

				case 2022: {
						nomBon = "CAIAE*IPGBO_{0}_MANUEL_{1}".ToFormatInvariant(anneeCourante.Notation4Chiffres, semestre);
						break;
					}

				default: {
						// Every year other than 2021 and 2022 takes the plain _MANUEL name,
						// including years before 2021, unlike the standard handler.
						if (anneeCourante.AnneeNumber >= 2023 || anneeCourante.AnneeNumber < 2021) {
							nomBon = "CAIAE*IPGBO_{0}_MANUEL".ToFormatInvariant(anneeCourante.Notation4Chiffres);
						} else {
							return;
						}

						break;
					}
			}

			// From 1 September to 31 December 2024, a fixed T4 name replaces whatever the year
			// logic chose. Both comparisons use the current date and time.
			if (date >= new DateTime(2024, 9, 1) & date <= new DateTime(2024, 12, 31)) {
				nomBon = "CAIAE*IPGBO_2024_MANUEL_T4";
			}

			var cat = CatalogueBonCommande.NewInstance();
			// The same lookup and critical message as the standard handler apply. There is no wait
			// cursor in either handler.
			if (cat.BonExists(nomBon) == false) {
				UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n'a été trouvée pour le type <Bon classique>.");
				return;
			}

			var validateur = cat.GetBon(nomBon);
			var ctl = new MajCommande(validateur, _factureUIWorker) { MdiParent = this };
			ctl.Show(InitialFormPosition.Desktop);
		}
	}
}
