/*
 * Lists one-off corrective treatments in a combo box and runs the one the user picks. For_Load
 * fills an Id/Description collection and binds it through the BindingSource, so the combo's
 * SelectedValue is an integer Id. The launch handler reads that Id. Treatment 1 runs only inside a
 * fixed one-day window. It walks the stored bull-list editions and deletes each one that was
 * printed together with a resignature letter while the herd had no bull worth listing. The
 * progress bar, status bar and log are updated as it goes.
 */
using System;
using System.Data;
using System.Linq;
using System.Security.Principal;
using System.Windows.Forms;

using GallaTor.Common;
using GallaTor.Extensions;
using GallaTor.Objets.Editions;
using GallaTor.UI.Core;
using GallaTor.Data;
using GallaTor.Winforms.Krypton.Forms;

using Lordaren.Elevage.Editions;
using Lordaren.Elevage.Objets;
using Lordaren.Elevage.Objets.Belterex;
using Lordaren.Elevage.Objets.Belterex.Statistiques;
using Lordaren.InterServices.Objets;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	internal sealed partial class DiversCorrectifs : BaseForm
	{
		public DiversCorrectifs()
		{
			this.InitializeComponent();
			// The designer names these controls after their underscore backing fields; these lines
			// give them the property names instead.
			this.Btn_Fermer.Name = "Btn_Fermer";
			this.Btn_LanceTraitement.Name = "Btn_LanceTraitement";
		}
		#region Événements

		#region Formulaire

		/// <summary>
		/// Its Ids drive the branch taken in Btn_LanceExtraction_Click.
		/// </summary>
		private readonly GallaTor.UI.Specialized.IntegerComboItemCollection typeCorrectif = new GallaTor.UI.Specialized.IntegerComboItemCollection();

		private void For_Load(object sender, EventArgs e)
		{
			this.typeCorrectif.Add(1, @"21/01/2009 - Correction des historisations abusives de liste de taureaux");

			this.dBind_TypeTraitement.DataSource = this.typeCorrectif;

			this.Combo_TypeExtraction.Enabled = true;
			this.Combo_TypeExtraction.DataSource = this.dBind_TypeTraitement;
			// Each item's Description becomes the shown text and its Id becomes SelectedValue,
			// which the launch handler casts to int.
			this.Combo_TypeExtraction.DisplayMember = "Description"; // NOSONAR S1192
			this.Combo_TypeExtraction.ValueMember = "Id";
		}
		#endregion Formulaire

		#region Boutons

		private void Btn_Fermer_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void Btn_LanceExtraction_Click(object sender, EventArgs e)
		{
			this.CursorSetHourglass();

			int type = (int)this.Combo_TypeExtraction.SelectedValue;
			// Any Id other than 1 does nothing except change the cursor.
			if (type == 1)
			{
				var dtMin = new DateTime(2009, 1, 21, 12, 0, 0); // NOSONAR S109 Magic value
				var dtMax = new DateTime(2009, 1, 22, 12, 0, 0); // NOSONAR S109 Magic value
				// The check uses the local clock, and both bounds are inclusive; outside the
				// window only an error message appears.
				if (DateTime.Now >= dtMin && DateTime.Now <= dtMax)
				{
					this.Traitement1();
				}
				else // NOSONAR
				{
					UserMessage.MessageCritical(@"Fonction désactivée !", @"Ce traitement ne peut être executé qu'entre le 21/01/2009 12:00:00 et le 22/01/2009 12:00:00.");
				}
			}
			this.CursorSetDefaut();
		}

		#endregion Boutons

		#region Query

		protected override void BeginExecQueryAction(BeginExecQueryEventArgs e)
		{
			base.BeginExecQueryAction(e);
			this.StatusSetInfo(FormIcons.Loupe, @"Recherche des éléments ...");
		}

		protected override void BeginLoadDataAction(BeginLoadDataEventArgs e)
		{
			base.BeginLoadDataAction(e);
			this.StatusSetInfo(FormIcons.Import, @"Chargement des éléments ...");
		}

		#endregion Query

		#endregion Événements

		#region Méthodes

		#region Traitement

		/// <summary>
		/// Loads the bull-list editions, then for each one loads all editions of its herd and looks
		/// for a resignature letter printed close to it. nbTouche counts editions seen and drives
		/// the progress bar; nbSupps counts deletions that were saved.
		/// </summary>
		private void Traitement1()
		{
			int nbTouche = 0;
			int nbSupps = 0;

			var ele = EditHistoViewElevageCollection.Load(IdPublipostage.ListeTaureauxAnalyseAdnQuarelia, ModeEdition.AperçuSaisieDossier);
			// The method returns here, before the progress bar is initialised.
			if (ele == null || ele.Count == 0)
			{
				UserMessage.MessageWarning(@"Fin du traitement", @"Aucune édition de liste de prélèvement de taureaux n'a été trouvée.");
				return;
			}

			MessageLogger.Logger(LogMode.Sys, "Début du traitement");
			this.CursorSetHourglass();

			this.ProgressBarInitialize(ele.Count);
			foreach (var cur in ele)
			{
				nbTouche++;
				this.ProgressBarSetValue(nbTouche);
				this.StatusSetInfo(FormIcons.Import, @"Traitement du tiers {0} de l'édition n°{1} en cours ....", cur.Tiers.FormattedNumeroTiers, cur.Id);
				MessageLogger.Logger(LogMode.Debug, "{0} - {1}", cur.Tiers.FormattedNumeroTiers, cur.Id);

				// Every edition's Tiers must be a Cheptel, or this cast throws.
				var cheptel = (Cheptel)cur.Tiers;


				// 1) Vérifier si une Reconduction depuis l'édition d'une liste de prelevement
				var editionsCheptel = EditHistoViewElevageCollection.Load(cheptel);

				// For example, an edition printed at 10:15:30 matches letters printed from
				// 10:14:30 to 10:16:30.
				var dtMin = cur.DateHeureEdition.AddMinutes(-1);
				var dtMax = cur.DateHeureEdition.AddMinutes(+1);

			var recon =
				editionsCheptel.Where(ed =>
					ed.CodeModele == (int)IdPublipostage.CourrierResignatureAdhesionCpbQuarelia2009 &&
					ed.DateHeureEdition <= dtMax &&
					ed.DateHeureEdition >= dtMin
				);

				if (recon.Any())
				{
					var taureauxSauvage =
						cheptel
						.TaureauxPotentiels
						.Where(tx => tx.HasReferenceGenetique);

					var taureauxDescendant =
						cheptel
						.TaureauxPotentiels
						.Where(tx => !tx.HasReferenceGenetique && tx.HasDescendants);

					var taureauxAge =
						cheptel
						.TaureauxPotentiels
						.Where(tx => !tx.HasReferenceGenetique && !tx.HasDescendants && tx.DateNaissance <= DateTime.Now.AddMonths(-24));

					// The three filters are disjoint, so the sum counts bulls that fit any one
					// case. A bull born 18 months ago with no genetic reference and no descendants
					// fits none of them.
					if (taureauxSauvage.Count() + taureauxDescendant.Count() + taureauxAge.Count() == 0)
					{
						MessageLogger.Logger(LogMode.Trace, "Effacement de l'édition historisée à tord");
						cur.Delete();
						// If the save fails, nbSupps stays unchanged and the loop moves on to the
						// next edition.
						if (cur.SaveToDatabase())
						{
							nbSupps++;
						}
					}
					else
					{
						MessageLogger.Logger(LogMode.Trace, "Conservation de l'édition historisée car il y eu des animaux listés");
					}
				}
				else
				{
					MessageLogger.Logger(LogMode.Trace, "Conservation de l'édition historisée car elle n'a pas été éditée avec un courrier de resignature");
				}
			}

			this.StatusClearInfo();
			this.ProgressBarReset();
			UserMessage.MessageInformation(@"Fin traitement", @"La correction s'est terminée avec succès.{0}{1}", Environment.NewLine, @"L'opération a traité {0} éditions et a supprimé {1} éditions".ToFormatInvariant(ele.Count, nbSupps));
		}

		#endregion Traitement

		#endregion Méthodes
	}
}
