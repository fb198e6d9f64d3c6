/*
 * Wires the main form's menu items to their event handlers through properties, so that replacing
 * an item behind a property also moves its subscription. Each property reads and writes a matching
 * backing field. The setter unsubscribes the handler from the item it holds, stores the new item,
 * and subscribes the same handler to it when it is not null. Most items subscribe to Click; the
 * two test-mode toggles subscribe to CheckedChanged. Every accessor is marked Synchronized, so all
 * of them take the lock on the form instance and run one at a time.
 */
using System.Runtime.CompilerServices;
using System.Security.Policy;
using System.Windows.Forms;

using GallaTor.Winforms.Krypton.Forms;


using ComponentFactory.Krypton.Toolkit;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    public sealed partial class MenuPrincipal : BaseForm
    {
        /// <summary>
        /// The setter works in a fixed order: detach from the old item, store the value, then
        /// attach to it. If the field were overwritten first, the old item would keep calling the
        /// handler and could no longer be reached to unsubscribe it. The null checks on both sides
        /// let the property start empty and be cleared without throwing.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage != null) { _Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage.Click -= Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage_Click; } _Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage = value; if (_Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage != null) { _Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage.Click += Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage_Click; } } }
        /// <summary>
        /// For example, set this property to item A and then to item B. The first call finds a null
        /// field, stores A and attaches the handler to A. The second call detaches the handler from
        /// A, stores B and attaches it to B. After that, clicking A no longer runs the handler.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage != null) { _Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage.Click -= Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage_Click; } _Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage = value; if (_Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage != null) { _Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage.Click += Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage_Click; } } }
        /// <summary>
        /// Setting the property again to the item it already holds removes the handler and then
        /// adds it back. The item therefore ends with one subscription from this property, not two,
        /// and the handler runs once per click instead of twice.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ControleMAT { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_ControleMAT; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_ControleMAT != null) { _Mnu_Fact_GestMat_SaisieBC_ControleMAT.Click -= Mnu_Fact_GestMat_SaisieBC_ControleMAT_Click; } _Mnu_Fact_GestMat_SaisieBC_ControleMAT = value; if (_Mnu_Fact_GestMat_SaisieBC_ControleMAT != null) { _Mnu_Fact_GestMat_SaisieBC_ControleMAT.Click += Mnu_Fact_GestMat_SaisieBC_ControleMAT_Click; } } }
        /// <summary>
        /// Setting this property to null detaches the handler from the current item and leaves the
        /// field null. Nothing is attached, and the getter then returns null, so callers that read
        /// it must allow for that.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_ControleMAT { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_ControleMAT; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_ControleMAT != null) { _Mnu_Fact_GestMat_ComEnCours_ControleMAT.Click -= Mnu_Fact_GestMat_ComEnCours_ControleMAT_Click; } _Mnu_Fact_GestMat_ComEnCours_ControleMAT = value; if (_Mnu_Fact_GestMat_ComEnCours_ControleMAT != null) { _Mnu_Fact_GestMat_ComEnCours_ControleMAT.Click += Mnu_Fact_GestMat_ComEnCours_ControleMAT_Click; } } }
        /// <summary>
        /// With MethodImplOptions.Synchronized on instance accessors, the lock is taken on the form
        /// object itself. Reads and writes of every property here are therefore serialized against
        /// each other and against any other code that locks the same form instance.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_ControleLait { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_ControleLait; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_ControleLait != null) { _Mnu_Fact_GestMat_ComEnCours_ControleLait.Click -= Mnu_Fact_GestMat_ComEnCours_ControleLait_Click; } _Mnu_Fact_GestMat_ComEnCours_ControleLait = value; if (_Mnu_Fact_GestMat_ComEnCours_ControleLait != null) { _Mnu_Fact_GestMat_ComEnCours_ControleLait.Click += Mnu_Fact_GestMat_ComEnCours_ControleLait_Click; } } }
        /// <summary>
        /// This item sits under a different menu branch from the GestMat entries above, but the
        /// accessors are the same. Its handler follows the item held in the field and not any
        /// earlier instance.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestionEditions_GestionReponses { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestionEditions_GestionReponses; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestionEditions_GestionReponses != null) { _Mnu_Fact_GestionEditions_GestionReponses.Click -= Mnu_Fact_GestionEditions_GestionReponses_Click; } _Mnu_Fact_GestionEditions_GestionReponses = value; if (_Mnu_Fact_GestionEditions_GestionReponses != null) { _Mnu_Fact_GestionEditions_GestionReponses.Click += Mnu_Fact_GestionEditions_GestionReponses_Click; } } }

        /// <summary>
        /// Each property is tied to exactly one handler, named after the property with a _Click
        /// suffix. Renaming the property or the handler means editing both the unsubscribe and
        /// subscribe lines, or the pair stops matching.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_EstElevage { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_EstElevage; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_EstElevage != null) { _Mnu_Fact_GestMat_SaisieBC_EstElevage.Click -= Mnu_Fact_GestMat_SaisieBC_EstElevage_Click; } _Mnu_Fact_GestMat_SaisieBC_EstElevage = value; if (_Mnu_Fact_GestMat_SaisieBC_EstElevage != null) { _Mnu_Fact_GestMat_SaisieBC_EstElevage.Click += Mnu_Fact_GestMat_SaisieBC_EstElevage_Click; } } }
        /// <summary>
        /// The remove happens before the field changes, so the old item drops the exact handler
        /// delegate this property attached earlier.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_ECB { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_ECB; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_ECB != null) { _Mnu_Fact_GestMat_ComEnCours_ECB.Click -= Mnu_Fact_GestMat_ComEnCours_ECB_Click; } _Mnu_Fact_GestMat_ComEnCours_ECB = value; if (_Mnu_Fact_GestMat_ComEnCours_ECB != null) { _Mnu_Fact_GestMat_ComEnCours_ECB.Click += Mnu_Fact_GestMat_ComEnCours_ECB_Click; } } }
        /// <summary>
        /// The ComEnCours variant has its own field and handler, separate from the SaisieBC one.
        /// Replacing one of the two items leaves the other's subscription as it was.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_EstElevage { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_EstElevage; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_EstElevage != null) { _Mnu_Fact_GestMat_ComEnCours_EstElevage.Click -= Mnu_Fact_GestMat_ComEnCours_EstElevage_Click; } _Mnu_Fact_GestMat_ComEnCours_EstElevage = value; if (_Mnu_Fact_GestMat_ComEnCours_EstElevage != null) { _Mnu_Fact_GestMat_ComEnCours_EstElevage.Click += Mnu_Fact_GestMat_ComEnCours_EstElevage_Click; } } }

        /// <summary>
        /// The getter does no work beyond returning the backing field under the instance lock.
        /// Reading the property never attaches or detaches anything.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Maintenance_TraitementsDivers { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_Maintenance_TraitementsDivers; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_Maintenance_TraitementsDivers != null) { _Mnu_Fact_Maintenance_TraitementsDivers.Click -= Mnu_Fact_Maintenance_TraitementsDivers_Click; } _Mnu_Fact_Maintenance_TraitementsDivers = value; if (_Mnu_Fact_Maintenance_TraitementsDivers != null) { _Mnu_Fact_Maintenance_TraitementsDivers.Click += Mnu_Fact_Maintenance_TraitementsDivers_Click; } } }
        /// <summary>
        /// The OvCap entries come as a BS and TT pair, with separate fields and handlers. Each
        /// setter only touches the subscription of its own item.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_BS { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_OvCap_BS; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_OvCap_BS != null) { _Mnu_Fact_GestMat_SaisieBC_OvCap_BS.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_BS_Click; } _Mnu_Fact_GestMat_SaisieBC_OvCap_BS = value; if (_Mnu_Fact_GestMat_SaisieBC_OvCap_BS != null) { _Mnu_Fact_GestMat_SaisieBC_OvCap_BS.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_BS_Click; } } }
        /// <summary>
        /// This is the second OvCap entry, and it follows the same detach, store, attach order.
        /// Replacing it has no effect on the BS item above.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_OvCap_TT { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_OvCap_TT; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_OvCap_TT != null) { _Mnu_Fact_GestMat_SaisieBC_OvCap_TT.Click -= Mnu_Fact_GestMat_SaisieBC_OvCap_TT_Click; } _Mnu_Fact_GestMat_SaisieBC_OvCap_TT = value; if (_Mnu_Fact_GestMat_SaisieBC_OvCap_TT != null) { _Mnu_Fact_GestMat_SaisieBC_OvCap_TT.Click += Mnu_Fact_GestMat_SaisieBC_OvCap_TT_Click; } } }

        /// <summary>
        /// This toggle subscribes to CheckedChanged instead of Click, so its handler runs whenever
        /// Checked changes value. That includes changes made in code by setting Checked, not just
        /// those made from the menu.
        /// </summary>
        internal ToolStripMenuItem Mnu_ModeTest_Printing { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_ModeTest_Printing; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_ModeTest_Printing != null) { _Mnu_ModeTest_Printing.CheckedChanged -= Mnu_ModeTest_Printing_CheckedChanged; } _Mnu_ModeTest_Printing = value; if (_Mnu_ModeTest_Printing != null) { _Mnu_ModeTest_Printing.CheckedChanged += Mnu_ModeTest_Printing_CheckedChanged; } } }
        /// <summary>
        /// Swapping in a new item does not raise CheckedChanged on it. If the new item is already
        /// checked, the handler is not told about that state until Checked next changes.
        /// </summary>
        internal ToolStripMenuItem Mnu_ModeTest_Historiser { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_ModeTest_Historiser; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_ModeTest_Historiser != null) { _Mnu_ModeTest_Historiser.CheckedChanged -= Mnu_ModeTest_Historiser_CheckedChanged; } _Mnu_ModeTest_Historiser = value; if (_Mnu_ModeTest_Historiser != null) { _Mnu_ModeTest_Historiser.CheckedChanged += Mnu_ModeTest_Historiser_CheckedChanged; } } }

        /// <summary>
        /// This is the first of two ECB entries under SaisieBC, each with its own handler. A null
        /// value clears only this item's subscription.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation != null) { _Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation.Click -= Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation_Click; } _Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation = value; if (_Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation != null) { _Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation.Click += Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation_Click; } } }
        /// <summary>
        /// The AnalyseADN entry has the same accessors as the Cotisation entry above it. The two
        /// are independent, so clearing one leaves the other attached.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN != null) { _Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN.Click -= Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN_Click; } _Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN = value; if (_Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN != null) { _Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN.Click += Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN_Click; } } }

        /// <summary>
        /// This item sits under the Edit menu and not under Fact, but it is wired the same way. Its
        /// Click reaches the handler only while this property holds it.
        /// </summary>
        internal ToolStripMenuItem Mnu_Edit_ReloadEditInDatabase { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Edit_ReloadEditInDatabase; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Edit_ReloadEditInDatabase != null) { _Mnu_Edit_ReloadEditInDatabase.Click -= Mnu_Edit_ReloadEditInDatabase_Click; } _Mnu_Edit_ReloadEditInDatabase = value; if (_Mnu_Edit_ReloadEditInDatabase != null) { _Mnu_Edit_ReloadEditInDatabase.Click += Mnu_Edit_ReloadEditInDatabase_Click; } } }
        /// <summary>
        /// This item is under the Help menu. Its single handler is attached only while the item is
        /// stored in this property.
        /// </summary>
        internal ToolStripMenuItem Mnu_Help_Correctifs { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Help_Correctifs; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Help_Correctifs != null) { _Mnu_Help_Correctifs.Click -= Mnu_Help_Correctifs_Click; } _Mnu_Help_Correctifs = value; if (_Mnu_Help_Correctifs != null) { _Mnu_Help_Correctifs.Click += Mnu_Help_Correctifs_Click; } } }

        /// <summary>
        /// The Quarelia and DalteRio extraction items each run their own handler; neither calls the
        /// other through this wiring.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia != null) { _Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia.Click -= Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia_Click; } _Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia = value; if (_Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia != null) { _Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia.Click += Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia_Click; } } }
        /// <summary>
        /// Because the Quarelia and DalteRio extraction entries use separate fields, replacing this
        /// item detaches and attaches only the DalteRio handler. The Quarelia subscription stays in
        /// place.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio != null) { _Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio.Click -= Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio_Click; } _Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio = value; if (_Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio != null) { _Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio.Click += Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio_Click; } } }

        /// <summary>
        /// The type is written with its full namespace here, but it is the same ToolStripMenuItem
        /// type as in the other properties. The accessors and the order of steps are identical.
        /// </summary>
        internal System.Windows.Forms.ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins != null) { _Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins.Click -= Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins_Click; } _Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins = value; if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins != null) { _Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins.Click += Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins_Click; } } }
        /// <summary>
        /// This is the Chevres counterpart of the Bovins entry, with its own field and handler.
        /// Assigning one of the two never changes the other's subscription.
        /// </summary>
        internal System.Windows.Forms.ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres != null) { _Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres.Click -= Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres_Click; } _Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres = value; if (_Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres != null) { _Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres.Click += Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres_Click; } } }

        /// <summary>
        /// This is the first of three Porcins entries under SaisieBC. Each has its own field and
        /// handler and its own detach and attach on assignment.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg.Click -= Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg_Click; } _Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg = value; if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg.Click += Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg_Click; } } }
        /// <summary>
        /// The AppuiTech entry follows the same pattern. Leaving it null means it has no handler
        /// from this property and clicks on it do nothing here.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech.Click -= Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech_Click; } _Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech = value; if (_Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech.Click += Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech_Click; } } }
        /// <summary>
        /// The Plannings entry completes the SaisieBC Porcins group. Like the others, it takes the
        /// form instance lock in both accessors.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings.Click -= Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings_Click; } _Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings = value; if (_Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings != null) { _Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings.Click += Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings_Click; } } }

        /// <summary>
        /// The ComEnCours Porcins IPG entry is fully qualified by namespace, which changes nothing
        /// about how it behaves. Its handler moves with the item stored in the field.
        /// </summary>
        internal System.Windows.Forms.ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_Porcins_IPG { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_Porcins_IPG; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_Porcins_IPG != null) { _Mnu_Fact_GestMat_ComEnCours_Porcins_IPG.Click -= Mnu_Fact_GestMat_ComEnCours_Porcins_IPG_Click; } _Mnu_Fact_GestMat_ComEnCours_Porcins_IPG = value; if (_Mnu_Fact_GestMat_ComEnCours_Porcins_IPG != null) { _Mnu_Fact_GestMat_ComEnCours_Porcins_IPG.Click += Mnu_Fact_GestMat_ComEnCours_Porcins_IPG_Click; } } }
        /// <summary>
        /// This ComEnCours AppuiTech entry is separate from the SaisieBC AppuiTech entry, so each
        /// keeps its own handler and its own subscription.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech != null) { _Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech.Click -= Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech_Click; } _Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech = value; if (_Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech != null) { _Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech.Click += Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech_Click; } } }

        /// <summary>
        /// The cotisation parameter entry is wired like the others: the old item is unsubscribed
        /// first, then the new item, if not null, is subscribed to its Click handler.
        /// </summary>
        internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_ParamTypeCotis { [MethodImpl(MethodImplOptions.Synchronized)] get { return _Mnu_Fact_Cotisation_Init_ParamTypeCotis; } [MethodImpl(MethodImplOptions.Synchronized)] set { if (_Mnu_Fact_Cotisation_Init_ParamTypeCotis != null) { _Mnu_Fact_Cotisation_Init_ParamTypeCotis.Click -= Mnu_Fact_Cotisation_Init_ParamTypeCotis_Click; } _Mnu_Fact_Cotisation_Init_ParamTypeCotis = value; if (_Mnu_Fact_Cotisation_Init_ParamTypeCotis != null) { _Mnu_Fact_Cotisation_Init_ParamTypeCotis.Click += Mnu_Fact_Cotisation_Init_ParamTypeCotis_Click; } } }

    }
}
