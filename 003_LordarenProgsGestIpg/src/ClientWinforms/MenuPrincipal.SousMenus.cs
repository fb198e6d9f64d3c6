/*
 * Exposes the main form's menu entries as properties, each backed by a field and kept wired to one
 * Click handler of this form. Every setter first detaches the handler from the item it holds, then
 * stores the new item, then attaches the handler to that item, so only the stored item raises into
 * the form. All accessors are marked Synchronized, so they serialise on this form instance and
 * share it as their one lock. Callers must assign through the properties, because a field written
 * directly keeps whatever subscriptions it already had, or none.
 */
using System.ComponentModel.Design;
using System.Data.SqlClient;
using System.Windows;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

using GallaTor;
using GallaTor.Core;
using GallaTor.Winforms.Krypton.Forms;



namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	public sealed partial class MenuPrincipal : BaseForm
	{
        #region "Sous-menu Fichier"

        #region "Eléments du menu"
        /// <summary>
        /// The Quit entry. The setter keeps exactly one Click subscription to
        /// Mnu_Fact_Fichier_Quitter_Click's counterpart, Mnu_Fichier_Quitter_Click, on whichever
        /// item is currently stored. Always assign through this property, not the backing field, or
        /// the handler will not follow the item.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fichier_Quitter
        {
            // The getter takes the same lock as the setter, so a reader never sees the field
            // halfway through a swap. The only work inside the lock is returning the reference.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Until an item is first stored the field is null, so a caller that reads this
                // entry, for instance to toggle Enabled, has to allow for null.
                return _Mnu_Fichier_Quitter;
            }

            // MethodImplOptions.Synchronized on an instance accessor locks on this form instance,
            // so the getter and the setter of every menu property here share the same lock. Any
            // other code that locks on this form will contend with them too.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The handler is detached from the old item before the field changes. Reversing
                // these steps would leave the previous item still raising Click into this form
                // after it has been swapped out.
                if (_Mnu_Fichier_Quitter != null)
                {
                    // Event removal matches delegates by target instance and method, so the
                    // delegate built here removes the one added by an earlier call even though it
                    // is a separate object.
                    _Mnu_Fichier_Quitter.Click -= Mnu_Fichier_Quitter_Click;
                }

                // This assignment must sit between the detach and the attach. Assigning the same
                // instance again detaches and then reattaches, so the item ends up with exactly
                // one subscription rather than two.
                _Mnu_Fichier_Quitter = value;
                // A null value is allowed and simply leaves the field cleared with no handler
                // attached. That is how an entry is unwired.
                if (_Mnu_Fichier_Quitter != null)
                {
                    // The handler itself runs later, when the item raises Click, and outside this
                    // lock; the lock covers only the swap of the field and its subscription.
                    _Mnu_Fichier_Quitter.Click += Mnu_Fichier_Quitter_Click;
                }
            }
        }
        #endregion
        #endregion

        #region "Sous-menu Editions"

        #region "Eléments du menu"
        /// <summary>
        /// Mass printout entry under the printouts submenu. It follows the same detach, assign,
        /// attach rule as every property in this file. Writing to _Mnu_Edit_EditMasse directly
        /// would bypass the wiring.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_EditMasse
        {
            // Monitor locks are reentrant, so code on a thread that already holds this form's lock
            // can read this property without blocking itself.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Edit_EditMasse;
            }

            // Trace: store item A and A's Click list gets the handler once; store item B and A
            // loses it while B gains it; store A again and B loses it while A gains it back.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Without this detach, replacing the item and later reassigning the first one
                // would subscribe Mnu_Edit_EditMasse_Click twice, and one click would run it
                // twice.
                if (_Mnu_Edit_EditMasse != null)
                {
                    // If the old item does not carry this delegate, the removal does nothing and
                    // raises no error, so the step can run on every assignment without a prior
                    // check.
                    _Mnu_Edit_EditMasse.Click -= Mnu_Edit_EditMasse_Click;
                }

                // Between this line and the attach below, the field already holds the new item
                // while neither item is wired; because readers take the same lock, none of them
                // can observe that state.
                _Mnu_Edit_EditMasse = value;
                // This second test cannot be dropped: storing null is allowed, and subscribing
                // through a null field would throw a NullReferenceException.
                if (_Mnu_Edit_EditMasse != null)
                {
                    // ToolStripItem.PerformClick raises this same Click event, so triggering the
                    // entry from code reaches Mnu_Edit_EditMasse_Click only when the item was
                    // stored through this property.
                    _Mnu_Edit_EditMasse.Click += Mnu_Edit_EditMasse_Click;
                }
            }
        }

        /// <summary>
        /// Single printout entry. Each assignment moves the Click subscription to the new item.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_EditPonctuelle
        {
            // Because every accessor here locks the whole form, a thread running any menu setter
            // holds up reads of all these properties on other threads until it returns, not just
            // reads of this one.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Edit_EditPonctuelle;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Edit_EditPonctuelle != null)
                {
                    _Mnu_Edit_EditPonctuelle.Click -= Mnu_Edit_EditPonctuelle_Click;
                }

                // After a null store, Mnu_Edit_EditPonctuelle reads as null, so code that later
                // touches the entry must check for it first.
                _Mnu_Edit_EditPonctuelle = value;
                if (_Mnu_Edit_EditPonctuelle != null)
                {
                    _Mnu_Edit_EditPonctuelle.Click += Mnu_Edit_EditPonctuelle_Click;
                }
            }
        }

        /// <summary>
        /// History entry of the printouts submenu. It is distinct from
        /// Mnu_Fact_GestionEditions_HistoEdit, which has its own field and its own handler.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_HistoEdit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Edit_HistoEdit;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Edit_HistoEdit != null)
                {
                    // The detach works on the current field value, not on value, so it is always
                    // the item being replaced that loses the handler, whatever the caller passes
                    // in.
                    _Mnu_Edit_HistoEdit.Click -= Mnu_Edit_HistoEdit_Click;
                }

                _Mnu_Edit_HistoEdit = value;
                if (_Mnu_Edit_HistoEdit != null)
                {
                    // Subscriptions are kept per property, so if the same item were stored both
                    // here and in Mnu_Fact_GestionEditions_HistoEdit, it would carry both handlers
                    // and one click would run both.
                    _Mnu_Edit_HistoEdit.Click += Mnu_Edit_HistoEdit_Click;
                }
            }
        }

        #endregion
        #endregion

        #region "Sous-menu Aide"

        #region "Eléments du menu"
        /// <summary>
        /// About entry. The null checks on both sides make the first assignment, when the field is
        /// still null, and a later clearing assignment both valid.
        /// </summary>
        internal ToolStripMenuItem Mnu_Help_APropos
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Every read returns the same reference until the setter runs again, so callers
                // may compare it by identity with an item they hold.
                return _Mnu_Help_APropos;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Help_APropos != null)
                {
                    _Mnu_Help_APropos.Click -= Mnu_Help_APropos_Click;
                }

                _Mnu_Help_APropos = value;
                if (_Mnu_Help_APropos != null)
                {
                    // While attached, the item's Click list holds a delegate that points back to
                    // this form, so the item keeps the form reachable until a later assignment
                    // detaches it.
                    _Mnu_Help_APropos.Click += Mnu_Help_APropos_Click;
                }
            }
        }
        #endregion

        #endregion


        #region "Edition/Relance"

        #region "Eléments du menu"
        /// <summary>
        /// Reminder entry. Only the item currently stored in _Mnu_Edit_Relance is wired to
        /// Mnu_Edit_Relance_Click.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_Relance
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Edit_Relance;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Edit_Relance != null)
                {
                    // Only the delegate this setter added is removed; any other Click subscribers
                    // on the old item stay in place.
                    _Mnu_Edit_Relance.Click -= Mnu_Edit_Relance_Click;
                }

                _Mnu_Edit_Relance = value;
                if (_Mnu_Edit_Relance != null)
                {
                    // An item that was replaced no longer reaches Mnu_Edit_Relance_Click, even if
                    // it is still shown and clicked.
                    _Mnu_Edit_Relance.Click += Mnu_Edit_Relance_Click;
                }
            }
        }

        /// <summary>
        /// Replies management entry, wired in the same way to Mnu_Edit_GestionReponses_Click.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_GestionReponses
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // The getter hands back the item only; whether clicking it reaches
                // Mnu_Edit_GestionReponses_Click depends on it having been stored through the
                // setter.
                return _Mnu_Edit_GestionReponses;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Edit_GestionReponses != null)
                {
                    _Mnu_Edit_GestionReponses.Click -= Mnu_Edit_GestionReponses_Click;
                }

                // Every path that attaches first detaches from the stored item, so any one item
                // carries at most one copy of Mnu_Edit_GestionReponses_Click from this setter.
                _Mnu_Edit_GestionReponses = value;
                if (_Mnu_Edit_GestionReponses != null)
                {
                    // The setter does not place the item in any menu strip; an item wired here but
                    // never shown can be triggered only from code, not clicked by the user.
                    _Mnu_Edit_GestionReponses.Click += Mnu_Edit_GestionReponses_Click;
                }
            }
        }

        #endregion
        #endregion


        #region "Sous-menu Facturation"

        #region "Eléments du menu"
        /// <summary>
        /// Dues payment validation entry. Swapping the item moves the handler to it. The previous
        /// item keeps no reference to this form through Click.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_ValidationPaiement
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Returns the validation item or null; nothing here creates a default item on
                // demand.
                return _Mnu_Fact_Cotisation_ValidationPaiement;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_ValidationPaiement != null)
                {
                    _Mnu_Fact_Cotisation_ValidationPaiement.Click -= Mnu_Fact_Cotisation_ValidationPaiement_Click;
                }

                _Mnu_Fact_Cotisation_ValidationPaiement = value;
                if (_Mnu_Fact_Cotisation_ValidationPaiement != null)
                {
                    // When the item already stored is assigned again, the removal above and this
                    // add move Mnu_Fact_Cotisation_ValidationPaiement_Click to the end of its
                    // Click list, after any subscribers added since.
                    _Mnu_Fact_Cotisation_ValidationPaiement.Click += Mnu_Fact_Cotisation_ValidationPaiement_Click;
                }
            }
        }

        /// <summary>
        /// Payment slips entry for dues.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_Bordereaux
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_Cotisation_Bordereaux;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_Bordereaux != null)
                {
                    // The replaced item is neither removed from its menu nor disposed here; if it
                    // is still shown it stays clickable but no longer runs
                    // Mnu_Fact_Cotisation_Bordereaux_Click.
                    _Mnu_Fact_Cotisation_Bordereaux.Click -= Mnu_Fact_Cotisation_Bordereaux_Click;
                }

                _Mnu_Fact_Cotisation_Bordereaux = value;
                if (_Mnu_Fact_Cotisation_Bordereaux != null)
                {
                    _Mnu_Fact_Cotisation_Bordereaux.Click += Mnu_Fact_Cotisation_Bordereaux_Click;
                }
            }
        }

        /// <summary>
        /// Breeder account entry under billing.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_CompteEleveur
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Reads of Mnu_Fact_CompteEleveur wait while any menu setter of this form runs on
                // another thread, then return the item stored last.
                return _Mnu_Fact_CompteEleveur;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_CompteEleveur != null)
                {
                    // Until this removal, a click on the old item still runs
                    // Mnu_Fact_CompteEleveur_Click; afterwards only the item stored below will.
                    _Mnu_Fact_CompteEleveur.Click -= Mnu_Fact_CompteEleveur_Click;
                }

                // Right after this line the field equals value, so the test below is in effect a
                // null test on the caller's argument.
                _Mnu_Fact_CompteEleveur = value;
                if (_Mnu_Fact_CompteEleveur != null)
                {
                    _Mnu_Fact_CompteEleveur.Click += Mnu_Fact_CompteEleveur_Click;
                }
            }
        }

        /// <summary>
        /// Dues extraction entry of the dues setup group. Its handler is separate from the billing
        /// run entry that follows.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_ExtractCotisation
        {
            // The property is internal, so other types in this assembly may swap the item, and
            // they get the same detach and attach as long as they go through this setter.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_Cotisation_Init_ExtractCotisation;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_Init_ExtractCotisation != null)
                {
                    _Mnu_Fact_Cotisation_Init_ExtractCotisation.Click -= Mnu_Fact_Cotisation_Init_ExtractCotisation_Click;
                }

                _Mnu_Fact_Cotisation_Init_ExtractCotisation = value;
                if (_Mnu_Fact_Cotisation_Init_ExtractCotisation != null)
                {
                    // Mnu_Fact_Cotisation_Init_ExtractCotisation_Click is attached only to the
                    // stored item; a second item built for the same entry stays unwired unless it
                    // is assigned here.
                    _Mnu_Fact_Cotisation_Init_ExtractCotisation.Click += Mnu_Fact_Cotisation_Init_ExtractCotisation_Click;
                }
            }
        }

        /// <summary>
        /// Dues billing run entry of the dues setup group.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_MiseEnFact
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_Cotisation_Init_MiseEnFact;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Cotisation_Init_MiseEnFact != null)
                {
                    _Mnu_Fact_Cotisation_Init_MiseEnFact.Click -= Mnu_Fact_Cotisation_Init_MiseEnFact_Click;
                }

                // Example: with item C stored, assigning null takes the handler off C, stores
                // null, and the test below skips the attach, so no item is wired to
                // Mnu_Fact_Cotisation_Init_MiseEnFact_Click.
                _Mnu_Fact_Cotisation_Init_MiseEnFact = value;
                if (_Mnu_Fact_Cotisation_Init_MiseEnFact != null)
                {
                    _Mnu_Fact_Cotisation_Init_MiseEnFact.Click += Mnu_Fact_Cotisation_Init_MiseEnFact_Click;
                }
            }
        }

        /// <summary>
        /// Rates settings entry.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Para_Tarifs
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_Para_Tarifs;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Para_Tarifs != null)
                {
                    _Mnu_Fact_Para_Tarifs.Click -= Mnu_Fact_Para_Tarifs_Click;
                }

                _Mnu_Fact_Para_Tarifs = value;
                if (_Mnu_Fact_Para_Tarifs != null)
                {
                    // From here until the next assignment, each click on the stored item runs
                    // Mnu_Fact_Para_Tarifs_Click once, unless other code subscribed it again.
                    _Mnu_Fact_Para_Tarifs.Click += Mnu_Fact_Para_Tarifs_Click;
                }
            }
        }

        /// <summary>
        /// Status recalculation entry of the billing maintenance group.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Maintenance_RecalculStatut
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Before any item is stored, Mnu_Fact_Maintenance_RecalculStatut returns null and
                // this class has wired no item to the status recalculation handler.
                return _Mnu_Fact_Maintenance_RecalculStatut;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_Maintenance_RecalculStatut != null)
                {
                    _Mnu_Fact_Maintenance_RecalculStatut.Click -= Mnu_Fact_Maintenance_RecalculStatut_Click;
                }

                _Mnu_Fact_Maintenance_RecalculStatut = value;
                if (_Mnu_Fact_Maintenance_RecalculStatut != null)
                {
                    // An exception from the handler surfaces when Click is raised, not here; this
                    // setter only adds the delegate and returns.
                    _Mnu_Fact_Maintenance_RecalculStatut.Click += Mnu_Fact_Maintenance_RecalculStatut_Click;
                }
            }
        }


        #endregion
        #endregion

        #region "Sous-menu Statistiques"

        #region "Eléments du menu"
        /// <summary>
        /// Stock-by-category extraction entry under statistics.
        /// </summary>
        internal ToolStripMenuItem Mnu_Statistique_EffCategorie_ExtractEffectif
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Statistique_EffCategorie_ExtractEffectif;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Statistique_EffCategorie_ExtractEffectif != null)
                {
                    // Removing before storing keeps
                    // Mnu_Statistique_EffCategorie_ExtractEffectif_Click from firing for an item
                    // the getter no longer returns.
                    _Mnu_Statistique_EffCategorie_ExtractEffectif.Click -= Mnu_Statistique_EffCategorie_ExtractEffectif_Click;
                }

                _Mnu_Statistique_EffCategorie_ExtractEffectif = value;
                if (_Mnu_Statistique_EffCategorie_ExtractEffectif != null)
                {
                    _Mnu_Statistique_EffCategorie_ExtractEffectif.Click += Mnu_Statistique_EffCategorie_ExtractEffectif_Click;
                }
            }
        }

        /// <summary>
        /// Breeders-by-commune list entry under statistics. Note that the prefix here is
        /// Mnu_Statistiques, plural, while the entry above uses Mnu_Statistique; each property uses
        /// its own name as it stands.
        /// </summary>
        internal ToolStripMenuItem Mnu_Statistiques_ListeElevCommune
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Statistiques_ListeElevCommune;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Statistiques_ListeElevCommune != null)
                {
                    // The detach and the attach name the same method, so a change of handler has
                    // to be made in both lines, or the removal would stop matching what the add
                    // put on.
                    _Mnu_Statistiques_ListeElevCommune.Click -= Mnu_Statistiques_ListeElevCommune_Click;
                }

                _Mnu_Statistiques_ListeElevCommune = value;
                if (_Mnu_Statistiques_ListeElevCommune != null)
                {
                    _Mnu_Statistiques_ListeElevCommune.Click += Mnu_Statistiques_ListeElevCommune_Click;
                }
            }
        }

        #endregion

        #endregion


        #region "Edition/Masse"

        #region "Eléments du menu"
        /// <summary>
        /// Mass printout entry under billing printouts management. It is a different item and
        /// handler from Mnu_Edit_EditMasse.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestionEditions_EditMasse
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestionEditions_EditMasse;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestionEditions_EditMasse != null)
                {
                    _Mnu_Fact_GestionEditions_EditMasse.Click -= Mnu_Fact_GestionEditions_EditMasse_Click;
                }

                // Example: stored item M1, assign M2: M1 loses
                // Mnu_Fact_GestionEditions_EditMasse_Click, the field becomes M2, and M2 gains it,
                // while the item held by Mnu_Edit_EditMasse is not touched.
                _Mnu_Fact_GestionEditions_EditMasse = value;
                if (_Mnu_Fact_GestionEditions_EditMasse != null)
                {
                    _Mnu_Fact_GestionEditions_EditMasse.Click += Mnu_Fact_GestionEditions_EditMasse_Click;
                }
            }
        }

        /// <summary>
        /// Reminder printout entry under billing printouts management.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestionEditions_EditRappel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Reminder printouts here and Mnu_Edit_Relance are separate entries; reading this
                // one says nothing about which item the other holds.
                return _Mnu_Fact_GestionEditions_EditRappel;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestionEditions_EditRappel != null)
                {
                    _Mnu_Fact_GestionEditions_EditRappel.Click -= Mnu_Fact_GestionEditions_EditRappel_Click;
                }

                _Mnu_Fact_GestionEditions_EditRappel = value;
                if (_Mnu_Fact_GestionEditions_EditRappel != null)
                {
                    // The item is wired whether or not it is enabled or visible; Enabled and
                    // Visible decide only whether the user can click it.
                    _Mnu_Fact_GestionEditions_EditRappel.Click += Mnu_Fact_GestionEditions_EditRappel_Click;
                }
            }
        }

        /// <summary>
        /// Printout history entry under billing printouts management.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestionEditions_HistoEdit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestionEditions_HistoEdit;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestionEditions_HistoEdit != null)
                {
                    _Mnu_Fact_GestionEditions_HistoEdit.Click -= Mnu_Fact_GestionEditions_HistoEdit_Click;
                }

                // This field is independent of _Mnu_Edit_HistoEdit; assigning here never changes
                // which item Mnu_Edit_HistoEdit_Click is attached to.
                _Mnu_Fact_GestionEditions_HistoEdit = value;
                if (_Mnu_Fact_GestionEditions_HistoEdit != null)
                {
                    _Mnu_Fact_GestionEditions_HistoEdit.Click += Mnu_Fact_GestionEditions_HistoEdit_Click;
                }
            }
        }

        #endregion
        #endregion

        #region "Material facturation/Saisie BC ou CAP/Ovins"

        #region "Eléments du menu"
        /// <summary>
        /// Order entry for sheep and goats, PTGT variant. It pairs with the NA and AppTech entries,
        /// and each of these has its own handler.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT != null)
                {
                    // Each of the three order entries detaches only its own handler, so swapping
                    // the PTGT item leaves the NA and AppTech wiring untouched.
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT_Click;
                }

                _Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT = value;
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT_Click;
                }
            }
        }

        /// <summary>
        /// Order entry for sheep and goats, NA variant.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_NA
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_SaisieBC_OvCap_NA;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_NA != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_NA.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_NA_Click;
                }

                _Mnu_Fact_GestMat_SaisieBC_OvCap_NA = value;
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_NA != null)
                {
                    // Attaching after the store means that by the time
                    // Mnu_Fact_GestMat_SaisieBC_OvCap_NA_Click can first fire from this item, the
                    // getter already returns that item.
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_NA.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_NA_Click;
                }
            }
        }

        #endregion
        #endregion

        #region "Material facturation/Commandes en cours/Bovins"

        #region "Eléments du menu"
        /// <summary>
        /// Pending orders entry for cattle.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_Bovins
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_ComEnCours_Bovins;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_ComEnCours_Bovins != null)
                {
                    // Swapping the cattle item does not affect Mnu_Fact_GestMat_ComEnCours_OC; the
                    // two pending-orders entries keep separate fields and handlers.
                    _Mnu_Fact_GestMat_ComEnCours_Bovins.Click -= Mnu_Fact_GestMat_ComEnCours_Bovins_Click;
                }

                _Mnu_Fact_GestMat_ComEnCours_Bovins = value;
                if (_Mnu_Fact_GestMat_ComEnCours_Bovins != null)
                {
                    _Mnu_Fact_GestMat_ComEnCours_Bovins.Click += Mnu_Fact_GestMat_ComEnCours_Bovins_Click;
                }
            }
        }
        #endregion
        #endregion

        #region "Material facturation/Commandes en cours/Ovins et Caprins"

        #region "Eléments du menu"
        /// <summary>
        /// Pending orders entry for sheep and goats.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_OC
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_ComEnCours_OC;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_ComEnCours_OC != null)
                {
                    // Should this removal throw, the field keeps the old item and the new one
                    // stays unwired, since the assignment below is never reached.
                    _Mnu_Fact_GestMat_ComEnCours_OC.Click -= Mnu_Fact_GestMat_ComEnCours_OC_Click;
                }

                _Mnu_Fact_GestMat_ComEnCours_OC = value;
                if (_Mnu_Fact_GestMat_ComEnCours_OC != null)
                {
                    _Mnu_Fact_GestMat_ComEnCours_OC.Click += Mnu_Fact_GestMat_ComEnCours_OC_Click;
                }
            }
        }
        #endregion
        #endregion

        #region "Material facturation/Lot de commandes et facturation"

        #region "Eléments du menu"
        /// <summary>
        /// Order batch and billing entry.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_LotCommandes
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_LotCommandes;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_LotCommandes != null)
                {
                    _Mnu_Fact_GestMat_LotCommandes.Click -= Mnu_Fact_GestMat_LotCommandes_Click;
                }

                // The lock is released only when the setter returns, so two threads assigning
                // different items run one after the other, and whichever runs last decides which
                // item is wired.
                _Mnu_Fact_GestMat_LotCommandes = value;
                if (_Mnu_Fact_GestMat_LotCommandes != null)
                {
                    _Mnu_Fact_GestMat_LotCommandes.Click += Mnu_Fact_GestMat_LotCommandes_Click;
                }
            }
        }
        #endregion
        #endregion


        #region "Material facturation/Histo Editions Commandes"

        #region "Eléments du menu"
        /// <summary>
        /// Order printout history entry under equipment billing.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_HistoEditions
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_HistoEditions;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_HistoEditions != null)
                {
                    // Mnu_Edit_HistoEdit and Mnu_Fact_GestionEditions_HistoEdit also hold history
                    // items; each has its own field, so this swap touches only the order printout
                    // history entry.
                    _Mnu_Fact_GestMat_HistoEditions.Click -= Mnu_Fact_GestMat_HistoEditions_Click;
                }

                _Mnu_Fact_GestMat_HistoEditions = value;
                if (_Mnu_Fact_GestMat_HistoEditions != null)
                {
                    _Mnu_Fact_GestMat_HistoEditions.Click += Mnu_Fact_GestMat_HistoEditions_Click;
                }
            }
        }
        #endregion
        #endregion


        #region "Gestion Liaison Services-Bourse aux longes"

        #region "Eléments du menu"
        /// <summary>
        /// Items-to-bill entry of the services and accounting link.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Callers get the stored item itself, so changes such as Text or Enabled made
                // through the returned reference apply to that item directly.
                return _Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer.Click -= Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer_Click;
                }

                _Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer = value;
                if (_Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer.Click += Mnu_Fact_LiaisonServicesComptaCARA_EltsAFacturer_Click;
                }
            }
        }

        /// <summary>
        /// Billing requests management entry of the services and accounting link.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact.Click -= Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact_Click;
                }

                _Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact = value;
                if (_Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact != null)
                {
                    // The delegate is bound to this form instance, so the handler runs against
                    // this form's state even when the assignment is made by another type in the
                    // assembly.
                    _Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact.Click += Mnu_Fact_LiaisonServicesComptaCARA_GestDemFact_Click;
                }
            }
        }

        /// <summary>
        /// Payment batch management entry of the services and accounting link.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie.Click -= Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie_Click;
                }

                // Assigning null here and then an item behaves like a first assignment: nothing to
                // detach, then one attach.
                _Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie = value;
                if (_Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie.Click += Mnu_Fact_LiaisonServicesComptaCARA_GestLotPaie_Click;
                }
            }
        }
        #endregion
        #endregion

        #region "BC Herbe-Option libre"

        #region "Eléments du menu"
        /// <summary>
        /// AppTech order entry. It sits in its own region but uses the same SaisieBC_OvCap prefix
        /// as the PTGT and NA entries.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech != null)
                {
                    // Though named like the PTGT and NA entries, this property detaches and
                    // attaches only Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech_Click.
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech_Click;
                }

                _Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech = value;
                if (_Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech != null)
                {
                    _Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech_Click;
                }
            }
        }
        #endregion

        #endregion

        #region "Services-Comptabilité-CARA Eléments Relvé de fact"

        #region "Eléments du menu"
        /// <summary>
        /// Accounting number search entry of the services and accounting link. Like every property
        /// above, assigning null detaches the handler and leaves the field null.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                // Two reads in a row can return different items if another thread assigns in
                // between, so a caller that needs one item throughout should read it once into a
                // local.
                return _Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta != null)
                {
                    _Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta.Click -= Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta_Click;
                }

                _Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta = value;
                if (_Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta != null)
                {
                    // A new entry added alongside these would need the same Synchronized attribute
                    // and the same detach, store and attach order to share these guarantees.
                    _Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta.Click += Mnu_Fact_LiaisonServicesComptaCARA_RechNumCompta_Click;
                }
            }
        }
        #endregion

        #endregion

    }
}
