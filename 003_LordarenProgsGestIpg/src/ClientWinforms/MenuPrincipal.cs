/*
 * Builds the application's main window: a menu bar and a status bar whose labels describe the
 * current run. The constructor reads the execution context stored under "GESTIPG_CONTEXT" to set
 * the window title, the server, test-mode, organisation, user and site labels, then calls
 * LoadVariables and MajMenu. The user-dependent labels depend on whether CurrentUser is a
 * LordarenUser; with any other user they get placeholders. Test mode comes from
 * ApplicationContext.ModeTest and is checked in three places: the constructor colours a label, the
 * Load handler shows a warning, and the SQL-log label's double-click only works when it is set.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GallaTor.Common;
using GallaTor.Config;
using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using GallaTor.Winforms.Krypton.Forms;
using Lordaren.Progs.Objets.Security;
using ApplicationContext = GallaTor.Config.ApplicationContext;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	public sealed partial class MenuPrincipal : BaseForm
	{
		// INFO le nom des submenus indique la localisation du menu:
		// Fichier - Edit - Fact - Cheptel - Statistique - Help

		private Lordaren.Facturation.UIWorkers.IEditionFactureUIWorker _factureUIWorker;

		/// <summary>
		/// Uid pour la gestion par le log des accès à la base de données: créé au démarrage
		///     de l'application, afin d'être unique pour la totalité de l'application.
		/// </summary>
		private Guid _dataAccessSpyUid;

		#region Composants

		/// <summary>
		/// Container for the designer-created components; InitializeComponent creates every field
		/// in this region, so none of them can be used before that call.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Top-level menu bar; each Mnu_ item below hangs somewhere under it, and the part after
		/// Mnu_ gives its path as described in the INFO note.
		/// </summary>
		internal MenuStrip BarreMenu;
		internal ToolStripMenuItem Mnu_Fichier;
		private ToolStripMenuItem _Mnu_Fichier_Quitter;
		internal ToolStripMenuItem Mnu_Edit;
		private ToolStripMenuItem _Mnu_Edit_EditMasse;
		private ToolStripMenuItem _Mnu_Edit_EditPonctuelle;
		private ToolStripMenuItem _Mnu_Edit_HistoEdit;
		internal ToolStripMenuItem Mnu_Help;
		private ToolStripMenuItem _Mnu_Help_APropos;
		private ToolStripMenuItem _Mnu_Edit_Relance;
		private ToolStripMenuItem _Mnu_Edit_GestionReponses;
		internal ToolStripMenuItem Mnu_Fact;
		internal ToolStripMenuItem Mnu_Cheptels;
		internal ToolStripMenuItem Mnu_ActivitesEDE;
		/// <summary>
		/// Status bar hosting every LblStatut_ label; the constructor fills these labels once, so
		/// they are not refreshed if the context or user changes later.
		/// </summary>
		internal StatusStrip BarreStatut;
		internal ToolStripStatusLabel LblStatut_Info;
		internal ToolStripStatusLabel LblStatut_ModeTest;
		internal ToolStripMenuItem Mnu_Fact_Cotisation;
		internal ToolStripMenuItem Mnu_Fact_Cotisation_Init;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_ValidationPaiement;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Bordereaux;
		private ToolStripMenuItem _Mnu_Fact_CompteEleveur;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_ExtractCotisation;
		internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_VerifCotisation;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_MiseEnFact;
		internal ToolStripMenuItem Mnu_Fact_Param;
		private ToolStripMenuItem _Mnu_Fact_Para_Tarifs;
		internal ToolStripStatusLabel LblStatut_OrganismeDefaut;
		private ToolStripStatusLabel LblStatut_NomUtilisateur;
		private ToolStripStatusLabel LblStatut_BaseDeDonnee;
		internal ToolStripMenuItem Mnu_Fact_Maintenance;
		private ToolStripMenuItem _Mnu_Fact_Maintenance_RecalculStatut;
		internal ToolStripMenuItem Mnu_Statistiques;
		internal ToolStripMenuItem Mnu_Statistique_EffCategorie;
		private ToolStripMenuItem _Mnu_Statistique_EffCategorie_ExtractEffectif;
		internal ToolStripMenuItem Mnu_Cheptels_CFG;
		internal ToolStripMenuItem Mnu_Cheptels_CFG_GestionConvention;
		private ToolStripMenuItem _Mnu_Statistiques_ListeElevCommune;
		internal ToolStripMenuItem Mnu_Fact_GestionEditions;
		private ToolStripMenuItem _Mnu_Fact_GestionEditions_EditMasse;
		private ToolStripMenuItem _Mnu_Fact_GestionEditions_EditRappel;
		private ToolStripMenuItem _Mnu_Fact_GestionEditions_HistoEdit;
		internal ToolStripMenuItem Mnu_Fact_GestMat;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Bovins;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Porcins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_NA;
		internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_Bovins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_OC;
		internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_Porcins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_LotCommandes;
		private ToolStripMenuItem _Mnu_Fact_GestMat_HistoEditions;
		internal ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact;
		internal ImageList ImgList;
		private ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ControleMAT;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_ControleMAT;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ControleLait;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_ControleLait;
		private ToolStripMenuItem _Mnu_Fact_GestionEditions_GestionReponses;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ECB;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_EstElevage;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_ECB;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_EstElevage;
		internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions;
		internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_CotisationECB;
		private ToolStripMenuItem _Mnu_Fact_Maintenance_TraitementsDivers;
		internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_ContLaitier;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_BS;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_TT;
		/// <summary>
		/// Test-mode menu grouping the printing, history, SQL-log, test-window and
		/// garbage-collection entries that follow in the field list.
		/// </summary>
		internal ToolStripMenuItem Mnu_ModeTest;
		private ToolStripMenuItem _Mnu_ModeTest_Printing;
		private ToolStripMenuItem _Mnu_ModeTest_Historiser;
		internal ToolStripStatusLabel LblStatut_ImpressionActivee;
		internal ToolStripStatusLabel LblStatut_HistorisationActivee;
		internal ToolTip ToolTip1;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN;
		internal ToolStripSeparator Mnu_Edit_Separator;
		private ToolStripMenuItem _Mnu_Edit_ReloadEditInDatabase;
		internal ToolStripSeparator Mnu_Help_Sep1;
		private ToolStripMenuItem _Mnu_Help_Correctifs;
		internal ToolStripSeparator ToolStripMenuItem1;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_Porcins_IPG;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_ParamTypeCotis;
		private ToolStripMenuItem _Mnu_ModeTest_ActiverLogSQL;
		/// <summary>
		/// Status label whose double-click opens the SQL access log, but only while the application
		/// is in test mode.
		/// </summary>
		private ToolStripStatusLabel LblStatut_SQLLogActive;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_CotisationECB_67;
		internal ToolStripMenuItem Mnu_Fact_Cotisation_EditListe;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_EditListe_ListeCompta;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_EditListe_Complet;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_EditListe_Impaye;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres;
		internal ToolStripMenuItem Mnu_Fact_ComptaCARA;
		private ToolStripMenuItem _Mnu_Fact_ComptaCARA_MajEtatRestes;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieGen;
		private ToolStripMenuItem _Mnu_Fact_GestMat_AutresServ_SaisieMasse;
		private ToolStripMenuItem _Mnu_Fact_GestMat_AutresServ_CdeEnCours;
		private ToolStripMenuItem _Mnu_Help_MachineInfo;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_BordereauxATM;
		private ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement;
		private ToolStripMenuItem _Mnu_Fact_Para_Prestations;
		private ToolStripMenuItem _Mnu_Fact_Para_Comptabilites;
		private ToolStripMenuItem _Mnu_Fact_Para_Organismes;
		private ToolStripMenuItem _Mnu_Fact_Para_Imputations;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_BordereauxTransDetteATM;
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_CVB;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_CPV;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_ImportCVO;
		/// <summary>
		/// Supplies the user icon and name shown in LblStatut_NomUtilisateur and the details popup
		/// opened by double-clicking that label.
		/// </summary>
		internal GallaTor.Winforms.Core.UserInformationComponent cmpUserInfo;
		private ToolStripMenuItem _Mnu_Fact_ComptaCARA_ExportEncaisBord;
		private ToolStripMenuItem _Mnu_ModeTest_FenTest;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_CCOvins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_ApTech;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_ContCroisOvins;
		private ToolStripMenuItem _Mnu_Fact_Maintenance_SyncTitres;
		private ToolStripMenuItem _Mnu_Fact_AutPrelAuto;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_ValidationArtFacultatif;
		private ComponentFactory.Krypton.Toolkit.KryptonBorderEdge KryptonBorderBottom;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor;
		internal ToolStripMenuItem Mnu_ActivitesEDE_OpCom;
		private ToolStripMenuItem _Mnu_ActivitesEDE_OpCom_Vse;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Apiculture;
		private ToolStripMenuItem _Mnu_Fact_GestMat_ComEnCours_Apiculture;
		private ToolStripMenuItem _Mnu_Statistique_DelaiSuiviQual;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent;
		internal ToolStripMenuItem Mnu_Concours;
		private ToolStripMenuItem _Mnu_Concours_GestEvents;
		private ToolStripMenuItem _Mnu_Concours_GestBovins;
		internal ToolStripMenuItem Mnu_Concours_Sections;
		private ToolStripMenuItem _Mnu_Concours_Sections_Param;
		private ToolStripMenuItem _Mnu_Concours_Sections_Affectations;
		private ToolStripMenuItem _Mnu_Concours_Panneaux;
		private ToolStripMenuItem _Mnu_Concours_Extractions;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Bilan;
		internal ToolStripMenuItem Mnu_Fact_Cotisation_Bilan;
		internal ToolStripMenuItem Mnu_CPL;
		private ToolStripMenuItem _Mnu_CPL_SuiviImpaye;
		internal ToolStripMenuItem Mnu_Fichier_Autorisations;
		private ToolStripMenuItem _Mnu_Fichier_Autorisations_Utilisateurs;
		private ToolStripMenuItem _Mnu_Fichier_Autorisations_Profils;
		private ToolStripMenuItem _Mnu_Fichier_Autorisations_SynchroDroits;
		internal ToolStripMenuItem Mnu_Fact_Maintenance_SyncMuse;
		private ToolStripMenuItem Mnu_Fact_Maintenance_RegenerateAnoBellemex;
		internal ToolStripMenuItem Mnu_Fact_Maintenance_SyncBellemex;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel;
		private ToolStripMenuItem _Mnu_CPL_SuiviActivite;
		private ToolStripMenuItem _Mnu_Fact_Para_OffreService;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_CVB_CPV;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_CVB_Conseil;
		private ToolStripMenuItem _Mnu_Cheptels_Equarrisseur;
		private ToolStripMenuItem _Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia;
		private ToolStripMenuItem _Mnu_ModeTest_GcCollect;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SuiviPinceFetTag;
		private ToolStripMenuItem _Mnu_Fact_Maintenance_SyncMuse_CAIA;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_RetraitCvo;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel;
		private ToolStripMenuItem Mnu_Fact_Extractions;
		private ToolStripMenuItem Mnu_Fact_Extractions_BovBoucElec;
		private ToolStripMenuItem Mnu_ActivitesEDE_SuiviImpayeIpgCpb;
		private ToolStripMenuItem Mnu_ActivitesEDE_StockDocCirc;
		private ToolStripMenuItem _Mnu_Cheptels_VerifCheptBellemex;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_R1;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_Passeports;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_Surcout_Elec;
		private ToolStripMenuItem _Mnu_Fact_GestMat_SaisieBC_Bovins_IntervAbat;
		/// <summary>
		/// Filled by the switch on ctx.Site in the constructor.
		/// </summary>
		private ToolStripStatusLabel LblStatut_SiteExec;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Bilan_TypeCotis;
		private ToolStripMenuItem _Mnu_Fact_Cotisation_Bilan_PeriodeBord;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement_TitreQualiac;
		private ToolStripMenuItem _Mnu_Fact_LiaisonServicesComptaCARA_ValidePaiement_TitreMuse;
		private ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement_TitreQualiac;
		private ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_ListePaiement_TitreMuse;
		private ToolStripMenuItem Mnu_ActivitesEDE_ExportEco68;
		private ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Bovins_R2_Elec;
		private ToolStripMenuItem Mnu_ActivitesEDE_LocaliserExploit;

		#endregion

		#region  Constructeur "fourre tout"

		/// <summary>
		/// Order matters here: InitializeComponent must run first because every label written below
		/// is created there, and LoadVariables then MajMenu run only after all status labels are
		/// set.
		/// </summary>
		public MenuPrincipal() : base()
		{
			//Cet appel est requis par le Concepteur Windows Form.
			InitializeComponent();

			// The context must already be stored under this key before the form is built; a
			// missing or differently typed value makes the constructor fail at this cast or at the
			// first ctx access, before any label is filled.
			var ctx = (ContexteExecution)ApplicationContext.GetContextValue("GESTIPG_CONTEXT");

			MessageLogger.Logger(LogMode.Information, "Initialisation de MenuPrincipal");

			// ProgramInfo provides the version and architecture name used in the title.
			var programInfo = new ProgramInfo();
			// Starts empty so that any mode other than PreProduction adds nothing to the title.
			string preProd = string.Empty;
			// Only PreProduction adds a tag; production and any other mode leave preProd empty.
			if (ctx.Mode == ModeExecProg.PreProduction)
			{
				preProd = "[PRE-PRODUCTION]";
			}

			// The three placeholders take the version, the pre-production tag and the architecture
			// name, in that order. For example, version 2.1.0 in PreProduction on x64 gives
			// "Gest'IPG - v. 2.1.0 [PRE-PRODUCTION] (x64)"; outside PreProduction the empty tag
			// leaves two spaces before the parenthesis. The same text is written to the debug log.
			Text = "Gest'IPG - v. {0} {1} ({2})".ToFormatInvariant(programInfo.ExeSemanticVersion, preProd, programInfo.ArchitectureName);
			MessageLogger.Logger(LogMode.Debug, Text);

			// Appel de Formatage du controle de barre de statut
			if (CurrentUser is LordarenUser usr)
			{
				// Shows the SQL server name or IP of the user's connection, prefixed with a space
				// like the other status values.
				LblStatut_BaseDeDonnee.Text = " " + usr.ServeurSql.ServerNameOrIp;
				// Test mode comes from the application context, not from the user. It is only
				// checked when the current user is a LordarenUser. With any other user the branch
				// below always shows the label as not in test mode.
				if (ApplicationContext.ModeTest)
				{
					// Gold background makes test mode visible in the status bar for as long as the
					// window is open.
					LblStatut_ModeTest.BackColor = Color.Gold;
					LblStatut_ModeTest.Text = "Mode TEST";
				}
				else
				{
					// Resets to the standard control colour and empty text so the label blends
					// into the status bar outside test mode.
					LblStatut_ModeTest.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control);
					LblStatut_ModeTest.Text = "";
				}

				// A user with no organisation shows " -----", the same placeholder used when there
				// is no LordarenUser; otherwise a space followed by IdOrganisme.
				LblStatut_OrganismeDefaut.Text = usr.Organisme == null ? " -----" : " " + usr.Organisme.IdOrganisme;
			}
			else
			{
				// Without a LordarenUser there is no server or organisation to show. Every
				// user-dependent label gets a placeholder or is cleared.
				LblStatut_BaseDeDonnee.Text = " -----";
				// Same reset as in the non-test branch above, so the label looks identical whether
				// the user is not a LordarenUser or test mode is off.
				LblStatut_ModeTest.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control);
				LblStatut_ModeTest.Text = "";
				LblStatut_OrganismeDefaut.Text = " -----";
			}

			// Name and icon come from cmpUserInfo, not from CurrentUser, so this label is filled
			// for every kind of user.
			LblStatut_NomUtilisateur.Image = this.cmpUserInfo.UserIcon.ToBitmap();
			LblStatut_NomUtilisateur.Text = cmpUserInfo.UserName;

			// Site d'execution
			switch (ctx.Site)
			{
				// Each known site maps to a fixed label text; the text is chosen here and not
				// derived from the enum name.
				case SiteExecProg.Home:
					LblStatut_SiteExec.Text = "Home";
					break;
				case SiteExecProg.CA67:
					LblStatut_SiteExec.Text = "CA67";
					break;
				case SiteExecProg.CA68:
					LblStatut_SiteExec.Text = "CA68";
					break;
				case SiteExecProg.VpnAlnofen:
					LblStatut_SiteExec.Text = "VPN-ALNOFEN";
					break;
				case SiteExecProg.Gds67:
					LblStatut_SiteExec.Text = "GDS67";
					break;
				case SiteExecProg.Gds68:
					LblStatut_SiteExec.Text = "GDS68";
					break;
				case SiteExecProg.Portable:
					// Portable gets "????", kept apart from the "----" used for any site value not
					// listed here.
					LblStatut_SiteExec.Text = "????";
					break;
				// Catches any other SiteExecProg value, so a new enum member shows "----" until it
				// gets a case.
				default:
					LblStatut_SiteExec.Text = "----";
					break;
			}

			// Runs after the status labels are filled and before MajMenu, which is the last step
			// of construction.
			LoadVariables();

			MajMenu();
		}

		#endregion

		#region Menu

		#region  Chargement du Form et Propriété ONTOP

		/// <summary>
		/// Makes the form a top-level window, logs its display and, in test mode, warns the user
		/// with a message box each time this handler runs.
		/// </summary>
		private void Fr_Menu_Load(object sender, EventArgs e)
		{
			// INFO: mise en surimpression
			this.SetTopLevel(true);

			// Logged separately from the constructor's "Initialisation" entry, so the log shows
			// when the form was built and when it was displayed.
			MessageLogger.Logger(LogMode.Information, "Affichage de MenuPrincipal");
			// Same ModeTest flag the constructor used to colour the status label; here it adds a
			// message the user has to dismiss.
			if (ApplicationContext.ModeTest)
			{
				UserMessage.MessageInformation("INFORMATION", "Attention, vous êtes en mode de test !");
			}
		}

		#endregion

		#region  Evenements des MenuStrip.

		/// <summary>
		/// Double-clicking the user name label opens the details held by cmpUserInfo.
		/// </summary>
		private void LblStatut_NomUtilisateur_DoubleClick(object sender, System.EventArgs e)
		{
			cmpUserInfo.ShowMessageUserInformation();
		}

		/// <summary>
		/// Outside test mode the double-click is ignored, so the SQL log can only be viewed while
		/// ModeTest is on.
		/// </summary>
		private void LblStatut_SQLLogActive_DoubleClick(object sender, System.EventArgs e)
		{
			if (ApplicationContext.ModeTest)
			{
				// Opens the log file named by DataAccessSpy.FileName in Notepad by passing it as
				// the command-line argument.
				System.Diagnostics.Process p = System.Diagnostics.Process.Start("notepad.exe", DataAccessSpy.FileName);
				// Blocks the UI thread until Notepad is closed, so the main menu does not respond
				// in the meantime.
				p.WaitForExit();
				// Releases the Process object's resources once Notepad has exited; it does not
				// affect the file.
				p.Close();
			}
		}
		#endregion

		#endregion
	}
}
