/*
 * Keeps a set of the main menu's ToolStripMenuItem entries wired to this form's Click handlers,
 * one handler per property. Each setter unhooks the handler from the item held in the backing
 * field, stores the new item, then hooks the handler onto it, so the handler always follows the
 * item last assigned. Both accessors are marked MethodImplOptions.Synchronized, which on instance
 * members locks the form object itself, so all getters and setters in this class wait for one
 * another. Assigning null unhooks the current item and leaves that entry with no handler.
 */
using GallaTor;
using GallaTor.Winforms.Krypton.Forms;
using System.Windows.Forms;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    /// <summary>Form representing the main menu.</summary>
    public sealed partial class MenuPrincipal : BaseForm
    {
        /// <summary>
        /// Reading returns the backing field as it stands, which is null until the setter has run
        /// once; code that touches this entry directly must allow for that.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_ValidationArtFacultatif
        {
            // Synchronized on an instance accessor takes the monitor of this MenuPrincipal, so
            // this read waits while any setter in the class is partway through a swap.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_Cotisation_ValidationArtFacultatif;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // On the first assignment the field is still null, and reaching for Click on a
                // null item would throw NullReferenceException before the new item is stored; this
                // test prevents that.
                if (_Mnu_Fact_Cotisation_ValidationArtFacultatif != null)
                {
                    // Unhooking first stops a replaced item from still calling the handler.
                    // Removing a delegate that was never added is a no-op, so this line does no
                    // harm if the item was not subscribed.
                    _Mnu_Fact_Cotisation_ValidationArtFacultatif.Click -= Mnu_Fact_Cotisation_ValidationArtFacultatif_Click;
                }
                // The store sits between the two steps, so the removal always hits the previous
                // item and the addition always hits the new one.
                _Mnu_Fact_Cotisation_ValidationArtFacultatif = value;
                // This tests the incoming value rather than the old one, so null is accepted and
                // simply leaves the entry unwired.
                if (_Mnu_Fact_Cotisation_ValidationArtFacultatif != null)
                {
                    // Worked case: assigning the item already held runs -= and then += on it, so
                    // it keeps a single subscription from this setter instead of gaining a
                    // duplicate, and one click calls the handler once.
                    _Mnu_Fact_Cotisation_ValidationArtFacultatif.Click += Mnu_Fact_Cotisation_ValidationArtFacultatif_Click;
                }
            }
        }

        /// <summary>
        /// The getter and setter share one monitor on this form with every other accessor in the
        /// class, so while one of them runs, the rest wait.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Trace: the field holds item A and item B is assigned. A loses the handler here,
                // the field becomes B, and B gains it below, so a later click on A calls nothing.
                if (_Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor != null)
                {
                    _Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor.Click -= Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor_Click;
                }
                _Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor = value;
                // After null is assigned the field is null and this block is skipped, so no item
                // raises this handler until another item is set.
                if (_Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor != null)
                {
                    _Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor.Click += Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor_Click;
                }
            }
        }

        /// <summary>
        /// The getter hands back the stored object reference, not a copy, so Text, Enabled or
        /// Visible changes made through it apply to the live menu entry.
        /// </summary>
        internal ToolStripMenuItem Mnu_ActivitesEDE_OpCom_Vse
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_ActivitesEDE_OpCom_Vse;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Skipping this block while the field is empty is what lets the very first
                // assignment succeed.
                if (_Mnu_ActivitesEDE_OpCom_Vse != null)
                {
                    // The method named here must be the one named in the += below. If only one of
                    // them is renamed, a swapped-out item keeps raising the old handler.
                    _Mnu_ActivitesEDE_OpCom_Vse.Click -= Mnu_ActivitesEDE_OpCom_Vse_Click;
                }
                _Mnu_ActivitesEDE_OpCom_Vse = value;
                if (_Mnu_ActivitesEDE_OpCom_Vse != null)
                {
                    _Mnu_ActivitesEDE_OpCom_Vse.Click += Mnu_ActivitesEDE_OpCom_Vse_Click;
                }
            }
        }

        /// <summary>
        /// Only assignment through this property moves the subscription. Writing the backing field
        /// directly skips both the removal and the addition, leaving the wrong item wired.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers != null)
                {
                    // Without this removal, a swapped-out item that is still on screen would go on
                    // firing the handler, so the same action could be reached from two entries.
                    _Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers.Click -= Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers_Click;
                }
                _Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers = value;
                if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers != null)
                {
                    // ToolStripItem.Click is an EventHandler, so the handler must take (object
                    // sender, EventArgs e) or this line does not compile.
                    _Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers.Click += Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers_Click;
                }
            }
        }

        /// <summary>
        /// When two threads assign different items at once, the Synchronized setter runs one full
        /// removal, store and addition before the other starts, so only the last item assigned ends
        /// up wired.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Apiculture
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_Apiculture;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_Apiculture != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_Apiculture.Click -= Mnu_Fact_GestMat_SaisieBC_Apiculture_Click;
                }
                // The old item is only unhooked, not disposed. It stays wherever it was placed and
                // remains usable; only its link to this handler is cut.
                _Mnu_Fact_GestMat_SaisieBC_Apiculture = value;
                if (_Mnu_Fact_GestMat_SaisieBC_Apiculture != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_Apiculture.Click += Mnu_Fact_GestMat_SaisieBC_Apiculture_Click;
                }
            }
        }

        /// <summary>
        /// Removing the item from its parent menu does not run this setter, so the Click
        /// subscription stays on that item until null or another item is assigned here.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_Apiculture
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_ComEnCours_Apiculture;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_ComEnCours_Apiculture != null)
                {
                    // Even if the item has already been removed from the menu, it still holds the
                    // delegate until this line runs.
                    _Mnu_Fact_GestMat_ComEnCours_Apiculture.Click -= Mnu_Fact_GestMat_ComEnCours_Apiculture_Click;
                }
                _Mnu_Fact_GestMat_ComEnCours_Apiculture = value;
                if (_Mnu_Fact_GestMat_ComEnCours_Apiculture != null)
                {
                    _Mnu_Fact_GestMat_ComEnCours_Apiculture.Click += Mnu_Fact_GestMat_ComEnCours_Apiculture_Click;
                }
            }
        }

        /// <summary>
        /// No item is created on demand: before the first assignment the getter yields null, so
        /// code that enables, hides or clicks this entry needs the setter to have run first.
        /// </summary>
        internal ToolStripMenuItem Mnu_Statistique_DelaiSuiviQual
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Statistique_DelaiSuiviQual;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Statistique_DelaiSuiviQual != null)
                {
                    // Unhooking keys on the item object, so the removal succeeds even if the
                    // item's Text or position in the menu changed after it was wired.
                    _Mnu_Statistique_DelaiSuiviQual.Click -= Mnu_Statistique_DelaiSuiviQual_Click;
                }
                _Mnu_Statistique_DelaiSuiviQual = value;
                if (_Mnu_Statistique_DelaiSuiviQual != null)
                {
                    // The handler is attached only when an item is present; a null assignment
                    // leaves the statistic entry unwired with no exception.
                    _Mnu_Statistique_DelaiSuiviQual.Click += Mnu_Statistique_DelaiSuiviQual_Click;
                }
            }
        }

        /// <summary>
        /// Trace of A, then null, then B: A is unhooked and nothing is attached, then B is attached
        /// with nothing left to unhook. At no point do two items raise this handler.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent != null)
                {
                    // The old value is read under the same lock as the store, so another thread
                    // cannot swap the field between this removal and the assignment below.
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent_Click;
                }
                _Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent = value;
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent_Click;
                }
            }
        }

        /// <summary>
        /// Because Synchronized locks on the form instance, any other code that locks on this same
        /// form object contends with these accessors and can hold them up.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_GestEvents
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_GestEvents;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The first call finds nothing to unhook and goes straight to the store and the
                // addition.
                if (_Mnu_Concours_GestEvents != null)
                {
                    _Mnu_Concours_GestEvents.Click -= Mnu_Concours_GestEvents_Click;
                }
                _Mnu_Concours_GestEvents = value;
                if (_Mnu_Concours_GestEvents != null)
                {
                    _Mnu_Concours_GestEvents.Click += Mnu_Concours_GestEvents_Click;
                }
            }
        }

        /// <summary>
        /// Assigning the same item twice in a row runs -= and then += each time, so it still holds
        /// one subscription from this setter after both assignments.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_GestBovins
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_GestBovins;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Concours_GestBovins != null)
                {
                    _Mnu_Concours_GestBovins.Click -= Mnu_Concours_GestBovins_Click;
                }
                _Mnu_Concours_GestBovins = value;
                // After this block, a click on the stored item runs the handler once, on top of
                // any other handlers attached to that item elsewhere.
                if (_Mnu_Concours_GestBovins != null)
                {
                    _Mnu_Concours_GestBovins.Click += Mnu_Concours_GestBovins_Click;
                }
            }
        }

        /// <summary>
        /// Keep the pairing with one handler per item. If the handler is renamed, both the -= and
        /// the += lines must change together, or a swap leaves the previous item still wired.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_Sections_Param
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_Sections_Param;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Concours_Sections_Param != null)
                {
                    _Mnu_Concours_Sections_Param.Click -= Mnu_Concours_Sections_Param_Click;
                }
                // The store has to come after the removal: if it ran first, the old reference
                // would be lost and the previous item could never be unhooked.
                _Mnu_Concours_Sections_Param = value;
                if (_Mnu_Concours_Sections_Param != null)
                {
                    _Mnu_Concours_Sections_Param.Click += Mnu_Concours_Sections_Param_Click;
                }
            }
        }

        /// <summary>
        /// Step order matters. Unhook using the old reference, then overwrite the field, then hook
        /// the new value. Any other order leaves an item wired to the handler or skips one.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_Sections_Affectations
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_Sections_Affectations;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Concours_Sections_Affectations != null)
                {
                    _Mnu_Concours_Sections_Affectations.Click -= Mnu_Concours_Sections_Affectations_Click;
                }
                // From here on the getter returns the new item, even though the addition below has
                // not yet happened; the lock keeps other accessors from seeing that gap.
                _Mnu_Concours_Sections_Affectations = value;
                if (_Mnu_Concours_Sections_Affectations != null)
                {
                    _Mnu_Concours_Sections_Affectations.Click += Mnu_Concours_Sections_Affectations_Click;
                }
            }
        }

        /// <summary>
        /// The setter never disposes or reparents the item it replaces. Ownership stays with
        /// whatever container holds it, and this property manages only the Click link.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_Panneaux
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_Panneaux;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Concours_Panneaux != null)
                {
                    // This removal affects only this handler; other handlers attached to the same
                    // item by other code are left in place.
                    _Mnu_Concours_Panneaux.Click -= Mnu_Concours_Panneaux_Click;
                }
                _Mnu_Concours_Panneaux = value;
                if (_Mnu_Concours_Panneaux != null)
                {
                    _Mnu_Concours_Panneaux.Click += Mnu_Concours_Panneaux_Click;
                }
            }
        }

        /// <summary>
        /// Because the getter shares the setter's lock, a read made during a swap waits and then
        /// sees the new item already wired, never a stored item that is not yet hooked.
        /// </summary>
        internal ToolStripMenuItem Mnu_Concours_Extractions
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Concours_Extractions;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Concours_Extractions != null)
                {
                    _Mnu_Concours_Extractions.Click -= Mnu_Concours_Extractions_Click;
                }
                // The value is stored whether or not it differs from the current item, since no
                // equality check is made before these steps.
                _Mnu_Concours_Extractions = value;
                if (_Mnu_Concours_Extractions != null)
                {
                    _Mnu_Concours_Extractions.Click += Mnu_Concours_Extractions_Click;
                }
            }
        }

        /// <summary>
        /// The setter changes nothing but the Click subscription. Enabled, Visible and Text are
        /// left as the caller set them on the item.
        /// </summary>
        internal ToolStripMenuItem Mnu_CPL_SuiviImpaye
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_CPL_SuiviImpaye;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_CPL_SuiviImpaye != null)
                {
                    // If the field already holds an item, its subscription from this setter is
                    // dropped here, so that item's clicks stop reaching the handler at once.
                    _Mnu_CPL_SuiviImpaye.Click -= Mnu_CPL_SuiviImpaye_Click;
                }
                _Mnu_CPL_SuiviImpaye = value;
                if (_Mnu_CPL_SuiviImpaye != null)
                {
                    _Mnu_CPL_SuiviImpaye.Click += Mnu_CPL_SuiviImpaye_Click;
                }
            }
        }

        /// <summary>
        /// Being internal, this property lets other classes in the same assembly swap the item, and
        /// the handler moves with it without any extra wiring on their side.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fichier_Autorisations_Utilisateurs
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fichier_Autorisations_Utilisateurs;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fichier_Autorisations_Utilisateurs != null)
                {
                    // Removal must run against the item that is leaving, which is why the field is
                    // read here before it is overwritten.
                    _Mnu_Fichier_Autorisations_Utilisateurs.Click -= Mnu_Fichier_Autorisations_Utilisateurs_Click;
                }
                _Mnu_Fichier_Autorisations_Utilisateurs = value;
                if (_Mnu_Fichier_Autorisations_Utilisateurs != null)
                {
                    _Mnu_Fichier_Autorisations_Utilisateurs.Click += Mnu_Fichier_Autorisations_Utilisateurs_Click;
                }
            }
        }

        /// <summary>
        /// If one item is assigned both here and to another property of this class, it gains both
        /// handlers, so one click runs two actions; each item should go to one property only.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fichier_Autorisations_Profils
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fichier_Autorisations_Profils;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fichier_Autorisations_Profils != null)
                {
                    _Mnu_Fichier_Autorisations_Profils.Click -= Mnu_Fichier_Autorisations_Profils_Click;
                }
                // Replacing the item leaves the other properties and their items untouched; each
                // property tracks its own field and handler alone.
                _Mnu_Fichier_Autorisations_Profils = value;
                if (_Mnu_Fichier_Autorisations_Profils != null)
                {
                    _Mnu_Fichier_Autorisations_Profils.Click += Mnu_Fichier_Autorisations_Profils_Click;
                }
            }
        }

        /// <summary>
        /// The monitor behind Synchronized is reentrant, so code on a thread that already holds
        /// this form's lock can call these accessors without deadlocking.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fichier_Autorisations_SynchroDroits
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fichier_Autorisations_SynchroDroits;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fichier_Autorisations_SynchroDroits != null)
                {
                    // A handler that was not subscribed to the old item is simply not found, and
                    // the removal does nothing.
                    _Mnu_Fichier_Autorisations_SynchroDroits.Click -= Mnu_Fichier_Autorisations_SynchroDroits_Click;
                }
                _Mnu_Fichier_Autorisations_SynchroDroits = value;
                if (_Mnu_Fichier_Autorisations_SynchroDroits != null)
                {
                    _Mnu_Fichier_Autorisations_SynchroDroits.Click += Mnu_Fichier_Autorisations_SynchroDroits_Click;
                }
            }
        }

        /// <summary>
        /// Clicks on an item before it is assigned here reach no handler from this property; wiring
        /// starts only once the setter stores it.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The null test is the only guard on the old value; no check is made that it
                // differs from the incoming item.
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel_Click;
                }
                _Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel = value;
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel_Click;
                }
            }
        }

        /// <summary>
        /// The lock covers only these accessors. The handler runs when Click is raised, outside
        /// this getter and setter, so it does not hold this lock.
        /// </summary>
        internal ToolStripMenuItem Mnu_CPL_SuiviActivite
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_CPL_SuiviActivite;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_CPL_SuiviActivite != null)
                {
                    _Mnu_CPL_SuiviActivite.Click -= Mnu_CPL_SuiviActivite_Click;
                }
                // After this store, the getter returns the new item to every caller.
                _Mnu_CPL_SuiviActivite = value;
                if (_Mnu_CPL_SuiviActivite != null)
                {
                    _Mnu_CPL_SuiviActivite.Click += Mnu_CPL_SuiviActivite_Click;
                }
            }
        }

        /// <summary>
        /// Assigning null works as teardown: the item's Click event holds a delegate whose target
        /// is this form, and unhooking here removes that reference from the item.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Para_OffreService
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_Para_OffreService;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Para_OffreService != null)
                {
                    // Removing a delegate from an event that holds none does nothing, so this line
                    // does no harm after an earlier null assignment.
                    _Mnu_Fact_Para_OffreService.Click -= Mnu_Fact_Para_OffreService_Click;
                }
                _Mnu_Fact_Para_OffreService = value;
                if (_Mnu_Fact_Para_OffreService != null)
                {
                    _Mnu_Fact_Para_OffreService.Click += Mnu_Fact_Para_OffreService_Click;
                }
            }
        }

        /// <summary>
        /// The field is the only source for this entry. The getter neither builds nor looks up an
        /// item, so whatever was last assigned, including null, is what callers get.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_CVB_CPV
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_CVB_CPV;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_CVB_CPV != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_CVB_CPV.Click -= Mnu_Fact_GestMat_SaisieBC_CVB_CPV_Click;
                }
                _Mnu_Fact_GestMat_SaisieBC_CVB_CPV = value;
                if (_Mnu_Fact_GestMat_SaisieBC_CVB_CPV != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_CVB_CPV.Click += Mnu_Fact_GestMat_SaisieBC_CVB_CPV_Click;
                }
            }
        }

        /// <summary>
        /// Trace with two threads: one assigns C while another assigns D. The lock lets C's full
        /// swap finish, then D's unhooks C and hooks D, so D ends up wired and C does not.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_CVB_Conseil
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SaisieBC_CVB_Conseil;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_CVB_Conseil != null)
                {
                    // The removal happens under the lock, so no other setter in this class can add
                    // or remove this handler on the same item in between.
                    _Mnu_Fact_GestMat_SaisieBC_CVB_Conseil.Click -= Mnu_Fact_GestMat_SaisieBC_CVB_Conseil_Click;
                }
                _Mnu_Fact_GestMat_SaisieBC_CVB_Conseil = value;
                if (_Mnu_Fact_GestMat_SaisieBC_CVB_Conseil != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_CVB_Conseil.Click += Mnu_Fact_GestMat_SaisieBC_CVB_Conseil_Click;
                }
            }
        }

        /// <summary>
        /// Event removal compares a delegate's target and method, so the delegate built on this
        /// line for this form matches the one added on an earlier set and removes it.
        /// </summary>
        internal ToolStripMenuItem Mnu_Cheptels_Equarrisseur
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Cheptels_Equarrisseur;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Cheptels_Equarrisseur != null)
                {
                    _Mnu_Cheptels_Equarrisseur.Click -= Mnu_Cheptels_Equarrisseur_Click;
                }
                _Mnu_Cheptels_Equarrisseur = value;
                if (_Mnu_Cheptels_Equarrisseur != null)
                {
                    // A click that arrives after this line runs the handler even if the setter is
                    // still returning; the item is fully wired at this point.
                    _Mnu_Cheptels_Equarrisseur.Click += Mnu_Cheptels_Equarrisseur_Click;
                }
            }
        }

        /// <summary>
        /// Each read and write takes the form's monitor, so reading this property often in a loop
        /// competes with setters on other threads.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia != null)
                {
                    // If this handler had been added to the old item twice by other means, one -=
                    // removes only one of those subscriptions.
                    _Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia.Click -= Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia_Click;
                }
                _Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia = value;
                if (_Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia != null)
                {
                    _Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia.Click += Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia_Click;
                }
            }
        }

        /// <summary>
        /// Wiring for this entry is identical to the others: the handler named below runs only for
        /// the item held in the field at the time of the click.
        /// </summary>
        internal ToolStripMenuItem Mnu_ModeTest_GcCollect
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_ModeTest_GcCollect;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_ModeTest_GcCollect != null)
                {
                    // The old item stays in memory and in its menu after this line; only the
                    // delegate link to this form is removed.
                    _Mnu_ModeTest_GcCollect.Click -= Mnu_ModeTest_GcCollect_Click;
                }
                _Mnu_ModeTest_GcCollect = value;
                if (_Mnu_ModeTest_GcCollect != null)
                {
                    _Mnu_ModeTest_GcCollect.Click += Mnu_ModeTest_GcCollect_Click;
                }
            }
        }

        /// <summary>
        /// Null is a valid value here and the getter returns it unchanged, so callers must test for
        /// null before using Text, Enabled or other members.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SuiviPinceFetTag
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_GestMat_SuiviPinceFetTag;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SuiviPinceFetTag != null)
                {
                    _Mnu_Fact_GestMat_SuiviPinceFetTag.Click -= Mnu_Fact_GestMat_SuiviPinceFetTag_Click;
                }
                _Mnu_Fact_GestMat_SuiviPinceFetTag = value;
                // The condition reads the field just assigned, which equals value, so null
                // assignments stop here with nothing attached.
                if (_Mnu_Fact_GestMat_SuiviPinceFetTag != null)
                {
                    _Mnu_Fact_GestMat_SuiviPinceFetTag.Click += Mnu_Fact_GestMat_SuiviPinceFetTag_Click;
                }
            }
        }

        /// <summary>
        /// Assigning a fresh item re-wires the entry without any change to the handler itself; the
        /// handler needs no knowledge of which item raised Click.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Maintenance_SyncMuse_CAIA
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_Maintenance_SyncMuse_CAIA;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Maintenance_SyncMuse_CAIA != null)
                {
                    // This unhooking keeps a replaced item from triggering this action once a new
                    // item takes its place.
                    _Mnu_Fact_Maintenance_SyncMuse_CAIA.Click -= Mnu_Fact_Maintenance_SyncMuse_CAIA_Click;
                }
                _Mnu_Fact_Maintenance_SyncMuse_CAIA = value;
                if (_Mnu_Fact_Maintenance_SyncMuse_CAIA != null)
                {
                    _Mnu_Fact_Maintenance_SyncMuse_CAIA.Click += Mnu_Fact_Maintenance_SyncMuse_CAIA_Click;
                }
            }
        }

        /// <summary>
        /// The whole setter body runs under one lock acquisition, so another thread never sees the
        /// handler on both items or on neither while a swap is in progress.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_RetraitCvo
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_Cotisation_RetraitCvo;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_RetraitCvo != null)
                {
                    _Mnu_Fact_Cotisation_RetraitCvo.Click -= Mnu_Fact_Cotisation_RetraitCvo_Click;
                }
                _Mnu_Fact_Cotisation_RetraitCvo = value;
                // A null value skips this block, leaving the field null and the previous item
                // already unhooked.
                if (_Mnu_Fact_Cotisation_RetraitCvo != null)
                {
                    _Mnu_Fact_Cotisation_RetraitCvo.Click += Mnu_Fact_Cotisation_RetraitCvo_Click;
                }
            }
        }

        /// <summary>
        /// Same single-item wiring as every other entry: the handler moves to each newly assigned
        /// item and is removed from the one it replaces, with null leaving the entry unwired.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin != null)
                {
                    // Removal runs against the outgoing item before it is lost, so reassigning
                    // this entry never leaves two items calling the handler.
                    _Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin.Click -= Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin_Click;
                }
                _Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin = value;
                if (_Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin != null)
                {
                    // Adding after the store means that, once the lock is released, the field and
                    // the wired item are the same object.
                    _Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin.Click += Mnu_Fact_Cotisation_Init_VerifCotisation_EffectifBovin_Click;
                }
            }
        }
    }
}
