#pragma warning disable CA1506 // Avoid excessive class coupling
#pragma warning disable S1135 // Sonar FixMe

using GallaTor.Winforms.Krypton.Controls;
using ComponentFactory.Krypton.Toolkit;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    partial class TestForm : GallaTor.Winforms.Krypton.Forms.BaseForm
    {
        // Form remplace la méthode Dispose pour nettoyer la liste des composants.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is not null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Requis par le Concepteur Windows Form
        private IContainer components;

        // REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        // Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        // Ne la modifiez pas en utilisant l'éditeur de code.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(TestForm));
            KryptonBorderBottom = new KryptonBorderEdge();
            KryptonContextMenu1 = new KryptonContextMenu();
            KryptonContextMenuHeading1 = new KryptonContextMenuHeading();
            KryptonContextMenuItems1 = new KryptonContextMenuItems();
            KryptonContextMenuItem1 = new KryptonContextMenuItem();
            KryptonCommand1 = new KryptonCommand();
            KryptonContextMenuHeading2 = new KryptonContextMenuHeading();
            KryptonContextMenuItems2 = new KryptonContextMenuItems();
            KryptonContextMenuItem2 = new KryptonContextMenuItem();
            dBind1 = new System.Windows.Forms.BindingSource(components);
            TabControl1 = new TabControl();
            TabPage2 = new TabPage();
            ckIsDesingMode = new KryptonCheckBox();
            _btnSelectDetenteurFromDate = new KryptonButton();
            lblDtDetenteur = new LabeledDateSelector();
            _btnDetenteur1 = new KryptonButton();
            _ctlTiers1 = new Lordaren.Winforms.Krypton.Controls.TiersSelector();
            ctlDetenteur1 = new Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector();
            _ctlOrganisme = new Lordaren.Winforms.Krypton.Controls.OrganismeSelector();
            _btnDept2 = new KryptonButton();
            ctlDept2 = new Lordaren.Winforms.Krypton.Controls.DepartementSelector();
            _ctlZone = new Lordaren.Winforms.Krypton.Controls.DepartementSelector();
            _btnDept1 = new KryptonButton();
            ctlDept1 = new Lordaren.Winforms.Krypton.Controls.DepartementSelector();
            ctlPeriode = new Lordaren.Facturation.Winforms.Krypton.Controls.PeriodeSelector();
            _btnVoirPeriode = new KryptonButton();
            txtResult = new LabeledTextBox();
            _btnCompare = new KryptonButton();
            ctlBov1 = new Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector();
            ctlBov2 = new Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector();
            TabPage3 = new TabPage();
            PanCnxManuelle = new Panel();
            TxtDatabaseName = new LabeledTextBox();
            TxtPassword = new LabeledTextBox();
            TxtServeur = new LabeledTextBox();
            TxtService = new LabeledTextBox();
            TxtSchema = new LabeledTextBox();
            TxtUserId = new LabeledTextBox();
            CmbExistingCnx = new LabeledComboBox();
            RadExistingCnx = new KryptonRadioButton();
            lblDateResult = new KryptonLabel();
            _btnConvertOracleDate = new KryptonButton();
            txtDateOracle = new LabeledDecimalTextBox();
            RadManuel = new KryptonRadioButton();
            txtMuseSql = new LabeledTextBox();
            dgwSqlMuse = new GallaTor.Winforms.Krypton.Controls.DataGridView();
            _btnExecuteCommand = new KryptonButton();
            TabPage7 = new TabPage();
            BoxSynchroMuse = new GroupBoxPanel();
            _btnSynchroniserTitres = new KryptonButton();
            _btn_SynchroTiersTitres = new KryptonButton();
            BoxDiversMuse = new GroupBoxPanel();
            _btnGenMsTiersRazRemise = new KryptonButton();
            BoxRechargementMuse = new GroupBoxPanel();
            kryptonBorderEdge1 = new KryptonBorderEdge();
            CmbMuseToUse = new LabeledComboBox();
            _btn_Reload_Muse = new KryptonButton();
            _btnRechargementMuseTotal = new KryptonButton();
            TabPage4 = new TabPage();
            lboTriTiers = new KryptonListBox();
            _BtnSortDesc = new KryptonButton();
            _btnSortAsc = new KryptonButton();
            TabPage5 = new TabPage();
            _btnRecreerTable = new KryptonButton();
            _btnMajPorc = new KryptonButton();
            _btnMajVolaille = new KryptonButton();
            txtSequenceVolaille = new LabeledTextBox();
            cmbDepartement = new Lordaren.Winforms.Krypton.Controls.DepartementSelector();
            TabPage6 = new TabPage();
            _btnSyncDataBellemex = new KryptonButton();
            txtBellemexNbEnr = new LabeledTextBox();
            txtBellemexSql = new LabeledTextBox();
            dgvSqlBellemex = new GallaTor.Winforms.Krypton.Controls.DataGridView();
            _btnExecuteSqlBellemex = new KryptonButton();
            TabPage8 = new TabPage();
            cmbSecteur2 = new LabeledComboBox();
            ctlAnnee = new GallaTor.Winforms.Krypton.Controls.AnneeSelector();
            rdAgentAnnee = new KryptonRadioButton();
            rdAgentPeriode = new KryptonRadioButton();
            txtDtFinActiviteCL = new LabeledDateSelector();
            txtDtDebActiviteCL = new LabeledDateSelector();
            txtNbEnrActiviteCL = new LabeledTextBox();
            _btnRechercherActivite = new KryptonButton();
            dGridActiviteCL = new GallaTor.Winforms.Krypton.Controls.DataGridView();
            dBindActiviteCL = new System.Windows.Forms.BindingSource(components);
            cmbSecteur1 = new LabeledComboBox();
            TabPage9 = new TabPage();
            txtNumIdPiece = new LabeledDecimalTextBox();
            _btnForceRecalculPiece = new KryptonButton();
            cmbTypePiece = new LabeledComboBox();
            lblTxtNbEnrCvo = new LabeledTextBox();
            _btn_CvoViewCotisation = new KryptonButton();
            dGrid_CVO = new GallaTor.Winforms.Krypton.Controls.DataGridView();
            dBindCVO = new System.Windows.Forms.BindingSource(components);
            lblNumIdCotisation = new LabeledDecimalTextBox();
            _btn_RecalculCVO = new KryptonButton();
            dial_Folder = new FolderBrowserDialog();
            ((ISupportInitialize)dBind1).BeginInit();
            TabControl1.SuspendLayout();
            TabPage2.SuspendLayout();
            ((ISupportInitialize)lblDtDetenteur).BeginInit();
            ((ISupportInitialize)_ctlTiers1).BeginInit();
            ((ISupportInitialize)ctlDetenteur1).BeginInit();
            ((ISupportInitialize)_ctlOrganisme).BeginInit();
            ((ISupportInitialize)ctlDept2).BeginInit();
            ((ISupportInitialize)_ctlZone).BeginInit();
            ((ISupportInitialize)ctlDept1).BeginInit();
            ((ISupportInitialize)ctlPeriode).BeginInit();
            ((ISupportInitialize)txtResult).BeginInit();
            ((ISupportInitialize)ctlBov1).BeginInit();
            ((ISupportInitialize)ctlBov2).BeginInit();
            TabPage3.SuspendLayout();
            PanCnxManuelle.SuspendLayout();
            ((ISupportInitialize)TxtDatabaseName).BeginInit();
            ((ISupportInitialize)TxtPassword).BeginInit();
            ((ISupportInitialize)TxtServeur).BeginInit();
            ((ISupportInitialize)TxtService).BeginInit();
            ((ISupportInitialize)TxtSchema).BeginInit();
            ((ISupportInitialize)TxtUserId).BeginInit();
            ((ISupportInitialize)CmbExistingCnx).BeginInit();
            ((ISupportInitialize)txtDateOracle).BeginInit();
            ((ISupportInitialize)txtMuseSql).BeginInit();
            ((ISupportInitialize)dgwSqlMuse).BeginInit();
            TabPage7.SuspendLayout();
            ((ISupportInitialize)BoxSynchroMuse).BeginInit();
            ((ISupportInitialize)BoxSynchroMuse.Panel).BeginInit();
            BoxSynchroMuse.Panel.SuspendLayout();
            BoxSynchroMuse.SuspendLayout();
            ((ISupportInitialize)BoxDiversMuse).BeginInit();
            ((ISupportInitialize)BoxDiversMuse.Panel).BeginInit();
            BoxDiversMuse.Panel.SuspendLayout();
            BoxDiversMuse.SuspendLayout();
            ((ISupportInitialize)BoxRechargementMuse).BeginInit();
            ((ISupportInitialize)BoxRechargementMuse.Panel).BeginInit();
            BoxRechargementMuse.Panel.SuspendLayout();
            BoxRechargementMuse.SuspendLayout();
            ((ISupportInitialize)CmbMuseToUse).BeginInit();
            TabPage4.SuspendLayout();
            TabPage5.SuspendLayout();
            ((ISupportInitialize)txtSequenceVolaille).BeginInit();
            ((ISupportInitialize)cmbDepartement).BeginInit();
            TabPage6.SuspendLayout();
            ((ISupportInitialize)txtBellemexNbEnr).BeginInit();
            ((ISupportInitialize)txtBellemexSql).BeginInit();
            ((ISupportInitialize)dgvSqlBellemex).BeginInit();
            TabPage8.SuspendLayout();
            ((ISupportInitialize)cmbSecteur2).BeginInit();
            ((ISupportInitialize)ctlAnnee).BeginInit();
            ((ISupportInitialize)txtDtFinActiviteCL).BeginInit();
            ((ISupportInitialize)txtDtDebActiviteCL).BeginInit();
            ((ISupportInitialize)txtNbEnrActiviteCL).BeginInit();
            ((ISupportInitialize)dGridActiviteCL).BeginInit();
            ((ISupportInitialize)dBindActiviteCL).BeginInit();
            ((ISupportInitialize)cmbSecteur1).BeginInit();
            TabPage9.SuspendLayout();
            ((ISupportInitialize)txtNumIdPiece).BeginInit();
            ((ISupportInitialize)cmbTypePiece).BeginInit();
            ((ISupportInitialize)lblTxtNbEnrCvo).BeginInit();
            ((ISupportInitialize)dGrid_CVO).BeginInit();
            ((ISupportInitialize)dBindCVO).BeginInit();
            ((ISupportInitialize)lblNumIdCotisation).BeginInit();
            SuspendLayout();
            // 
            // KryptonBorderBottom
            // 
            KryptonBorderBottom.Dock = DockStyle.Bottom;
            KryptonBorderBottom.Location = new System.Drawing.Point(0, 79);
            KryptonBorderBottom.Name = "KryptonBorderBottom";
            KryptonBorderBottom.Size = new System.Drawing.Size(945, 1);
            KryptonBorderBottom.Text = "KryptonBorderEdge1";
            // 
            // KryptonContextMenu1
            // 
            KryptonContextMenu1.Items.AddRange(new KryptonContextMenuItemBase[] { KryptonContextMenuHeading1, KryptonContextMenuItems1, KryptonContextMenuHeading2, KryptonContextMenuItems2 });
            // 
            // KryptonContextMenuHeading1
            // 
            KryptonContextMenuHeading1.ExtraText = "";
            KryptonContextMenuHeading1.Text = "Exporter";
            // 
            // KryptonContextMenuItems1
            // 
            KryptonContextMenuItems1.Items.AddRange(new KryptonContextMenuItemBase[] { KryptonContextMenuItem1 });
            // 
            // KryptonContextMenuItem1
            // 
            KryptonContextMenuItem1.KryptonCommand = KryptonCommand1;
            KryptonContextMenuItem1.Text = "Vers un fichier texte (csv)";
            // 
            // KryptonCommand1
            // 
            KryptonCommand1.Text = "KryptonCommand1";
            // 
            // KryptonContextMenuHeading2
            // 
            KryptonContextMenuHeading2.ExtraText = "";
            KryptonContextMenuHeading2.Text = "Test2";
            // 
            // KryptonContextMenuItems2
            // 
            KryptonContextMenuItems2.Items.AddRange(new KryptonContextMenuItemBase[] { KryptonContextMenuItem2 });
            // 
            // KryptonContextMenuItem2
            // 
            KryptonContextMenuItem2.Text = "itm2";
            // 
            // dBind1
            // 
            dBind1.DataSource = typeof(Lordaren.Facturation.Objets.ResteMuse);
            // 
            // TabControl1
            // 
            TabControl1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            TabControl1.Controls.Add(TabPage2);
            TabControl1.Controls.Add(TabPage3);
            TabControl1.Controls.Add(TabPage7);
            TabControl1.Controls.Add(TabPage4);
            TabControl1.Controls.Add(TabPage5);
            TabControl1.Controls.Add(TabPage6);
            TabControl1.Controls.Add(TabPage8);
            TabControl1.Controls.Add(TabPage9);
            TabControl1.Location = new System.Drawing.Point(3, 86);
            TabControl1.Name = "TabControl1";
            TabControl1.SelectedIndex = 0;
            TabControl1.Size = new System.Drawing.Size(969, 400);
            TabControl1.TabIndex = 14;
            // 
            // TabPage2
            // 
            TabPage2.Controls.Add(ckIsDesingMode);
            TabPage2.Controls.Add(_btnSelectDetenteurFromDate);
            TabPage2.Controls.Add(lblDtDetenteur);
            TabPage2.Controls.Add(_btnDetenteur1);
            TabPage2.Controls.Add(_ctlTiers1);
            TabPage2.Controls.Add(ctlDetenteur1);
            TabPage2.Controls.Add(_ctlOrganisme);
            TabPage2.Controls.Add(_btnDept2);
            TabPage2.Controls.Add(ctlDept2);
            TabPage2.Controls.Add(_ctlZone);
            TabPage2.Controls.Add(_btnDept1);
            TabPage2.Controls.Add(ctlDept1);
            TabPage2.Controls.Add(ctlPeriode);
            TabPage2.Controls.Add(_btnVoirPeriode);
            TabPage2.Controls.Add(txtResult);
            TabPage2.Controls.Add(_btnCompare);
            TabPage2.Controls.Add(ctlBov1);
            TabPage2.Controls.Add(ctlBov2);
            TabPage2.Location = new System.Drawing.Point(4, 23);
            TabPage2.Name = "TabPage2";
            TabPage2.Padding = new Padding(3);
            TabPage2.Size = new System.Drawing.Size(961, 373);
            TabPage2.TabIndex = 1;
            TabPage2.Text = "TxtBovin test";
            TabPage2.UseVisualStyleBackColor = true;
            // 
            // ckIsDesingMode
            // 
            ckIsDesingMode.Enabled = false;
            ckIsDesingMode.Location = new System.Drawing.Point(751, 115);
            ckIsDesingMode.Name = "ckIsDesingMode";
            ckIsDesingMode.Size = new System.Drawing.Size(125, 16);
            ckIsDesingMode.TabIndex = 23;
            ckIsDesingMode.Values.Text = "Est en mode Design";
            // 
            // _btnSelectDetenteurFromDate
            // 
            _btnSelectDetenteurFromDate.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnSelectDetenteurFromDate.Location = new System.Drawing.Point(533, 193);
            _btnSelectDetenteurFromDate.Name = "_btnSelectDetenteurFromDate";
            _btnSelectDetenteurFromDate.Size = new System.Drawing.Size(192, 25);
            _btnSelectDetenteurFromDate.TabIndex = 22;
            _btnSelectDetenteurFromDate.Values.Text = "Select. détenteur avec date";
            _btnSelectDetenteurFromDate.Click += BtnSelectDetenteurFromDate_Click;
            // 
            // lblDtDetenteur
            // 
            lblDtDetenteur.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            lblDtDetenteur.BackStyleType = BackStyleType.Transparent;
            lblDtDetenteur.Font = new System.Drawing.Font("Arial", 8.25f);
            lblDtDetenteur.LabelText = "Date pour se caller sur le détenteur";
            lblDtDetenteur.Location = new System.Drawing.Point(236, 196);
            lblDtDetenteur.MaxDate = new System.DateTime(9998, 12, 31, 0, 0, 0, 0);
            lblDtDetenteur.MinDate = new System.DateTime(1753, 1, 1, 0, 0, 0, 0);
            lblDtDetenteur.Name = "lblDtDetenteur";
            lblDtDetenteur.Size = new System.Drawing.Size(277, 18);
            lblDtDetenteur.TabIndex = 21;
            // 
            // _btnDetenteur1
            // 
            _btnDetenteur1.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnDetenteur1.Location = new System.Drawing.Point(603, 159);
            _btnDetenteur1.Name = "_btnDetenteur1";
            _btnDetenteur1.Size = new System.Drawing.Size(122, 25);
            _btnDetenteur1.TabIndex = 20;
            _btnDetenteur1.Values.Text = "Voir det. ...";
            _btnDetenteur1.Click += BtnDetenteur1_Click;
            // 
            // _ctlTiers1
            // 
            _ctlTiers1.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.OnlyCheptel;
            _ctlTiers1.BackStyleType = BackStyleType.Transparent;
            _ctlTiers1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            _ctlTiers1.Location = new System.Drawing.Point(12, 161);
            _ctlTiers1.Name = "_ctlTiers1";
            _ctlTiers1.NumeroTiers = (Lordaren.InterServices.Objets.IdentifiantTiers)resources.GetObject("_ctlTiers1.NumeroTiers");
            _ctlTiers1.Size = new System.Drawing.Size(120, 20);
            _ctlTiers1.TabIndex = 19;
            _ctlTiers1.TiersErased += CtlTiers1_TiersErased;
            _ctlTiers1.TiersLoaded += CtlTiers1_TiersLoaded;
            // 
            // ctlDetenteur1
            // 
            ctlDetenteur1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ctlDetenteur1.BackStyleType = BackStyleType.Transparent;
            ctlDetenteur1.BaseTiers = null;
            ctlDetenteur1.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlDetenteurDisplayMode.Complet;
            ctlDetenteur1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlDetenteur1.Location = new System.Drawing.Point(138, 162);
            ctlDetenteur1.Name = "ctlDetenteur1";
            ctlDetenteur1.SelectedNumeroTiers = null;
            ctlDetenteur1.SelectedTiers = null;
            ctlDetenteur1.Size = new System.Drawing.Size(459, 18);
            ctlDetenteur1.TabIndex = 18;
            ctlDetenteur1.Titre = "Détenteur";
            // 
            // _ctlOrganisme
            // 
            _ctlOrganisme.BackStyleType = BackStyleType.Transparent;
            _ctlOrganisme.Comptabilite = null;
            _ctlOrganisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleLong;
            _ctlOrganisme.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            _ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.SelonComptabilite;
            _ctlOrganisme.Location = new System.Drawing.Point(7, 122);
            _ctlOrganisme.Name = "_ctlOrganisme";
            _ctlOrganisme.Organisme = null;
            _ctlOrganisme.Size = new System.Drawing.Size(354, 18);
            _ctlOrganisme.TabIndex = 17;
            _ctlOrganisme.OrganismeChanged += CtlOrganisme_OrganismeChanged;
            // 
            // _btnDept2
            // 
            _btnDept2.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnDept2.Location = new System.Drawing.Point(603, 119);
            _btnDept2.Name = "_btnDept2";
            _btnDept2.Size = new System.Drawing.Size(122, 25);
            _btnDept2.TabIndex = 16;
            _btnDept2.Values.Text = "Voir dept ...";
            _btnDept2.Click += BtnDept2_Click;
            // 
            // ctlDept2
            // 
            ctlDept2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ctlDept2.BackStyleType = BackStyleType.Transparent;
            ctlDept2.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlDept2.Location = new System.Drawing.Point(367, 122);
            ctlDept2.Name = "ctlDept2";
            ctlDept2.Size = new System.Drawing.Size(230, 18);
            ctlDept2.TabIndex = 15;
            ctlDept2.Titre = "Département";
            // 
            // _ctlZone
            // 
            _ctlZone.BackStyleType = BackStyleType.Transparent;
            _ctlZone.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            _ctlZone.Location = new System.Drawing.Point(7, 91);
            _ctlZone.Name = "_ctlZone";
            _ctlZone.Size = new System.Drawing.Size(354, 18);
            _ctlZone.TabIndex = 14;
            _ctlZone.Titre = "Zone";
            _ctlZone.DepartementChanged += CtlZone_DepartementChanged;
            // 
            // _btnDept1
            // 
            _btnDept1.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnDept1.Location = new System.Drawing.Point(603, 88);
            _btnDept1.Name = "_btnDept1";
            _btnDept1.Size = new System.Drawing.Size(122, 25);
            _btnDept1.TabIndex = 13;
            _btnDept1.Values.Text = "Voir dept ...";
            _btnDept1.Click += BtnDept1_Click;
            // 
            // ctlDept1
            // 
            ctlDept1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ctlDept1.BackStyleType = BackStyleType.Transparent;
            ctlDept1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlDept1.Location = new System.Drawing.Point(367, 91);
            ctlDept1.Name = "ctlDept1";
            ctlDept1.Size = new System.Drawing.Size(230, 18);
            ctlDept1.TabIndex = 12;
            ctlDept1.Titre = "Département";
            // 
            // ctlPeriode
            // 
            ctlPeriode.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ctlPeriode.AutoSize = true;
            ctlPeriode.BackStyleType = BackStyleType.Transparent;
            ctlPeriode.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlPeriode.Location = new System.Drawing.Point(367, 61);
            ctlPeriode.Name = "ctlPeriode";
            ctlPeriode.Periode = null;
            ctlPeriode.Size = new System.Drawing.Size(230, 18);
            ctlPeriode.TabIndex = 11;
            ctlPeriode.TypePeriode = Lordaren.Facturation.Objets.TypePeriodeFacturation.NoPeriode;
            // 
            // _btnVoirPeriode
            // 
            _btnVoirPeriode.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnVoirPeriode.Location = new System.Drawing.Point(603, 57);
            _btnVoirPeriode.Name = "_btnVoirPeriode";
            _btnVoirPeriode.Size = new System.Drawing.Size(122, 25);
            _btnVoirPeriode.TabIndex = 10;
            _btnVoirPeriode.Values.Text = "Voir pédiode ...";
            _btnVoirPeriode.Click += BtnVoirPeriode_Click;
            // 
            // txtResult
            // 
            txtResult.BackStyleType = BackStyleType.Transparent;
            txtResult.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtResult.LabelText = "Résultat";
            txtResult.Location = new System.Drawing.Point(233, 12);
            txtResult.MaxLength = 32767;
            txtResult.Name = "txtResult";
            txtResult.Size = new System.Drawing.Size(123, 19);
            txtResult.TabIndex = 8;
            txtResult.TextBackColor = System.Drawing.Color.Empty;
            // 
            // _btnCompare
            // 
            _btnCompare.Location = new System.Drawing.Point(367, 9);
            _btnCompare.Name = "_btnCompare";
            _btnCompare.Size = new System.Drawing.Size(122, 25);
            _btnCompare.TabIndex = 7;
            _btnCompare.Values.Text = "Comparer";
            _btnCompare.Click += BtnCompare_Click;
            // 
            // ctlBov1
            // 
            ctlBov1.AllowLetterInNumBovin = false;
            ctlBov1.Bovin = (Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)resources.GetObject("ctlBov1.Bovin");
            ctlBov1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlBov1.Location = new System.Drawing.Point(7, 11);
            ctlBov1.Name = "ctlBov1";
            ctlBov1.NumeroBovinEnabled = true;
            ctlBov1.PaysBovinEnabled = true;
            ctlBov1.Size = new System.Drawing.Size(103, 21);
            ctlBov1.TabIndex = 5;
            // 
            // ctlBov2
            // 
            ctlBov2.AllowLetterInNumBovin = false;
            ctlBov2.Bovin = (Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)resources.GetObject("ctlBov2.Bovin");
            ctlBov2.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlBov2.Location = new System.Drawing.Point(124, 10);
            ctlBov2.Name = "ctlBov2";
            ctlBov2.NumeroBovinEnabled = true;
            ctlBov2.PaysBovinEnabled = true;
            ctlBov2.Size = new System.Drawing.Size(103, 21);
            ctlBov2.TabIndex = 6;
            // 
            // TabPage3
            // 
            TabPage3.Controls.Add(PanCnxManuelle);
            TabPage3.Controls.Add(CmbExistingCnx);
            TabPage3.Controls.Add(RadExistingCnx);
            TabPage3.Controls.Add(lblDateResult);
            TabPage3.Controls.Add(_btnConvertOracleDate);
            TabPage3.Controls.Add(txtDateOracle);
            TabPage3.Controls.Add(RadManuel);
            TabPage3.Controls.Add(txtMuseSql);
            TabPage3.Controls.Add(dgwSqlMuse);
            TabPage3.Controls.Add(_btnExecuteCommand);
            TabPage3.Location = new System.Drawing.Point(4, 23);
            TabPage3.Name = "TabPage3";
            TabPage3.Padding = new Padding(3);
            TabPage3.Size = new System.Drawing.Size(961, 373);
            TabPage3.TabIndex = 2;
            TabPage3.Text = "SQL Muse";
            TabPage3.UseVisualStyleBackColor = true;
            // 
            // PanCnxManuelle
            // 
            PanCnxManuelle.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            PanCnxManuelle.Controls.Add(TxtDatabaseName);
            PanCnxManuelle.Controls.Add(TxtPassword);
            PanCnxManuelle.Controls.Add(TxtServeur);
            PanCnxManuelle.Controls.Add(TxtService);
            PanCnxManuelle.Controls.Add(TxtSchema);
            PanCnxManuelle.Controls.Add(TxtUserId);
            PanCnxManuelle.Location = new System.Drawing.Point(105, 37);
            PanCnxManuelle.Name = "PanCnxManuelle";
            PanCnxManuelle.Size = new System.Drawing.Size(848, 62);
            PanCnxManuelle.TabIndex = 3;
            // 
            // TxtDatabaseName
            // 
            TxtDatabaseName.BackStyleType = BackStyleType.Transparent;
            TxtDatabaseName.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtDatabaseName.LabelText = "DatabaseName : ";
            TxtDatabaseName.Location = new System.Drawing.Point(457, 10);
            TxtDatabaseName.MaxLength = 32767;
            TxtDatabaseName.Name = "TxtDatabaseName";
            TxtDatabaseName.Size = new System.Drawing.Size(244, 19);
            TxtDatabaseName.TabIndex = 2;
            TxtDatabaseName.TextBackColor = System.Drawing.Color.Empty;
            // 
            // TxtPassword
            // 
            TxtPassword.BackStyleType = BackStyleType.Transparent;
            TxtPassword.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtPassword.LabelText = "Mot de passe : ";
            TxtPassword.Location = new System.Drawing.Point(170, 35);
            TxtPassword.MaxLength = 32767;
            TxtPassword.Name = "TxtPassword";
            TxtPassword.Size = new System.Drawing.Size(193, 19);
            TxtPassword.TabIndex = 5;
            TxtPassword.TextBackColor = System.Drawing.Color.Empty;
            // 
            // TxtServeur
            // 
            TxtServeur.BackStyleType = BackStyleType.Transparent;
            TxtServeur.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtServeur.LabelText = "Serveur : ";
            TxtServeur.Location = new System.Drawing.Point(7, 10);
            TxtServeur.MaxLength = 32767;
            TxtServeur.Name = "TxtServeur";
            TxtServeur.Size = new System.Drawing.Size(235, 19);
            TxtServeur.TabIndex = 0;
            TxtServeur.TextBackColor = System.Drawing.Color.Empty;
            // 
            // TxtService
            // 
            TxtService.BackStyleType = BackStyleType.Transparent;
            TxtService.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtService.LabelText = "Service : ";
            TxtService.Location = new System.Drawing.Point(248, 10);
            TxtService.MaxLength = 32767;
            TxtService.Name = "TxtService";
            TxtService.Size = new System.Drawing.Size(203, 19);
            TxtService.TabIndex = 1;
            TxtService.TextBackColor = System.Drawing.Color.Empty;
            // 
            // TxtSchema
            // 
            TxtSchema.BackStyleType = BackStyleType.Transparent;
            TxtSchema.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtSchema.LabelText = "Schema : ";
            TxtSchema.Location = new System.Drawing.Point(705, 10);
            TxtSchema.MaxLength = 32767;
            TxtSchema.Name = "TxtSchema";
            TxtSchema.Size = new System.Drawing.Size(137, 19);
            TxtSchema.TabIndex = 3;
            TxtSchema.TextBackColor = System.Drawing.Color.Empty;
            // 
            // TxtUserId
            // 
            TxtUserId.BackStyleType = BackStyleType.Transparent;
            TxtUserId.Font = new System.Drawing.Font("Arial", 8.25f);
            TxtUserId.LabelText = "User Id : ";
            TxtUserId.Location = new System.Drawing.Point(7, 35);
            TxtUserId.MaxLength = 32767;
            TxtUserId.Name = "TxtUserId";
            TxtUserId.Size = new System.Drawing.Size(157, 19);
            TxtUserId.TabIndex = 4;
            TxtUserId.TextBackColor = System.Drawing.Color.Empty;
            // 
            // CmbExistingCnx
            // 
            CmbExistingCnx.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            CmbExistingCnx.BackStyleType = BackStyleType.Transparent;
            CmbExistingCnx.Location = new System.Drawing.Point(208, 10);
            CmbExistingCnx.Name = "CmbExistingCnx";
            CmbExistingCnx.ShowLabel = false;
            CmbExistingCnx.Size = new System.Drawing.Size(253, 18);
            CmbExistingCnx.TabIndex = 1;
            CmbExistingCnx.Titre = "";
            // 
            // RadExistingCnx
            // 
            RadExistingCnx.Checked = true;
            RadExistingCnx.Location = new System.Drawing.Point(8, 12);
            RadExistingCnx.Name = "RadExistingCnx";
            RadExistingCnx.Size = new System.Drawing.Size(194, 16);
            RadExistingCnx.TabIndex = 0;
            RadExistingCnx.Values.Text = "Choix de connexion préconfigurée";
            RadExistingCnx.CheckedChanged += RadExistingCnx_CheckedChanged;
            // 
            // lblDateResult
            // 
            lblDateResult.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            lblDateResult.Location = new System.Drawing.Point(813, 10);
            lblDateResult.Name = "lblDateResult";
            lblDateResult.Size = new System.Drawing.Size(83, 16);
            lblDateResult.TabIndex = 9;
            lblDateResult.Values.Text = "KryptonLabel1";
            // 
            // _btnConvertOracleDate
            // 
            _btnConvertOracleDate.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _btnConvertOracleDate.Location = new System.Drawing.Point(643, 6);
            _btnConvertOracleDate.Name = "_btnConvertOracleDate";
            _btnConvertOracleDate.Size = new System.Drawing.Size(163, 25);
            _btnConvertOracleDate.TabIndex = 8;
            _btnConvertOracleDate.Values.Text = "-> Convertir en date ->";
            _btnConvertOracleDate.Click += BtnConvertOracleDate_Click;
            // 
            // txtDateOracle
            // 
            txtDateOracle.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            txtDateOracle.BackStyleType = BackStyleType.Transparent;
            txtDateOracle.ContentBackColor = System.Drawing.Color.Empty;
            txtDateOracle.ErrorContentBackColor = System.Drawing.Color.LightSalmon;
            txtDateOracle.ErrorTextColor = System.Drawing.Color.Red;
            txtDateOracle.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtDateOracle.LabelText = "Date";
            txtDateOracle.Location = new System.Drawing.Point(490, 9);
            txtDateOracle.Margin = new Padding(0);
            txtDateOracle.MaximumValue = new decimal(new int[] { -1, -1, -1, 0 });
            txtDateOracle.MinimumValue = new decimal(new int[] { -1, -1, -1, -2147483648 });
            txtDateOracle.Name = "txtDateOracle";
            txtDateOracle.Size = new System.Drawing.Size(147, 20);
            txtDateOracle.TabIndex = 7;
            txtDateOracle.TextColor = System.Drawing.Color.Empty;
            txtDateOracle.Value = new decimal(new int[] { 0, 0, 0, 0 });
            // 
            // RadManuel
            // 
            RadManuel.Location = new System.Drawing.Point(8, 47);
            RadManuel.Name = "RadManuel";
            RadManuel.Size = new System.Drawing.Size(91, 16);
            RadManuel.TabIndex = 2;
            RadManuel.Values.Text = "Mode manuel";
            RadManuel.CheckedChanged += RadManuel_CheckedChanged;
            // 
            // txtMuseSql
            // 
            this.txtMuseSql.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.txtMuseSql.BackStyleType = BackStyleType.Transparent;
            this.txtMuseSql.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.txtMuseSql.LabelText = "Commande SQL";
            this.txtMuseSql.Location = new System.Drawing.Point(8, 287);
            this.txtMuseSql.MaxLength = 32767;
            this.txtMuseSql.Multiline = true;
            this.txtMuseSql.Name = "txtMuseSql";
            this.txtMuseSql.ScrollBars = ScrollBars.Vertical;
            this.txtMuseSql.Size = new System.Drawing.Size(817, 80);
            this.txtMuseSql.TabIndex = 5;
            this.txtMuseSql.TextBackColor = System.Drawing.Color.Empty;
            // 
            // dgwSqlMuse
            // 
            this.dgwSqlMuse.AllowUserToAddRows = false;
            this.dgwSqlMuse.AllowUserToDeleteRows = false;
            this.dgwSqlMuse.AllowUserToResizeRows = false;
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(49, 105, 198);
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White;
            this.dgwSqlMuse.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgwSqlMuse.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dgwSqlMuse.DisableContextMenu = false;
            this.dgwSqlMuse.DisableTopLeftMenu = false;
            this.dgwSqlMuse.Location = new System.Drawing.Point(8, 105);
            this.dgwSqlMuse.Name = "dgwSqlMuse";
            this.dgwSqlMuse.ReadOnly = true;
            this.dgwSqlMuse.Size = new System.Drawing.Size(945, 176);
            this.dgwSqlMuse.TabIndex = 4;
            // 
            // _btnExecuteCommand
            // 
            _btnExecuteCommand.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            _btnExecuteCommand.Location = new System.Drawing.Point(831, 287);
            _btnExecuteCommand.Name = "_btnExecuteCommand";
            _btnExecuteCommand.Size = new System.Drawing.Size(122, 25);
            _btnExecuteCommand.TabIndex = 6;
            _btnExecuteCommand.Values.Text = "Executer commande";
            _btnExecuteCommand.Click += BtnExecuteCommand_Click;
            // 
            // TabPage7
            // 
            TabPage7.Controls.Add(BoxSynchroMuse);
            TabPage7.Controls.Add(BoxDiversMuse);
            TabPage7.Controls.Add(BoxRechargementMuse);
            TabPage7.Location = new System.Drawing.Point(4, 23);
            TabPage7.Name = "TabPage7";
            TabPage7.Padding = new Padding(3);
            TabPage7.Size = new System.Drawing.Size(961, 373);
            TabPage7.TabIndex = 6;
            TabPage7.Text = "Synchro MUSE";
            TabPage7.UseVisualStyleBackColor = true;
            // 
            // BoxSynchroMuse
            // 
            this.BoxSynchroMuse.Location = new System.Drawing.Point(6, 119);
            this.BoxSynchroMuse.Name = "BoxSynchroMuse";
            // 
            // BoxSynchroMuse.Panel
            // 
            this.BoxSynchroMuse.Panel.Controls.Add(this._btnSynchroniserTitres);
            this.BoxSynchroMuse.Panel.Controls.Add(this._btn_SynchroTiersTitres);
            this.BoxSynchroMuse.Size = new System.Drawing.Size(624, 119);
            this.BoxSynchroMuse.TabIndex = 30;
            this.BoxSynchroMuse.Values.Heading = "Processus de synchronisation";
            // 
            // _btnSynchroniserTitres
            // 
            this._btnSynchroniserTitres.Location = new System.Drawing.Point(9, 13);
            this._btnSynchroniserTitres.Name = "_btnSynchroniserTitres";
            this._btnSynchroniserTitres.Size = new System.Drawing.Size(257, 25);
            this._btnSynchroniserTitres.TabIndex = 23;
            this._btnSynchroniserTitres.Values.Text = "Synchronisation des titres";
            this._btnSynchroniserTitres.Click += BtnSynchroniserTitres_Click;
            // 
            // _btn_SynchroTiersTitres
            // 
            this._btn_SynchroTiersTitres.Location = new System.Drawing.Point(9, 55);
            this._btn_SynchroTiersTitres.Name = "_btn_SynchroTiersTitres";
            this._btn_SynchroTiersTitres.Size = new System.Drawing.Size(257, 25);
            this._btn_SynchroTiersTitres.TabIndex = 24;
            this._btn_SynchroTiersTitres.Values.Text = "Synchronisation des tiers au niveau des titres";
            this._btn_SynchroTiersTitres.Click += Btn_SynchroTiersTitres_Click;
            // 
            // BoxDiversMuse
            // 
            this.BoxDiversMuse.Location = new System.Drawing.Point(6, 244);
            this.BoxDiversMuse.Name = "BoxDiversMuse";
            // 
            // BoxDiversMuse.Panel
            // 
            this.BoxDiversMuse.Panel.Controls.Add(this._btnGenMsTiersRazRemise);
            this.BoxDiversMuse.Size = new System.Drawing.Size(624, 72);
            this.BoxDiversMuse.TabIndex = 29;
            this.BoxDiversMuse.Values.Heading = "Divers";
            // 
            // _btnGenMsTiersRazRemise
            // 
            this._btnGenMsTiersRazRemise.Location = new System.Drawing.Point(9, 13);
            this._btnGenMsTiersRazRemise.Name = "_btnGenMsTiersRazRemise";
            this._btnGenMsTiersRazRemise.Size = new System.Drawing.Size(245, 25);
            this._btnGenMsTiersRazRemise.TabIndex = 25;
            this._btnGenMsTiersRazRemise.Values.Text = "Générer MS_TIERS pour RAZ remise client";
            this._btnGenMsTiersRazRemise.Click += BtnGenMsTiersRazRemise_Click;
            // 
            // BoxRechargementMuse
            // 
            this.BoxRechargementMuse.Location = new System.Drawing.Point(6, 6);
            this.BoxRechargementMuse.Name = "BoxRechargementMuse";
            // 
            // BoxRechargementMuse.Panel
            // 
            this.BoxRechargementMuse.Panel.Controls.Add(this.kryptonBorderEdge1);
            this.BoxRechargementMuse.Panel.Controls.Add(this.CmbMuseToUse);
            this.BoxRechargementMuse.Panel.Controls.Add(this._btn_Reload_Muse);
            this.BoxRechargementMuse.Panel.Controls.Add(this._btnRechargementMuseTotal);
            this.BoxRechargementMuse.Size = new System.Drawing.Size(624, 107);
            this.BoxRechargementMuse.TabIndex = 28;
            this.BoxRechargementMuse.Values.Heading = "Rechargement MUSE";
            // 
            // kryptonBorderEdge1
            // 
            this.kryptonBorderEdge1.Location = new System.Drawing.Point(165, 46);
            this.kryptonBorderEdge1.Name = "kryptonBorderEdge1";
            this.kryptonBorderEdge1.Size = new System.Drawing.Size(141, 1);
            this.kryptonBorderEdge1.Text = "kryptonBorderEdge1";
            // 
            // CmbMuseToUse
            // 
            this.CmbMuseToUse.Location = new System.Drawing.Point(193, 15);
            this.CmbMuseToUse.Name = "CmbMuseToUse";
            this.CmbMuseToUse.Size = new System.Drawing.Size(424, 18);
            this.CmbMuseToUse.TabIndex = 27;
            this.CmbMuseToUse.Titre = "Configuration à utiliser";
            // 
            // _btn_Reload_Muse
            // 
            this._btn_Reload_Muse.Location = new System.Drawing.Point(9, 9);
            this._btn_Reload_Muse.Name = "_btn_Reload_Muse";
            this._btn_Reload_Muse.Size = new System.Drawing.Size(177, 25);
            this._btn_Reload_Muse.TabIndex = 22;
            this._btn_Reload_Muse.Values.Text = "Rechargement MUSE";
            this._btn_Reload_Muse.Click += Btn_Reload_Muse_Click;
            // 
            // _btnRechargementMuseTotal
            // 
            this._btnRechargementMuseTotal.Location = new System.Drawing.Point(9, 53);
            this._btnRechargementMuseTotal.Name = "_btnRechargementMuseTotal";
            this._btnRechargementMuseTotal.Size = new System.Drawing.Size(177, 25);
            this._btnRechargementMuseTotal.TabIndex = 26;
            this._btnRechargementMuseTotal.Values.Text = "Rechargement MUSE Total";
            this._btnRechargementMuseTotal.Click += BtnRechargementMuseTotal_Click;
            // 
            // TabPage4
            // 
            TabPage4.Controls.Add(lboTriTiers);
            TabPage4.Controls.Add(_BtnSortDesc);
            TabPage4.Controls.Add(_btnSortAsc);
            TabPage4.Location = new System.Drawing.Point(4, 23);
            TabPage4.Name = "TabPage4";
            TabPage4.Padding = new Padding(3);
            TabPage4.Size = new System.Drawing.Size(961, 373);
            TabPage4.TabIndex = 3;
            TabPage4.Text = "Tri tiers";
            TabPage4.UseVisualStyleBackColor = true;
            // 
            // lboTriTiers
            // 
            lboTriTiers.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lboTriTiers.Location = new System.Drawing.Point(6, 37);
            lboTriTiers.Name = "lboTriTiers";
            lboTriTiers.Size = new System.Drawing.Size(947, 331);
            lboTriTiers.TabIndex = 11;
            // 
            // _BtnSortDesc
            // 
            _BtnSortDesc.Location = new System.Drawing.Point(150, 6);
            _BtnSortDesc.Name = "_BtnSortDesc";
            _BtnSortDesc.Size = new System.Drawing.Size(138, 25);
            _BtnSortDesc.TabIndex = 10;
            _BtnSortDesc.Values.Text = "Classer (Décroissant)";
            _BtnSortDesc.Click += BtnSortDesc_Click;
            // 
            // _btnSortAsc
            // 
            _btnSortAsc.Location = new System.Drawing.Point(22, 6);
            _btnSortAsc.Name = "_btnSortAsc";
            _btnSortAsc.Size = new System.Drawing.Size(122, 25);
            _btnSortAsc.TabIndex = 9;
            _btnSortAsc.Values.Text = "Classer (Croissant)";
            _btnSortAsc.Click += BtnSortAsc_Click;
            // 
            // TabPage5
            // 
            TabPage5.Controls.Add(_btnRecreerTable);
            TabPage5.Controls.Add(_btnMajPorc);
            TabPage5.Controls.Add(_btnMajVolaille);
            TabPage5.Controls.Add(txtSequenceVolaille);
            TabPage5.Controls.Add(cmbDepartement);
            TabPage5.Location = new System.Drawing.Point(4, 23);
            TabPage5.Name = "TabPage5";
            TabPage5.Padding = new Padding(3);
            TabPage5.Size = new System.Drawing.Size(961, 373);
            TabPage5.TabIndex = 4;
            TabPage5.Text = "Tb Ref Entite";
            TabPage5.UseVisualStyleBackColor = true;
            // 
            // _btnRecreerTable
            // 
            _btnRecreerTable.Location = new System.Drawing.Point(77, 122);
            _btnRecreerTable.Name = "_btnRecreerTable";
            _btnRecreerTable.Size = new System.Drawing.Size(138, 25);
            _btnRecreerTable.TabIndex = 13;
            _btnRecreerTable.Values.Text = "Recréer table";
            _btnRecreerTable.Click += BtnRecreerTable_Click;
            // 
            // _btnMajPorc
            // 
            _btnMajPorc.Location = new System.Drawing.Point(17, 55);
            _btnMajPorc.Name = "_btnMajPorc";
            _btnMajPorc.Size = new System.Drawing.Size(138, 25);
            _btnMajPorc.TabIndex = 12;
            _btnMajPorc.Values.Text = "Maj Porcs";
            _btnMajPorc.Click += BtnMajPorc_Click;
            // 
            // _btnMajVolaille
            // 
            _btnMajVolaille.Location = new System.Drawing.Point(161, 55);
            _btnMajVolaille.Name = "_btnMajVolaille";
            _btnMajVolaille.Size = new System.Drawing.Size(138, 25);
            _btnMajVolaille.TabIndex = 11;
            _btnMajVolaille.Values.Text = "Maj Volailles";
            _btnMajVolaille.Click += BtnMajVolaille_Click;
            // 
            // txtSequenceVolaille
            // 
            txtSequenceVolaille.BackStyleType = BackStyleType.Transparent;
            txtSequenceVolaille.CharacterCasing = CharacterCasing.Upper;
            txtSequenceVolaille.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtSequenceVolaille.LabelText = "Séquence Volaille";
            txtSequenceVolaille.Location = new System.Drawing.Point(14, 30);
            txtSequenceVolaille.MaxLength = 2;
            txtSequenceVolaille.Name = "txtSequenceVolaille";
            txtSequenceVolaille.Size = new System.Drawing.Size(146, 19);
            txtSequenceVolaille.TabIndex = 1;
            txtSequenceVolaille.TextAlign = HorizontalAlignment.Center;
            txtSequenceVolaille.TextBackColor = System.Drawing.Color.Empty;
            // 
            // cmbDepartement
            // 
            cmbDepartement.BackStyleType = BackStyleType.Transparent;
            cmbDepartement.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            cmbDepartement.Location = new System.Drawing.Point(8, 6);
            cmbDepartement.Name = "cmbDepartement";
            cmbDepartement.Size = new System.Drawing.Size(147, 18);
            cmbDepartement.TabIndex = 0;
            cmbDepartement.Titre = "Dept.";
            // 
            // TabPage6
            // 
            TabPage6.Controls.Add(_btnSyncDataBellemex);
            TabPage6.Controls.Add(txtBellemexNbEnr);
            TabPage6.Controls.Add(txtBellemexSql);
            TabPage6.Controls.Add(dgvSqlBellemex);
            TabPage6.Controls.Add(_btnExecuteSqlBellemex);
            TabPage6.Location = new System.Drawing.Point(4, 23);
            TabPage6.Name = "TabPage6";
            TabPage6.Padding = new Padding(3);
            TabPage6.Size = new System.Drawing.Size(961, 373);
            TabPage6.TabIndex = 5;
            TabPage6.Text = "SQL BELLEMEX";
            TabPage6.UseVisualStyleBackColor = true;
            // 
            // _btnSyncDataBellemex
            // 
            _btnSyncDataBellemex.Enabled = false;
            _btnSyncDataBellemex.Location = new System.Drawing.Point(462, 6);
            _btnSyncDataBellemex.Name = "_btnSyncDataBellemex";
            _btnSyncDataBellemex.Size = new System.Drawing.Size(223, 25);
            _btnSyncDataBellemex.TabIndex = 24;
            _btnSyncDataBellemex.Values.Text = "Synchroniser données avec BELLEMEX";
            _btnSyncDataBellemex.Click += BtnSyncDataBellemex_Click;
            // 
            // txtBellemexNbEnr
            // 
            txtBellemexNbEnr.BackStyleType = BackStyleType.Transparent;
            txtBellemexNbEnr.CharacterCasing = CharacterCasing.Upper;
            txtBellemexNbEnr.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtBellemexNbEnr.LabelText = "Nb. enr.";
            txtBellemexNbEnr.Location = new System.Drawing.Point(293, 9);
            txtBellemexNbEnr.MaxLength = 255;
            txtBellemexNbEnr.Name = "txtBellemexNbEnr";
            txtBellemexNbEnr.ReadOnly = true;
            txtBellemexNbEnr.Size = new System.Drawing.Size(146, 19);
            txtBellemexNbEnr.TabIndex = 23;
            txtBellemexNbEnr.TextAlign = HorizontalAlignment.Center;
            txtBellemexNbEnr.TextBackColor = System.Drawing.Color.Empty;
            // 
            // txtBellemexSql
            // 
            txtBellemexSql.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            txtBellemexSql.BackStyleType = BackStyleType.Transparent;
            txtBellemexSql.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtBellemexSql.LabelText = "Commande SQL";
            txtBellemexSql.Location = new System.Drawing.Point(3, 287);
            txtBellemexSql.MaxLength = 32767;
            txtBellemexSql.Multiline = true;
            txtBellemexSql.Name = "txtBellemexSql";
            txtBellemexSql.ScrollBars = ScrollBars.Vertical;
            txtBellemexSql.Size = new System.Drawing.Size(945, 80);
            txtBellemexSql.TabIndex = 14;
            txtBellemexSql.TextBackColor = System.Drawing.Color.Empty;
            // 
            // dgvSqlBellemex
            // 
            dgvSqlBellemex.AllowUserToResizeRows = false;
            DataGridViewCellStyle dataGridViewCellStyle11 = new DataGridViewCellStyle();
            dataGridViewCellStyle11.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle11.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            dataGridViewCellStyle11.SelectionBackColor = System.Drawing.Color.FromArgb(49, 105, 198);
            dataGridViewCellStyle11.SelectionForeColor = System.Drawing.Color.White;
            dgvSqlBellemex.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle11;
            dgvSqlBellemex.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvSqlBellemex.DisableContextMenu = false;
            dgvSqlBellemex.DisableTopLeftMenu = false;
            dgvSqlBellemex.Location = new System.Drawing.Point(3, 46);
            dgvSqlBellemex.Name = "dgvSqlBellemex";
            dgvSqlBellemex.Size = new System.Drawing.Size(945, 232);
            dgvSqlBellemex.TabIndex = 13;
            // 
            // _btnExecuteSqlBellemex
            // 
            _btnExecuteSqlBellemex.Enabled = false;
            _btnExecuteSqlBellemex.Location = new System.Drawing.Point(6, 6);
            _btnExecuteSqlBellemex.Name = "_btnExecuteSqlBellemex";
            _btnExecuteSqlBellemex.Size = new System.Drawing.Size(122, 25);
            _btnExecuteSqlBellemex.TabIndex = 12;
            _btnExecuteSqlBellemex.Values.Text = "Executer commande";
            _btnExecuteSqlBellemex.Click += BtnExecuteSqlBellemex_Click;
            // 
            // TabPage8
            // 
            TabPage8.Controls.Add(cmbSecteur2);
            TabPage8.Controls.Add(ctlAnnee);
            TabPage8.Controls.Add(rdAgentAnnee);
            TabPage8.Controls.Add(rdAgentPeriode);
            TabPage8.Controls.Add(txtDtFinActiviteCL);
            TabPage8.Controls.Add(txtDtDebActiviteCL);
            TabPage8.Controls.Add(txtNbEnrActiviteCL);
            TabPage8.Controls.Add(_btnRechercherActivite);
            TabPage8.Controls.Add(dGridActiviteCL);
            TabPage8.Controls.Add(cmbSecteur1);
            TabPage8.Location = new System.Drawing.Point(4, 23);
            TabPage8.Name = "TabPage8";
            TabPage8.Padding = new Padding(3);
            TabPage8.Size = new System.Drawing.Size(961, 373);
            TabPage8.TabIndex = 7;
            TabPage8.Text = "Activite CL";
            TabPage8.UseVisualStyleBackColor = true;
            // 
            // cmbSecteur2
            // 
            cmbSecteur2.BackStyleType = BackStyleType.Transparent;
            cmbSecteur2.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            cmbSecteur2.Location = new System.Drawing.Point(185, 34);
            cmbSecteur2.Name = "cmbSecteur2";
            cmbSecteur2.Size = new System.Drawing.Size(272, 18);
            cmbSecteur2.TabIndex = 30;
            cmbSecteur2.Titre = "Sect.";
            // 
            // ctlAnnee
            // 
            ctlAnnee.BackStyleType = BackStyleType.Transparent;
            ctlAnnee.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ctlAnnee.Location = new System.Drawing.Point(114, 34);
            ctlAnnee.Name = "ctlAnnee";
            ctlAnnee.ShowLabel = false;
            ctlAnnee.Size = new System.Drawing.Size(45, 18);
            ctlAnnee.TabIndex = 29;
            // 
            // rdAgentAnnee
            // 
            rdAgentAnnee.Location = new System.Drawing.Point(6, 33);
            rdAgentAnnee.Name = "rdAgentAnnee";
            rdAgentAnnee.Size = new System.Drawing.Size(94, 16);
            rdAgentAnnee.TabIndex = 28;
            rdAgentAnnee.Values.Text = "Agent / Annee";
            // 
            // rdAgentPeriode
            // 
            rdAgentPeriode.Checked = true;
            rdAgentPeriode.Location = new System.Drawing.Point(6, 7);
            rdAgentPeriode.Name = "rdAgentPeriode";
            rdAgentPeriode.Size = new System.Drawing.Size(99, 16);
            rdAgentPeriode.TabIndex = 27;
            rdAgentPeriode.Values.Text = "Agent / periode";
            // 
            // txtDtFinActiviteCL
            // 
            txtDtFinActiviteCL.BackStyleType = BackStyleType.Transparent;
            txtDtFinActiviteCL.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtDtFinActiviteCL.LabelText = "Date fin";
            txtDtFinActiviteCL.Location = new System.Drawing.Point(551, 8);
            txtDtFinActiviteCL.MaxDate = new System.DateTime(9998, 12, 31, 0, 0, 0, 0);
            txtDtFinActiviteCL.MinDate = new System.DateTime(1753, 1, 1, 0, 0, 0, 0);
            txtDtFinActiviteCL.Name = "txtDtFinActiviteCL";
            txtDtFinActiviteCL.Size = new System.Drawing.Size(126, 18);
            txtDtFinActiviteCL.TabIndex = 26;
            // 
            // txtDtDebActiviteCL
            // 
            txtDtDebActiviteCL.BackStyleType = BackStyleType.Transparent;
            txtDtDebActiviteCL.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtDtDebActiviteCL.LabelText = "Date début";
            txtDtDebActiviteCL.Location = new System.Drawing.Point(399, 8);
            txtDtDebActiviteCL.MaxDate = new System.DateTime(9998, 12, 31, 0, 0, 0, 0);
            txtDtDebActiviteCL.MinDate = new System.DateTime(1753, 1, 1, 0, 0, 0, 0);
            txtDtDebActiviteCL.Name = "txtDtDebActiviteCL";
            txtDtDebActiviteCL.Size = new System.Drawing.Size(146, 18);
            txtDtDebActiviteCL.TabIndex = 25;
            // 
            // txtNbEnrActiviteCL
            // 
            txtNbEnrActiviteCL.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            txtNbEnrActiviteCL.BackStyleType = BackStyleType.Transparent;
            txtNbEnrActiviteCL.CharacterCasing = CharacterCasing.Upper;
            txtNbEnrActiviteCL.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtNbEnrActiviteCL.LabelText = "Nb. enr.";
            txtNbEnrActiviteCL.Location = new System.Drawing.Point(6, 345);
            txtNbEnrActiviteCL.MaxLength = 255;
            txtNbEnrActiviteCL.Name = "txtNbEnrActiviteCL";
            txtNbEnrActiviteCL.ReadOnly = true;
            txtNbEnrActiviteCL.Size = new System.Drawing.Size(146, 19);
            txtNbEnrActiviteCL.TabIndex = 24;
            txtNbEnrActiviteCL.TextAlign = HorizontalAlignment.Center;
            txtNbEnrActiviteCL.TextBackColor = System.Drawing.Color.Empty;
            // 
            // _btnRechercherActivite
            // 
            _btnRechercherActivite.Location = new System.Drawing.Point(768, 6);
            _btnRechercherActivite.Name = "_btnRechercherActivite";
            _btnRechercherActivite.Size = new System.Drawing.Size(159, 25);
            _btnRechercherActivite.TabIndex = 6;
            _btnRechercherActivite.Values.Text = "Rechercher";
            _btnRechercherActivite.Click += BtnRechercherActivite_Click;
            // 
            // dGridActiviteCL
            // 
            dGridActiviteCL.AllowUserToAddRows = false;
            dGridActiviteCL.AllowUserToDeleteRows = false;
            dGridActiviteCL.AllowUserToResizeRows = false;
            DataGridViewCellStyle dataGridViewCellStyle16 = new DataGridViewCellStyle();
            dataGridViewCellStyle16.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle16.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            dataGridViewCellStyle16.SelectionBackColor = System.Drawing.Color.FromArgb(49, 105, 198);
            dataGridViewCellStyle16.SelectionForeColor = System.Drawing.Color.White;
            dGridActiviteCL.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle16;
            dGridActiviteCL.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dGridActiviteCL.AutoGenerateColumns = false;
            dGridActiviteCL.DataSource = dBindActiviteCL;
            dGridActiviteCL.DisableContextMenu = false;
            dGridActiviteCL.DisableTopLeftMenu = false;
            dGridActiviteCL.Location = new System.Drawing.Point(6, 75);
            dGridActiviteCL.Name = "dGridActiviteCL";
            dGridActiviteCL.ReadOnly = true;
            dGridActiviteCL.Size = new System.Drawing.Size(945, 264);
            dGridActiviteCL.TabIndex = 5;
            // 
            // cmbSecteur1
            // 
            cmbSecteur1.BackStyleType = BackStyleType.Transparent;
            cmbSecteur1.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            cmbSecteur1.Location = new System.Drawing.Point(121, 6);
            cmbSecteur1.Name = "cmbSecteur1";
            cmbSecteur1.Size = new System.Drawing.Size(272, 18);
            cmbSecteur1.TabIndex = 3;
            cmbSecteur1.Titre = "Sect.";
            // 
            // TabPage9
            // 
            TabPage9.Controls.Add(txtNumIdPiece);
            TabPage9.Controls.Add(_btnForceRecalculPiece);
            TabPage9.Controls.Add(cmbTypePiece);
            TabPage9.Controls.Add(lblTxtNbEnrCvo);
            TabPage9.Controls.Add(_btn_CvoViewCotisation);
            TabPage9.Controls.Add(dGrid_CVO);
            TabPage9.Controls.Add(lblNumIdCotisation);
            TabPage9.Controls.Add(_btn_RecalculCVO);
            TabPage9.Location = new System.Drawing.Point(4, 23);
            TabPage9.Name = "TabPage9";
            TabPage9.Padding = new Padding(3);
            TabPage9.Size = new System.Drawing.Size(961, 373);
            TabPage9.TabIndex = 8;
            TabPage9.Text = "CVO";
            TabPage9.UseVisualStyleBackColor = true;
            // 
            // txtNumIdPiece
            // 
            txtNumIdPiece.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            txtNumIdPiece.BackStyleType = BackStyleType.Transparent;
            txtNumIdPiece.ContentBackColor = System.Drawing.Color.Empty;
            txtNumIdPiece.ErrorContentBackColor = System.Drawing.Color.LightSalmon;
            txtNumIdPiece.ErrorTextColor = System.Drawing.Color.Red;
            txtNumIdPiece.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            txtNumIdPiece.LabelText = "ID Pièce";
            txtNumIdPiece.Location = new System.Drawing.Point(293, 324);
            txtNumIdPiece.Margin = new Padding(0);
            txtNumIdPiece.MaximumValue = new decimal(new int[] { -1, -1, -1, 0 });
            txtNumIdPiece.MinimumValue = new decimal(new int[] { 0, 0, 0, 0 });
            txtNumIdPiece.Name = "txtNumIdPiece";
            txtNumIdPiece.ShowZero = true;
            txtNumIdPiece.Size = new System.Drawing.Size(105, 20);
            txtNumIdPiece.TabIndex = 33;
            txtNumIdPiece.TextColor = System.Drawing.Color.Empty;
            txtNumIdPiece.Value = new decimal(new int[] { 0, 0, 0, 0 });
            // 
            // _btnForceRecalculPiece
            // 
            _btnForceRecalculPiece.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            _btnForceRecalculPiece.Location = new System.Drawing.Point(404, 323);
            _btnForceRecalculPiece.Name = "_btnForceRecalculPiece";
            _btnForceRecalculPiece.Size = new System.Drawing.Size(158, 25);
            _btnForceRecalculPiece.TabIndex = 32;
            _btnForceRecalculPiece.Values.Text = "Forcer recalcul";
            _btnForceRecalculPiece.Click += BtnForceRecalculPiece_Click;
            // 
            // cmbTypePiece
            // 
            cmbTypePiece.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            cmbTypePiece.BackStyleType = BackStyleType.Transparent;
            cmbTypePiece.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            cmbTypePiece.Location = new System.Drawing.Point(15, 324);
            cmbTypePiece.Name = "cmbTypePiece";
            cmbTypePiece.Size = new System.Drawing.Size(272, 18);
            cmbTypePiece.TabIndex = 31;
            cmbTypePiece.Titre = "Type pièce";
            // 
            // lblTxtNbEnrCvo
            // 
            lblTxtNbEnrCvo.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            lblTxtNbEnrCvo.BackStyleType = BackStyleType.Transparent;
            lblTxtNbEnrCvo.CharacterCasing = CharacterCasing.Upper;
            lblTxtNbEnrCvo.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            lblTxtNbEnrCvo.LabelText = "Nb. enr.";
            lblTxtNbEnrCvo.Location = new System.Drawing.Point(15, 348);
            lblTxtNbEnrCvo.MaxLength = 255;
            lblTxtNbEnrCvo.Name = "lblTxtNbEnrCvo";
            lblTxtNbEnrCvo.ReadOnly = true;
            lblTxtNbEnrCvo.Size = new System.Drawing.Size(146, 19);
            lblTxtNbEnrCvo.TabIndex = 27;
            lblTxtNbEnrCvo.TextAlign = HorizontalAlignment.Center;
            lblTxtNbEnrCvo.TextBackColor = System.Drawing.Color.Empty;
            // 
            // _btn_CvoViewCotisation
            // 
            _btn_CvoViewCotisation.Location = new System.Drawing.Point(376, 15);
            _btn_CvoViewCotisation.Name = "_btn_CvoViewCotisation";
            _btn_CvoViewCotisation.Size = new System.Drawing.Size(158, 25);
            _btn_CvoViewCotisation.TabIndex = 26;
            _btn_CvoViewCotisation.Values.Text = "Voir cotisation";
            _btn_CvoViewCotisation.Click += Btn_CvoViewCotisation_Click;
            // 
            // dGrid_CVO
            // 
            dGrid_CVO.AllowUserToAddRows = false;
            dGrid_CVO.AllowUserToDeleteRows = false;
            dGrid_CVO.AllowUserToResizeRows = false;
            DataGridViewCellStyle dataGridViewCellStyle21 = new DataGridViewCellStyle();
            dataGridViewCellStyle21.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle21.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            dataGridViewCellStyle21.SelectionBackColor = System.Drawing.Color.FromArgb(49, 105, 198);
            dataGridViewCellStyle21.SelectionForeColor = System.Drawing.Color.White;
            dGrid_CVO.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle21;
            dGrid_CVO.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dGrid_CVO.AutoGenerateColumns = false;
            dGrid_CVO.DataSource = dBindCVO;
            dGrid_CVO.DisableContextMenu = false;
            dGrid_CVO.DisableTopLeftMenu = false;
            dGrid_CVO.Location = new System.Drawing.Point(10, 46);
            dGrid_CVO.Name = "dGrid_CVO";
            dGrid_CVO.ReadOnly = true;
            dGrid_CVO.Size = new System.Drawing.Size(945, 271);
            dGrid_CVO.TabIndex = 25;
            // 
            // lblNumIdCotisation
            // 
            lblNumIdCotisation.BackStyleType = BackStyleType.Transparent;
            lblNumIdCotisation.ContentBackColor = System.Drawing.Color.Empty;
            lblNumIdCotisation.ErrorContentBackColor = System.Drawing.Color.LightSalmon;
            lblNumIdCotisation.ErrorTextColor = System.Drawing.Color.Red;
            lblNumIdCotisation.Font = new System.Drawing.Font("Arial", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            lblNumIdCotisation.LabelText = "ID Cotisation";
            lblNumIdCotisation.Location = new System.Drawing.Point(15, 18);
            lblNumIdCotisation.Margin = new Padding(0);
            lblNumIdCotisation.MaximumValue = new decimal(new int[] { -1, -1, -1, 0 });
            lblNumIdCotisation.MinimumValue = new decimal(new int[] { 0, 0, 0, 0 });
            lblNumIdCotisation.Name = "lblNumIdCotisation";
            lblNumIdCotisation.ShowZero = true;
            lblNumIdCotisation.Size = new System.Drawing.Size(146, 20);
            lblNumIdCotisation.TabIndex = 24;
            lblNumIdCotisation.TextColor = System.Drawing.Color.Empty;
            lblNumIdCotisation.Value = new decimal(new int[] { 0, 0, 0, 0 });
            // 
            // _btn_RecalculCVO
            // 
            _btn_RecalculCVO.Location = new System.Drawing.Point(203, 15);
            _btn_RecalculCVO.Name = "_btn_RecalculCVO";
            _btn_RecalculCVO.Size = new System.Drawing.Size(158, 25);
            _btn_RecalculCVO.TabIndex = 3;
            _btn_RecalculCVO.Values.Text = "Recalculer CVO";
            _btn_RecalculCVO.Click += Btn_RecalculCVO_Click;
            // 
            // TestForm
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 14F);
            AutoScaleMode = AutoScaleMode.Font;
            BanniereImage = (System.Drawing.Image)resources.GetObject("$this.BanniereImage");
            BanniereTexte = "Cet écran permet de réaliser différents tests";
            BanniereTitre = "Ecran de test";
            ClientSize = new System.Drawing.Size(969, 511);
            Controls.Add(TabControl1);
            Cursor = Cursors.Default;
            Name = "TestForm";
            ShowBanniere = true;
            ShowStatusStrip = true;
            Text = "Ecran de test";
            Controls.SetChildIndex(TabControl1, 0);
            ((ISupportInitialize)dBind1).EndInit();
            TabControl1.ResumeLayout(false);
            TabPage2.ResumeLayout(false);
            TabPage2.PerformLayout();
            ((ISupportInitialize)lblDtDetenteur).EndInit();
            ((ISupportInitialize)_ctlTiers1).EndInit();
            ((ISupportInitialize)ctlDetenteur1).EndInit();
            ((ISupportInitialize)_ctlOrganisme).EndInit();
            ((ISupportInitialize)ctlDept2).EndInit();
            ((ISupportInitialize)_ctlZone).EndInit();
            ((ISupportInitialize)ctlDept1).EndInit();
            ((ISupportInitialize)ctlPeriode).EndInit();
            ((ISupportInitialize)txtResult).EndInit();
            ((ISupportInitialize)ctlBov1).EndInit();
            ((ISupportInitialize)ctlBov2).EndInit();
            TabPage3.ResumeLayout(false);
            TabPage3.PerformLayout();
            PanCnxManuelle.ResumeLayout(false);
            ((ISupportInitialize)TxtDatabaseName).EndInit();
            ((ISupportInitialize)TxtPassword).EndInit();
            ((ISupportInitialize)TxtServeur).EndInit();
            ((ISupportInitialize)TxtService).EndInit();
            ((ISupportInitialize)TxtSchema).EndInit();
            ((ISupportInitialize)TxtUserId).EndInit();
            ((ISupportInitialize)CmbExistingCnx).EndInit();
            ((ISupportInitialize)txtDateOracle).EndInit();
            ((ISupportInitialize)txtMuseSql).EndInit();
            ((ISupportInitialize)dgwSqlMuse).EndInit();
            TabPage7.ResumeLayout(false);
            ((ISupportInitialize)this.BoxSynchroMuse.Panel).EndInit();
            this.BoxSynchroMuse.Panel.ResumeLayout(false);
            ((ISupportInitialize)this.BoxSynchroMuse).EndInit();
            this.BoxSynchroMuse.ResumeLayout(false);
            ((ISupportInitialize)this.BoxDiversMuse.Panel).EndInit();
            this.BoxDiversMuse.Panel.ResumeLayout(false);
            ((ISupportInitialize)this.BoxDiversMuse).EndInit();
            this.BoxDiversMuse.ResumeLayout(false);
            ((ISupportInitialize)this.BoxRechargementMuse.Panel).EndInit();
            this.BoxRechargementMuse.Panel.ResumeLayout(false);
            this.BoxRechargementMuse.Panel.PerformLayout();
            ((ISupportInitialize)this.BoxRechargementMuse).EndInit();
            this.BoxRechargementMuse.ResumeLayout(false);
            ((ISupportInitialize)this.CmbMuseToUse).EndInit();
            TabPage4.ResumeLayout(false);
            TabPage5.ResumeLayout(false);
            ((ISupportInitialize)txtSequenceVolaille).EndInit();
            ((ISupportInitialize)cmbDepartement).EndInit();
            TabPage6.ResumeLayout(false);
            ((ISupportInitialize)txtBellemexNbEnr).EndInit();
            ((ISupportInitialize)txtBellemexSql).EndInit();
            ((ISupportInitialize)dgvSqlBellemex).EndInit();
            TabPage8.ResumeLayout(false);
            TabPage8.PerformLayout();
            ((ISupportInitialize)cmbSecteur2).EndInit();
            ((ISupportInitialize)ctlAnnee).EndInit();
            ((ISupportInitialize)txtDtFinActiviteCL).EndInit();
            ((ISupportInitialize)txtDtDebActiviteCL).EndInit();
            ((ISupportInitialize)txtNbEnrActiviteCL).EndInit();
            ((ISupportInitialize)dGridActiviteCL).EndInit();
            ((ISupportInitialize)dBindActiviteCL).EndInit();
            ((ISupportInitialize)cmbSecteur1).EndInit();
            TabPage9.ResumeLayout(false);
            ((ISupportInitialize)txtNumIdPiece).EndInit();
            ((ISupportInitialize)cmbTypePiece).EndInit();
            ((ISupportInitialize)lblTxtNbEnrCvo).EndInit();
            ((ISupportInitialize)dGrid_CVO).EndInit();
            ((ISupportInitialize)dBindCVO).EndInit();
            ((ISupportInitialize)lblNumIdCotisation).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        internal BindingSource dBind1;

        internal DataGridViewTextBoxColumn LibelleOrganismeNomCourtDataGridViewTextBoxColumn;

        internal DataGridViewTextBoxColumn LibelleOrganismeNomLongDataGridViewTextBoxColumn;

        internal KryptonContextMenuHeading KryptonContextMenuHeading1;

        internal KryptonContextMenuHeading KryptonContextMenuHeading2;

        private KryptonContextMenu KryptonContextMenu1;

        private KryptonContextMenuItems KryptonContextMenuItems1;

        private KryptonContextMenuItem KryptonContextMenuItem1;

        private KryptonContextMenuItems KryptonContextMenuItems2;

        private KryptonContextMenuItem KryptonContextMenuItem2;

        private KryptonCommand KryptonCommand1;
        private KryptonBorderEdge KryptonBorderBottom;

        internal TabControl TabControl1;

        internal TabPage TabPage2;

        internal LabeledTextBox txtResult;

        private KryptonButton _btnCompare;

        internal Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector ctlBov1;

        internal Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector ctlBov2;

        internal TabPage TabPage3;

        private KryptonLabel lblDateResult;

        private KryptonButton _btnConvertOracleDate;

        internal LabeledDecimalTextBox txtDateOracle;

        private KryptonRadioButton RadManuel;

        internal LabeledTextBox txtMuseSql;

        internal GallaTor.Winforms.Krypton.Controls.DataGridView dgwSqlMuse;

        private KryptonButton _btnExecuteCommand;
        internal TabPage TabPage4;
        private KryptonListBox lboTriTiers;
        private KryptonButton _BtnSortDesc;
        private KryptonButton _btnSortAsc;
        internal TabPage TabPage5;
        private KryptonButton _btnRecreerTable;
        private KryptonButton _btnMajPorc;
        private KryptonButton _btnMajVolaille;
        internal LabeledTextBox txtSequenceVolaille;
        internal Lordaren.Winforms.Krypton.Controls.DepartementSelector cmbDepartement;
        internal TabPage TabPage6;
        internal LabeledTextBox txtBellemexNbEnr;
        internal LabeledTextBox txtBellemexSql;
        internal GallaTor.Winforms.Krypton.Controls.DataGridView dgvSqlBellemex;
        private KryptonButton _btnExecuteSqlBellemex;
        private KryptonButton _btnSyncDataBellemex;
        internal TabPage TabPage7;
        private KryptonButton _btnSynchroniserTitres;
        private KryptonButton _btn_Reload_Muse;
        private KryptonButton _btn_SynchroTiersTitres;
        private KryptonButton _btnGenMsTiersRazRemise;
        internal FolderBrowserDialog dial_Folder;
        private KryptonButton _btnRechargementMuseTotal;
        internal TabPage TabPage8;
        private KryptonButton _btnRechercherActivite;
        internal GallaTor.Winforms.Krypton.Controls.DataGridView dGridActiviteCL;
        internal BindingSource dBindActiviteCL;
        internal LabeledComboBox cmbSecteur1;
        internal LabeledTextBox txtNbEnrActiviteCL;
        internal LabeledDateSelector txtDtDebActiviteCL;
        internal LabeledDateSelector txtDtFinActiviteCL;
        internal GallaTor.Winforms.Krypton.Controls.AnneeSelector ctlAnnee;
        private KryptonRadioButton rdAgentAnnee;
        private KryptonRadioButton rdAgentPeriode;
        internal LabeledComboBox cmbSecteur2;
        internal TabPage TabPage9;
        internal GallaTor.Winforms.Krypton.Controls.DataGridView dGrid_CVO;
        internal LabeledDecimalTextBox lblNumIdCotisation;

        private ComponentFactory.Krypton.Toolkit.KryptonButton _btn_RecalculCVO;
        internal System.Windows.Forms.BindingSource dBindCVO;
        private KryptonButton _btn_CvoViewCotisation;
        internal LabeledTextBox lblTxtNbEnrCvo;
        internal LabeledDecimalTextBox txtNumIdPiece;
        private KryptonButton _btnForceRecalculPiece;

        internal LabeledComboBox cmbTypePiece;

        private KryptonButton _btnVoirPeriode;
        internal Lordaren.Facturation.Winforms.Krypton.Controls.PeriodeSelector ctlPeriode;
        private KryptonButton _btnDept1;
        internal Lordaren.Winforms.Krypton.Controls.DepartementSelector ctlDept1;
        private Lordaren.Winforms.Krypton.Controls.DepartementSelector _ctlZone;
        private Lordaren.Winforms.Krypton.Controls.OrganismeSelector _ctlOrganisme;
        private KryptonButton _btnDept2;
        internal Lordaren.Winforms.Krypton.Controls.DepartementSelector ctlDept2;
        private KryptonButton _btnDetenteur1;
        private Lordaren.Winforms.Krypton.Controls.TiersSelector _ctlTiers1;
        internal Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector ctlDetenteur1;
        internal LabeledDateSelector lblDtDetenteur;
        private KryptonButton _btnSelectDetenteurFromDate;
        internal KryptonCheckBox ckIsDesingMode;
        private KryptonRadioButton RadExistingCnx;
        private LabeledComboBox CmbExistingCnx;
        private LabeledTextBox TxtUserId;
        private LabeledTextBox TxtSchema;
        private Panel PanCnxManuelle;
        private LabeledTextBox TxtDatabaseName;
        private LabeledTextBox TxtPassword;
        private LabeledTextBox TxtServeur;
        private LabeledTextBox TxtService;
        private GroupBoxPanel BoxSynchroMuse;
        private GroupBoxPanel BoxDiversMuse;
        private GroupBoxPanel BoxRechargementMuse;
        private KryptonBorderEdge kryptonBorderEdge1;
        private LabeledComboBox CmbMuseToUse;

        private KryptonButton btnRechercherActivite
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnRechercherActivite;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnRechercherActivite is not null)
                {
                    _btnRechercherActivite.Click -= BtnRechercherActivite_Click;
                }

                _btnRechercherActivite = value;
                if (_btnRechercherActivite is not null)
                {
                    _btnRechercherActivite.Click += BtnRechercherActivite_Click;
                }
            }
        }

        private KryptonButton btn_RecalculCVO
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btn_RecalculCVO;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btn_RecalculCVO is not null)
                {
                    _btn_RecalculCVO.Click -= Btn_RecalculCVO_Click;
                }

                _btn_RecalculCVO = value;
                if (_btn_RecalculCVO is not null)
                {
                    _btn_RecalculCVO.Click += Btn_RecalculCVO_Click;
                }
            }
        }

        private KryptonButton btn_CvoViewCotisation
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btn_CvoViewCotisation;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btn_CvoViewCotisation is not null)
                {
                    _btn_CvoViewCotisation.Click -= Btn_CvoViewCotisation_Click;
                }

                _btn_CvoViewCotisation = value;
                if (_btn_CvoViewCotisation is not null)
                {
                    _btn_CvoViewCotisation.Click += Btn_CvoViewCotisation_Click;
                }
            }
        }

        private KryptonButton btnForceRecalculPiece
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnForceRecalculPiece;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnForceRecalculPiece is not null)
                {
                    _btnForceRecalculPiece.Click -= BtnForceRecalculPiece_Click;
                }

                _btnForceRecalculPiece = value;
                if (_btnForceRecalculPiece is not null)
                {
                    _btnForceRecalculPiece.Click += BtnForceRecalculPiece_Click;
                }
            }
        }

        private KryptonButton btnVoirPeriode
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnVoirPeriode;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnVoirPeriode is not null)
                {
                    _btnVoirPeriode.Click -= BtnVoirPeriode_Click;
                }

                _btnVoirPeriode = value;
                if (_btnVoirPeriode is not null)
                {
                    _btnVoirPeriode.Click += BtnVoirPeriode_Click;
                }
            }
        }

        private KryptonButton btnDept1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnDept1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnDept1 is not null)
                {
                    _btnDept1.Click -= BtnDept1_Click;
                }

                _btnDept1 = value;
                if (_btnDept1 is not null)
                {
                    _btnDept1.Click += BtnDept1_Click;
                }
            }
        }

        internal Lordaren.Winforms.Krypton.Controls.DepartementSelector ctlZone
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _ctlZone;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ctlZone is not null)
                {
                    _ctlZone.DepartementChanged -= CtlZone_DepartementChanged;
                }

                _ctlZone = value;
                if (_ctlZone is not null)
                {
                    _ctlZone.DepartementChanged += CtlZone_DepartementChanged;
                }
            }
        }

        internal Lordaren.Winforms.Krypton.Controls.OrganismeSelector ctlOrganisme
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _ctlOrganisme;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ctlOrganisme is not null)
                {
                    _ctlOrganisme.OrganismeChanged -= CtlOrganisme_OrganismeChanged;
                }

                _ctlOrganisme = value;
                if (_ctlOrganisme is not null)
                {
                    _ctlOrganisme.OrganismeChanged += CtlOrganisme_OrganismeChanged;
                }
            }
        }

        private KryptonButton btnDept2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnDept2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnDept2 is not null)
                {
                    _btnDept2.Click -= BtnDept2_Click;
                }

                _btnDept2 = value;
                if (_btnDept2 is not null)
                {
                    _btnDept2.Click += BtnDept2_Click;
                }
            }
        }

        private KryptonButton btnDetenteur1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnDetenteur1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnDetenteur1 is not null)
                {
                    _btnDetenteur1.Click -= BtnDetenteur1_Click;
                }

                _btnDetenteur1 = value;
                if (_btnDetenteur1 is not null)
                {
                    _btnDetenteur1.Click += BtnDetenteur1_Click;
                }
            }
        }

        internal Lordaren.Winforms.Krypton.Controls.TiersSelector ctlTiers1
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _ctlTiers1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ctlTiers1 is not null)
                {
                    _ctlTiers1.TiersLoaded -= CtlTiers1_TiersLoaded;
                    _ctlTiers1.TiersErased -= CtlTiers1_TiersErased;
                }

                _ctlTiers1 = value;
                if (_ctlTiers1 is not null)
                {
                    _ctlTiers1.TiersLoaded += CtlTiers1_TiersLoaded;
                    _ctlTiers1.TiersErased += CtlTiers1_TiersErased;
                }
            }
        }
        private KryptonButton btnSelectDetenteurFromDate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnSelectDetenteurFromDate;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnSelectDetenteurFromDate is not null)
                {
                    _btnSelectDetenteurFromDate.Click -= BtnSelectDetenteurFromDate_Click;
                }

                _btnSelectDetenteurFromDate = value;
                if (_btnSelectDetenteurFromDate is not null)
                {
                    _btnSelectDetenteurFromDate.Click += BtnSelectDetenteurFromDate_Click;
                }
            }
        }

        private KryptonButton btnConvertOracleDate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnConvertOracleDate;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnConvertOracleDate is not null)
                {
                    _btnConvertOracleDate.Click -= BtnConvertOracleDate_Click;
                }

                _btnConvertOracleDate = value;
                if (_btnConvertOracleDate is not null)
                {
                    _btnConvertOracleDate.Click += BtnConvertOracleDate_Click;
                }
            }
        }

        private KryptonButton btnExecuteCommand
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnExecuteCommand;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnExecuteCommand is not null)
                {
                    _btnExecuteCommand.Click -= BtnExecuteCommand_Click;
                }

                _btnExecuteCommand = value;
                if (_btnExecuteCommand is not null)
                {
                    _btnExecuteCommand.Click += BtnExecuteCommand_Click;
                }
            }
        }

        private KryptonButton btnCompare
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnCompare;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnCompare is not null)
                {
                    _btnCompare.Click -= BtnCompare_Click;
                }

                _btnCompare = value;
                if (_btnCompare is not null)
                {
                    _btnCompare.Click += BtnCompare_Click;
                }
            }
        }

        private KryptonButton BtnSortDesc
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _BtnSortDesc;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_BtnSortDesc is not null)
                {
                    _BtnSortDesc.Click -= BtnSortDesc_Click;
                }

                _BtnSortDesc = value;
                if (_BtnSortDesc is not null)
                {
                    _BtnSortDesc.Click += BtnSortDesc_Click;
                }
            }
        }

        private KryptonButton btnSortAsc
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnSortAsc;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnSortAsc is not null)
                {
                    _btnSortAsc.Click -= BtnSortAsc_Click;
                }

                _btnSortAsc = value;
                if (_btnSortAsc is not null)
                {
                    _btnSortAsc.Click += BtnSortAsc_Click;
                }
            }
        }

        private KryptonButton btnRecreerTable
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnRecreerTable;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnRecreerTable is not null)
                {
                    _btnRecreerTable.Click -= BtnRecreerTable_Click;
                }

                _btnRecreerTable = value;
                if (_btnRecreerTable is not null)
                {
                    _btnRecreerTable.Click += BtnRecreerTable_Click;
                }
            }
        }

        private KryptonButton btnMajPorc
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnMajPorc;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnMajPorc is not null)
                {
                    _btnMajPorc.Click -= BtnMajPorc_Click;
                }

                _btnMajPorc = value;
                if (_btnMajPorc is not null)
                {
                    _btnMajPorc.Click += BtnMajPorc_Click;
                }
            }
        }

        private KryptonButton btnMajVolaille
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnMajVolaille;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnMajVolaille is not null)
                {
                    _btnMajVolaille.Click -= BtnMajVolaille_Click;
                }

                _btnMajVolaille = value;
                if (_btnMajVolaille is not null)
                {
                    _btnMajVolaille.Click += BtnMajVolaille_Click;
                }
            }
        }

        private KryptonButton btnExecuteSqlBellemex
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnExecuteSqlBellemex;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnExecuteSqlBellemex is not null)
                {
                    _btnExecuteSqlBellemex.Click -= BtnExecuteSqlBellemex_Click;
                }

                _btnExecuteSqlBellemex = value;
                if (_btnExecuteSqlBellemex is not null)
                {
                    _btnExecuteSqlBellemex.Click += BtnExecuteSqlBellemex_Click;
                }
            }
        }

        private KryptonButton btnSyncDataBellemex
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnSyncDataBellemex;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnSyncDataBellemex is not null)
                {
                    _btnSyncDataBellemex.Click -= BtnSyncDataBellemex_Click;
                }

                _btnSyncDataBellemex = value;
                if (_btnSyncDataBellemex is not null)
                {
                    _btnSyncDataBellemex.Click += BtnSyncDataBellemex_Click;
                }
            }
        }

        private KryptonButton btnSynchroniserTitres
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnSynchroniserTitres;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnSynchroniserTitres is not null)
                {
                    _btnSynchroniserTitres.Click -= BtnSynchroniserTitres_Click;
                }

                _btnSynchroniserTitres = value;
                if (_btnSynchroniserTitres is not null)
                {
                    _btnSynchroniserTitres.Click += BtnSynchroniserTitres_Click;
                }
            }
        }

        private KryptonButton btn_Reload_Muse
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btn_Reload_Muse;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btn_Reload_Muse is not null)
                {
                    _btn_Reload_Muse.Click -= Btn_Reload_Muse_Click;
                }

                _btn_Reload_Muse = value;
                if (_btn_Reload_Muse is not null)
                {
                    _btn_Reload_Muse.Click += Btn_Reload_Muse_Click;
                }
            }
        }

        private KryptonButton btn_SynchroTiersTitres
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btn_SynchroTiersTitres;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btn_SynchroTiersTitres is not null)
                {
                    _btn_SynchroTiersTitres.Click -= Btn_SynchroTiersTitres_Click;
                }

                _btn_SynchroTiersTitres = value;
                if (_btn_SynchroTiersTitres is not null)
                {
                    _btn_SynchroTiersTitres.Click += Btn_SynchroTiersTitres_Click;
                }
            }
        }

        private KryptonButton btnGenMsTiersRazRemise
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnGenMsTiersRazRemise;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnGenMsTiersRazRemise is not null)
                {
                    _btnGenMsTiersRazRemise.Click -= BtnGenMsTiersRazRemise_Click;
                }

                _btnGenMsTiersRazRemise = value;
                if (_btnGenMsTiersRazRemise is not null)
                {
                    _btnGenMsTiersRazRemise.Click += BtnGenMsTiersRazRemise_Click;
                }
            }
        }

        private KryptonButton btnRechargementMuseTotal
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnRechargementMuseTotal;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnRechargementMuseTotal is not null)
                {
                    _btnRechargementMuseTotal.Click -= BtnRechargementMuseTotal_Click;
                }

                _btnRechargementMuseTotal = value;
                if (_btnRechargementMuseTotal is not null)
                {
                    _btnRechargementMuseTotal.Click += BtnRechargementMuseTotal_Click;
                }
            }
        }

    }
}
