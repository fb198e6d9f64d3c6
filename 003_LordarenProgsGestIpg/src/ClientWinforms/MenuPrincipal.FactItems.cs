/*
 * Exposes the main menu's items as internal properties of MenuPrincipal. Each property wraps a
 * private ToolStripMenuItem field and keeps one event handler wired to whatever item that field
 * currently holds. Every setter detaches the handler from the outgoing item, stores the new
 * reference, then attaches the handler to the incoming item, so swapping or clearing an item moves
 * the subscription with it. Both accessors carry MethodImplOptions.Synchronized, so gets and sets
 * on one form instance take the same lock on that instance and a swap is never seen halfway. All
 * items here subscribe to Click except the SQL-logging toggle, which subscribes to CheckedChanged.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using GallaTor.Winforms.Krypton.Forms;


namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	public sealed partial class MenuPrincipal : BaseForm
	{
		/// <summary>
		/// This test-mode toggle subscribes to CheckedChanged instead of Click. Its handler
		/// therefore runs each time the item's Checked value actually changes, including when code
		/// assigns Checked directly. Assigning the value it already holds raises nothing.
		/// </summary>
		internal ToolStripMenuItem Mnu_ModeTest_ActiverLogSQL
		{
			// Synchronized on an instance accessor locks the form instance for the whole call.
			// This read waits while another thread is inside one of these setters, so it returns
			// either the old item or the new one.
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_ModeTest_ActiverLogSQL;
			}
			// The subscription is managed only here. Assigning item A and then item B leaves the
			// handler on B only, and assigning null leaves it on no item.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Detach before overwriting the field. If the steps were reversed, the reference
				// to the old item would be lost while that item still carried the handler, and
				// toggling it would keep running the handler. Removing a freshly created delegate
				// works because delegates compare equal by target and method.
				if (_Mnu_ModeTest_ActiverLogSQL != null)
					_Mnu_ModeTest_ActiverLogSQL.CheckedChanged -= new System.EventHandler(Mnu_ModeTest_ActiverLogSQL_CheckedChanged);
				// Null is accepted and simply leaves the property empty. The guard below then
				// skips the subscription.
				_Mnu_ModeTest_ActiverLogSQL = value;
				// Re-assigning the same item runs remove and then add, so it ends with exactly one
				// subscription rather than two, as long as it was attached only through this
				// setter.
				if (_Mnu_ModeTest_ActiverLogSQL != null)
					_Mnu_ModeTest_ActiverLogSQL.CheckedChanged += new System.EventHandler(Mnu_ModeTest_ActiverLogSQL_CheckedChanged);
			}
		}

		/// <summary>
		/// This extraction entry is wired to Click. Because the property is internal, any code in
		/// the assembly that replaces the item moves the handler to the replacement automatically.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The guard is needed because dereferencing a null field for -= would throw
				// NullReferenceException.
				if (_Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia != null)
					_Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia.Click -= new System.EventHandler(Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia_Click);
				_Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia = value;
				if (_Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia != null)
					_Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia.Click += new System.EventHandler(Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia_Click);
			}
		}

		/// <summary>
		/// Same wiring for the 67 extraction entry. The getter adds nothing beyond the lock and
		/// returns whatever reference was last stored, null included.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_CotisationECB_67
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_Extractions_CotisationECB_67;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_Extractions_CotisationECB_67 != null)
					_Mnu_Fact_GestMat_Extractions_CotisationECB_67.Click -= new System.EventHandler(Mnu_Fact_GestMat_Extractions_CotisationECB_67_Click);
				_Mnu_Fact_GestMat_Extractions_CotisationECB_67 = value;
				// The field is tested after the assignment, so the test sees the new value.
				// Passing null stops here and no handler is attached.
				if (_Mnu_Fact_GestMat_Extractions_CotisationECB_67 != null)
					_Mnu_Fact_GestMat_Extractions_CotisationECB_67.Click += new System.EventHandler(Mnu_Fact_GestMat_Extractions_CotisationECB_67_Click);
			}
		}

		/// <summary>
		/// If two threads set this property at once, the lock on the form instance serialises them.
		/// The handler ends up attached to the last item stored, never to both.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Cotisation_EditListe_ListeCompta
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_EditListe_ListeCompta;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Cotisation_EditListe_ListeCompta != null)
					_Mnu_Fact_Cotisation_EditListe_ListeCompta.Click -= new System.EventHandler(Mnu_Fact_Cotisation_EditListe_ListeCompta_Click);
				_Mnu_Fact_Cotisation_EditListe_ListeCompta = value;
				if (_Mnu_Fact_Cotisation_EditListe_ListeCompta != null)
					_Mnu_Fact_Cotisation_EditListe_ListeCompta.Click += new System.EventHandler(Mnu_Fact_Cotisation_EditListe_ListeCompta_Click);
			}
		}

		/// <summary>
		/// The lock covers only the swap. The handler itself runs later, on whatever thread raises
		/// Click, outside this lock.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Cotisation_EditListe_Complet
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_EditListe_Complet;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Worked case: the field holds item P and value is Q. P loses the handler, the
				// field becomes Q, and Q gains the handler. Clicking P afterwards no longer
				// reaches the handler.
				if (_Mnu_Fact_Cotisation_EditListe_Complet != null)
					_Mnu_Fact_Cotisation_EditListe_Complet.Click -= new System.EventHandler(Mnu_Fact_Cotisation_EditListe_Complet_Click);
				_Mnu_Fact_Cotisation_EditListe_Complet = value;
				if (_Mnu_Fact_Cotisation_EditListe_Complet != null)
					_Mnu_Fact_Cotisation_EditListe_Complet.Click += new System.EventHandler(Mnu_Fact_Cotisation_EditListe_Complet_Click);
			}
		}

		/// <summary>
		/// Each property names its own handler, so moving this item never disturbs the
		/// subscriptions of the other menu items held in this class.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Cotisation_EditListe_Impaye
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_EditListe_Impaye;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Cotisation_EditListe_Impaye != null)
					_Mnu_Fact_Cotisation_EditListe_Impaye.Click -= new System.EventHandler(Mnu_Fact_Cotisation_EditListe_Impaye_Click);
				_Mnu_Fact_Cotisation_EditListe_Impaye = value;
				if (_Mnu_Fact_Cotisation_EditListe_Impaye != null)
					_Mnu_Fact_Cotisation_EditListe_Impaye.Click += new System.EventHandler(Mnu_Fact_Cotisation_EditListe_Impaye_Click);
			}
		}

		/// <summary>
		/// Replacing the item neither disposes the old one nor removes it from any menu it sits in.
		/// Only the Click subscription leaves it, so it stays visible but inert.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres != null)
					_Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres.Click -= new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres_Click);
				_Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres = value;
				if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres != null)
					_Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres.Click += new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres_Click);
			}
		}

		/// <summary>
		/// The lock is a Monitor, which is reentrant. Code on the same thread that already holds
		/// it, for example inside another of these accessors, can read this property without
		/// deadlocking.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_ComptaCARA_MajEtatRestes
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_ComptaCARA_MajEtatRestes;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_ComptaCARA_MajEtatRestes != null)
					_Mnu_Fact_ComptaCARA_MajEtatRestes.Click -= new System.EventHandler(Mnu_Fact_ComptaCARA_MajEtatRestes_Click);
				_Mnu_Fact_ComptaCARA_MajEtatRestes = value;
				if (_Mnu_Fact_ComptaCARA_MajEtatRestes != null)
					_Mnu_Fact_ComptaCARA_MajEtatRestes.Click += new System.EventHandler(Mnu_Fact_ComptaCARA_MajEtatRestes_Click);
			}
		}

		/// <summary>
		/// The lock is taken on the instance, not the type, so two MenuPrincipal forms swap their
		/// items independently and never block each other here.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev != null)
					_Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev.Click -= new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev_Click);
				_Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev = value;
				if (_Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev != null)
					_Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev.Click += new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev_Click);
			}
		}

		/// <summary>
		/// Removing a handler that is not attached leaves the event unchanged. Assigning over an
		/// item whose subscription was already dropped some other way therefore does not fail.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel != null)
					_Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel.Click -= new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel_Click);
				_Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel = value;
				if (_Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel != null)
					_Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel.Click += new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel_Click);
			}
		}

		/// <summary>
		/// There is no equality check, so every assignment, including one with the current item,
		/// performs the full detach, store and attach sequence.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev != null)
					_Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev.Click -= new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev_Click);
				_Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev = value;
				if (_Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev != null)
					_Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev.Click += new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev_Click);
			}
		}

		/// <summary>
		/// This setter does not place the item in any menu strip. It only stores the reference and
		/// wires Click, so placement and visibility are decided wherever the item is added.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_AutresServ_SaisieMasse
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_AutresServ_SaisieMasse;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_AutresServ_SaisieMasse != null)
					_Mnu_Fact_GestMat_AutresServ_SaisieMasse.Click -= new System.EventHandler(Mnu_Fact_GestMat_AutresServ_SaisieMasse_Click);
				_Mnu_Fact_GestMat_AutresServ_SaisieMasse = value;
				if (_Mnu_Fact_GestMat_AutresServ_SaisieMasse != null)
					_Mnu_Fact_GestMat_AutresServ_SaisieMasse.Click += new System.EventHandler(Mnu_Fact_GestMat_AutresServ_SaisieMasse_Click);
			}
		}

		/// <summary>
		/// Because Synchronized locks on the form object itself, any other code that locks on this
		/// form instance contends with these accessors.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_AutresServ_CdeEnCours
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_AutresServ_CdeEnCours;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_AutresServ_CdeEnCours != null)
					_Mnu_Fact_GestMat_AutresServ_CdeEnCours.Click -= new System.EventHandler(Mnu_Fact_GestMat_AutresServ_CdeEnCours_Click);
				_Mnu_Fact_GestMat_AutresServ_CdeEnCours = value;
				if (_Mnu_Fact_GestMat_AutresServ_CdeEnCours != null)
					_Mnu_Fact_GestMat_AutresServ_CdeEnCours.Click += new System.EventHandler(Mnu_Fact_GestMat_AutresServ_CdeEnCours_Click);
			}
		}

		/// <summary>
		/// This help entry is wired to Click in the same way. Clearing it with null leaves its
		/// handler unreachable from this property until an item is assigned again.
		/// </summary>
		internal ToolStripMenuItem Mnu_Help_MachineInfo
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Help_MachineInfo;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Help_MachineInfo != null)
					_Mnu_Help_MachineInfo.Click -= new System.EventHandler(Mnu_Help_MachineInfo_Click);
				_Mnu_Help_MachineInfo = value;
				if (_Mnu_Help_MachineInfo != null)
					_Mnu_Help_MachineInfo.Click += new System.EventHandler(Mnu_Help_MachineInfo_Click);
			}
		}

		/// <summary>
		/// The subscription follows the reference, not the menu text. Renaming or relocating the
		/// item keeps its handler as long as the same object stays in the field.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Cotisation_BordereauxATM
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_BordereauxATM;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Cotisation_BordereauxATM != null)
					_Mnu_Fact_Cotisation_BordereauxATM.Click -= new System.EventHandler(Mnu_Fact_Cotisation_BordereauxATM_Click);
				_Mnu_Fact_Cotisation_BordereauxATM = value;
				if (_Mnu_Fact_Cotisation_BordereauxATM != null)
					_Mnu_Fact_Cotisation_BordereauxATM.Click += new System.EventHandler(Mnu_Fact_Cotisation_BordereauxATM_Click);
			}
		}

		internal ToolStripMenuItem Mnu_Fact_Para_Prestations
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Para_Prestations;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Para_Prestations != null)
					_Mnu_Fact_Para_Prestations.Click -= new System.EventHandler(Mnu_Fact_Para_Prestations_Click);
				_Mnu_Fact_Para_Prestations = value;
				if (_Mnu_Fact_Para_Prestations != null)
					_Mnu_Fact_Para_Prestations.Click += new System.EventHandler(Mnu_Fact_Para_Prestations_Click);
			}
		}

		/// <summary>
		/// Swapping this item under the lock means a Click raised on the new item can only occur
		/// after its handler is attached, since attaching is the setter's last step.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Para_Comptabilites
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Para_Comptabilites;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Para_Comptabilites != null)
					_Mnu_Fact_Para_Comptabilites.Click -= new System.EventHandler(Mnu_Fact_Para_Comptabilites_Click);
				_Mnu_Fact_Para_Comptabilites = value;
				if (_Mnu_Fact_Para_Comptabilites != null)
					_Mnu_Fact_Para_Comptabilites.Click += new System.EventHandler(Mnu_Fact_Para_Comptabilites_Click);
			}
		}

		internal ToolStripMenuItem Mnu_Fact_Para_Organismes
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Para_Organismes;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Para_Organismes != null)
					_Mnu_Fact_Para_Organismes.Click -= new System.EventHandler(Mnu_Fact_Para_Organismes_Click);
				_Mnu_Fact_Para_Organismes = value;
				if (_Mnu_Fact_Para_Organismes != null)
					_Mnu_Fact_Para_Organismes.Click += new System.EventHandler(Mnu_Fact_Para_Organismes_Click);
			}
		}

		/// <summary>
		/// Reading this property gives the live item, so a caller that changes its Enabled or
		/// Visible state affects the same object the handler listens to.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Para_Imputations
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Para_Imputations;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Para_Imputations != null)
					_Mnu_Fact_Para_Imputations.Click -= new System.EventHandler(Mnu_Fact_Para_Imputations_Click);
				_Mnu_Fact_Para_Imputations = value;
				if (_Mnu_Fact_Para_Imputations != null)
					_Mnu_Fact_Para_Imputations.Click += new System.EventHandler(Mnu_Fact_Para_Imputations_Click);
			}
		}

		internal ToolStripMenuItem Mnu_Fact_Cotisation_BordereauxTransDetteATM
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_BordereauxTransDetteATM;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Cotisation_BordereauxTransDetteATM != null)
					_Mnu_Fact_Cotisation_BordereauxTransDetteATM.Click -= new System.EventHandler(Mnu_Fact_Cotisation_BordereauxTransDetteATM_Click);
				_Mnu_Fact_Cotisation_BordereauxTransDetteATM = value;
				if (_Mnu_Fact_Cotisation_BordereauxTransDetteATM != null)
					_Mnu_Fact_Cotisation_BordereauxTransDetteATM.Click += new System.EventHandler(Mnu_Fact_Cotisation_BordereauxTransDetteATM_Click);
			}
		}

		/// <summary>
		/// Wired to Click. Handlers added directly to the item outside this setter are not tracked
		/// here and survive a replacement only on the old item.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_CPV
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_ComEnCours_CPV;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_ComEnCours_CPV != null)
					_Mnu_Fact_GestMat_ComEnCours_CPV.Click -= new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_CPV_Click);
				_Mnu_Fact_GestMat_ComEnCours_CPV = value;
				if (_Mnu_Fact_GestMat_ComEnCours_CPV != null)
					_Mnu_Fact_GestMat_ComEnCours_CPV.Click += new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_CPV_Click);
			}
		}

		/// <summary>
		/// The import entry follows the same pattern: a null assignment detaches and leaves no
		/// item, and a later non-null assignment re-attaches.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_ImportCVO
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Cotisation_Init_ImportCVO;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Cotisation_Init_ImportCVO != null)
					_Mnu_Fact_Cotisation_Init_ImportCVO.Click -= new System.EventHandler(Mnu_Fact_Cotisation_Init_ImportCVO_Click);
				_Mnu_Fact_Cotisation_Init_ImportCVO = value;
				if (_Mnu_Fact_Cotisation_Init_ImportCVO != null)
					_Mnu_Fact_Cotisation_Init_ImportCVO.Click += new System.EventHandler(Mnu_Fact_Cotisation_Init_ImportCVO_Click);
			}
		}

		/// <summary>
		/// The export entry is wired to Click. Each detach and attach names this entry's own
		/// handler, so a mismatch between the two names would leave a stale subscription.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_ComptaCARA_ExportEncaisBord
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_ComptaCARA_ExportEncaisBord;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_ComptaCARA_ExportEncaisBord != null)
					_Mnu_Fact_ComptaCARA_ExportEncaisBord.Click -= new System.EventHandler(Mnu_Fact_ComptaCARA_ExportEncaisBord_Click);
				_Mnu_Fact_ComptaCARA_ExportEncaisBord = value;
				if (_Mnu_Fact_ComptaCARA_ExportEncaisBord != null)
					_Mnu_Fact_ComptaCARA_ExportEncaisBord.Click += new System.EventHandler(Mnu_Fact_ComptaCARA_ExportEncaisBord_Click);
			}
		}

		/// <summary>
		/// Unlike the SQL-logging toggle in the same test group, this test-window entry reacts to
		/// Click, so it runs on each activation regardless of any checked state.
		/// </summary>
		internal ToolStripMenuItem Mnu_ModeTest_FenTest
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_ModeTest_FenTest;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_ModeTest_FenTest != null)
					_Mnu_ModeTest_FenTest.Click -= new System.EventHandler(Mnu_ModeTest_FenTest_Click);
				_Mnu_ModeTest_FenTest = value;
				if (_Mnu_ModeTest_FenTest != null)
					_Mnu_ModeTest_FenTest.Click += new System.EventHandler(Mnu_ModeTest_FenTest_Click);
			}
		}

		internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_CCOvins
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_SaisieBC_CCOvins;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_SaisieBC_CCOvins != null)
					_Mnu_Fact_GestMat_SaisieBC_CCOvins.Click -= new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_CCOvins_Click);
				_Mnu_Fact_GestMat_SaisieBC_CCOvins = value;
				if (_Mnu_Fact_GestMat_SaisieBC_CCOvins != null)
					_Mnu_Fact_GestMat_SaisieBC_CCOvins.Click += new System.EventHandler(Mnu_Fact_GestMat_SaisieBC_CCOvins_Click);
			}
		}

		/// <summary>
		/// Both accessors must stay Synchronized together. If only the setter locked, a read could
		/// see the field between its overwrite and the attach.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_ApTech
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_ComEnCours_ApTech;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_ComEnCours_ApTech != null)
					_Mnu_Fact_GestMat_ComEnCours_ApTech.Click -= new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_ApTech_Click);
				_Mnu_Fact_GestMat_ComEnCours_ApTech = value;
				if (_Mnu_Fact_GestMat_ComEnCours_ApTech != null)
					_Mnu_Fact_GestMat_ComEnCours_ApTech.Click += new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_ApTech_Click);
			}
		}

		internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_ContCroisOvins
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_GestMat_ComEnCours_ContCroisOvins;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_GestMat_ComEnCours_ContCroisOvins != null)
					_Mnu_Fact_GestMat_ComEnCours_ContCroisOvins.Click -= new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_ContCroisOvins_Click);
				_Mnu_Fact_GestMat_ComEnCours_ContCroisOvins = value;
				if (_Mnu_Fact_GestMat_ComEnCours_ContCroisOvins != null)
					_Mnu_Fact_GestMat_ComEnCours_ContCroisOvins.Click += new System.EventHandler(Mnu_Fact_GestMat_ComEnCours_ContCroisOvins_Click);
			}
		}

		/// <summary>
		/// The maintenance entry is wired to Click. The field and the event are updated inside one
		/// locked call, so no other accessor on this instance runs between the detach and the
		/// attach.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_Maintenance_SyncTitres
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_Maintenance_SyncTitres;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_Maintenance_SyncTitres != null)
					_Mnu_Fact_Maintenance_SyncTitres.Click -= new System.EventHandler(Mnu_Fact_Maintenance_SyncTitres_Click);
				_Mnu_Fact_Maintenance_SyncTitres = value;
				if (_Mnu_Fact_Maintenance_SyncTitres != null)
					_Mnu_Fact_Maintenance_SyncTitres.Click += new System.EventHandler(Mnu_Fact_Maintenance_SyncTitres_Click);
			}
		}

		/// <summary>
		/// The last entry follows the same three steps: detach from the old item, store the new
		/// one, and attach if it is not null. A new menu property added here needs all three to
		/// keep exactly one live subscription.
		/// </summary>
		internal ToolStripMenuItem Mnu_Fact_AutPrelAuto
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Mnu_Fact_AutPrelAuto;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Mnu_Fact_AutPrelAuto != null)
					_Mnu_Fact_AutPrelAuto.Click -= new System.EventHandler(Mnu_Fact_AutPrelAuto_Click);
				_Mnu_Fact_AutPrelAuto = value;
				if (_Mnu_Fact_AutPrelAuto != null)
					_Mnu_Fact_AutPrelAuto.Click += new System.EventHandler(Mnu_Fact_AutPrelAuto_Click);
			}
		}
	}
}
