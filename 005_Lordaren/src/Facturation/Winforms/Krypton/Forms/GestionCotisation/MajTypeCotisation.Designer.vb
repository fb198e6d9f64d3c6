Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class MajTypeCotisation
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

  'Form remplace la méthode Dispose pour nettoyer la liste des composants.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      RemoveHandler _TypeCotisation.DataStateChanged, AddressOf _TypeCotisation_DataStateChanged
    End If
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajTypeCotisation))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.hgrArticles = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
    Me.dgwArticles = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.CodeModeDecompte = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.dBindModeDecompte = New System.Windows.Forms.BindingSource(Me.components)
    Me.CodeTarifArticle = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.dBindTarifs = New System.Windows.Forms.BindingSource(Me.components)
    Me.TarifMontantHT = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.QuantiteFixe = New GallaTor.Winforms.Krypton.Controls.DataGridViewDecimalTextBoxColumn()
    Me.Facultatif = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.col_Facultatif_ActiveDefaut = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.dBindTypeCotisArticle = New System.Windows.Forms.BindingSource(Me.components)
    Me.dBindTypeCotisation = New System.Windows.Forms.BindingSource(Me.components)
    Me.Btn_Enregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.hgrGeneral = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
    Me.tabEspeces = New System.Windows.Forms.TabControl()
    Me.tabPgBovins = New System.Windows.Forms.TabPage()
    Me.KryptonBorderEdge4 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
    Me.KryptonBorderEdge3 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
    Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
    Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
    Me.PictureBox3 = New System.Windows.Forms.PictureBox()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.PictureBox2 = New System.Windows.Forms.PictureBox()
    Me.ckAvecVeauxCPB = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationR2Conv = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationR2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationN98 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationBouclesNaisBovin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFactMouvements = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ck_NbBovinsArrondi = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationN10 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecFacturationR2Elec = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecCotisationCPB = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckAvecForfaitNotifElec = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.txtFranchiseN98 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
    Me.chkRemiseN98 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.txtRemiseElect = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
    Me.txtNbBovinMax = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
    Me.txtNbBovinMin = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
    Me.chkAvecRemiseElect = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.tabPgOviCap = New System.Windows.Forms.TabPage()
    Me.ckAvecDocCircOC = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckForfaitNotifElecOC = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.dtRechActifsOC = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
    Me.chkOnlyActifsDateJour = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.tabPgVolailles = New System.Windows.Forms.TabPage()
    Me.dGridDetailsCoupDurVolailles = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.dBindTypeVolaille = New System.Windows.Forms.BindingSource(Me.components)
    Me.dBindDetailsCoupDurVolailles = New System.Windows.Forms.BindingSource(Me.components)
    Me.ckCaisseCoupDurVolailles = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckUseDtMiseFact = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.txtDtCreationForcee = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
    Me.ckForceDateCreation = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckDetailVolailles = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckForfElevVolailles = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.LabeledTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.txtTitreArticleFacultatif = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.ck_AvecArticleFacultatif = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.cmbSousType = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbModeSelection = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbDepartement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbPrestation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.txtCampagne = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.txtOrganisme = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.txtLibelle = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.txtEspece = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.Pan_AvertModifInterdite = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
    Me.PicBox_Avertissement = New System.Windows.Forms.PictureBox()
    Me.Lbl_Avertissement = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    CType(Me.hgrArticles, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.hgrArticles.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.hgrArticles.Panel.SuspendLayout()
    Me.hgrArticles.SuspendLayout()
    CType(Me.dgwArticles, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindModeDecompte, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindTarifs, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindTypeCotisArticle, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.hgrGeneral, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.hgrGeneral.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.hgrGeneral.Panel.SuspendLayout()
    Me.hgrGeneral.SuspendLayout()
    Me.tabEspeces.SuspendLayout()
    Me.tabPgBovins.SuspendLayout()
    CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtFranchiseN98, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtRemiseElect, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtNbBovinMax, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtNbBovinMin, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tabPgOviCap.SuspendLayout()
    CType(Me.dtRechActifsOC, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tabPgVolailles.SuspendLayout()
    CType(Me.dGridDetailsCoupDurVolailles, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindTypeVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindDetailsCoupDurVolailles, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtDtCreationForcee, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtTitreArticleFacultatif, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbSousType, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbModeSelection, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbPrestation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtCampagne, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtEspece, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Pan_AvertModifInterdite, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Pan_AvertModifInterdite.SuspendLayout()
    CType(Me.PicBox_Avertissement, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'btnFermer
    '
    Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnFermer.Location = New System.Drawing.Point(829, 578)
    Me.btnFermer.Name = "btnFermer"
    Me.btnFermer.Size = New System.Drawing.Size(71, 25)
    Me.btnFermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.btnFermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.btnFermer.TabIndex = 3
    Me.btnFermer.Values.Image = CType(resources.GetObject("btnFermer.Values.Image"), System.Drawing.Image)
    Me.btnFermer.Values.Text = "Fermer"
    '
    'hgrArticles
    '
    Me.hgrArticles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.hgrArticles.Location = New System.Drawing.Point(3, 415)
    Me.hgrArticles.Name = "hgrArticles"
    '
    'hgrArticles.Panel
    '
    Me.hgrArticles.Panel.Controls.Add(Me.dgwArticles)
    Me.hgrArticles.Size = New System.Drawing.Size(898, 157)
    Me.hgrArticles.TabIndex = 1
    Me.hgrArticles.ValuesPrimary.Description = "Nb. articles : {0}"
    Me.hgrArticles.ValuesPrimary.Heading = "Liste des articles figurants dans ce type de cotisation"
    Me.hgrArticles.ValuesPrimary.Image = CType(resources.GetObject("hgrArticles.ValuesPrimary.Image"), System.Drawing.Image)
    Me.hgrArticles.ValuesSecondary.Heading = "Cliquez sur une ligne pour la modifier. Appuyez <Suppr> pour la supprimer. Ajoutez une nouvelle ligne en utilisant la dernière ligne."
    '
    'dgwArticles
    '
    Me.dgwArticles.AllowUserToResizeRows = False
    DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
    Me.dgwArticles.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    Me.dgwArticles.AutoGenerateColumns = False
    Me.dgwArticles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodeModeDecompte, Me.CodeTarifArticle, Me.TarifMontantHT, Me.QuantiteFixe, Me.Facultatif, Me.col_Facultatif_ActiveDefaut})
    Me.dgwArticles.DataSource = Me.dBindTypeCotisArticle
    Me.dgwArticles.DisableContextMenu = False
    Me.dgwArticles.DisableTopLeftMenu = False
    Me.dgwArticles.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgwArticles.Location = New System.Drawing.Point(0, 0)
    Me.dgwArticles.Name = "dgwArticles"
    Me.dgwArticles.RowHeadersWidth = 22
    Me.dgwArticles.Size = New System.Drawing.Size(896, 113)
    Me.dgwArticles.TabIndex = 0
    '
    'CodeModeDecompte
    '
    Me.CodeModeDecompte.DataPropertyName = "CodeModeDecompte"
    Me.CodeModeDecompte.DataSource = Me.dBindModeDecompte
    Me.CodeModeDecompte.DisplayMember = "Description"
    Me.CodeModeDecompte.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
    Me.CodeModeDecompte.DisplayStyleForCurrentCellOnly = True
    Me.CodeModeDecompte.HeaderText = "Mode de décompte de la quantité"
    Me.CodeModeDecompte.Name = "CodeModeDecompte"
    Me.CodeModeDecompte.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.CodeModeDecompte.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.CodeModeDecompte.ValueMember = "Id"
    Me.CodeModeDecompte.Width = 250
    '
    'dBindModeDecompte
    '
    Me.dBindModeDecompte.AllowNew = False
    Me.dBindModeDecompte.DataSource = GetType(GallaTor.UI.Specialized.StringComboItem)
    '
    'CodeTarifArticle
    '
    Me.CodeTarifArticle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.CodeTarifArticle.DataPropertyName = "CodeTarifArticle"
    Me.CodeTarifArticle.DataSource = Me.dBindTarifs
    Me.CodeTarifArticle.DisplayMember = "Description"
    Me.CodeTarifArticle.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
    Me.CodeTarifArticle.DisplayStyleForCurrentCellOnly = True
    Me.CodeTarifArticle.HeaderText = "Tarification à utiliser"
    Me.CodeTarifArticle.Name = "CodeTarifArticle"
    Me.CodeTarifArticle.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.CodeTarifArticle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.CodeTarifArticle.ValueMember = "Id"
    '
    'dBindTarifs
    '
    Me.dBindTarifs.AllowNew = False
    Me.dBindTarifs.DataSource = GetType(GallaTor.UI.Specialized.IntegerComboItem)
    '
    'TarifMontantHT
    '
    Me.TarifMontantHT.DataPropertyName = "TarifMontantHT"
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle2.Format = "C2"
    Me.TarifMontantHT.DefaultCellStyle = DataGridViewCellStyle2
    Me.TarifMontantHT.HeaderText = "P.U H.T"
    Me.TarifMontantHT.Name = "TarifMontantHT"
    Me.TarifMontantHT.Width = 80
    '
    'QuantiteFixe
    '
    Me.QuantiteFixe.DataPropertyName = "QuantiteFixe"
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.QuantiteFixe.DefaultCellStyle = DataGridViewCellStyle3
    Me.QuantiteFixe.HeaderText = "Quantité fixe"
    Me.QuantiteFixe.MaximumDecimales = 3
    Me.QuantiteFixe.MaximumValue = New Decimal(New Integer() {999999999, 0, 0, 196608})
    Me.QuantiteFixe.MaxLength = 10
    Me.QuantiteFixe.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.QuantiteFixe.Name = "QuantiteFixe"
    Me.QuantiteFixe.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.QuantiteFixe.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    '
    'Facultatif
    '
    Me.Facultatif.DataPropertyName = "Facultatif"
    Me.Facultatif.HeaderText = "Facultatif"
    Me.Facultatif.Name = "Facultatif"
    Me.Facultatif.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.Facultatif.Width = 60
    '
    'col_Facultatif_ActiveDefaut
    '
    Me.col_Facultatif_ActiveDefaut.DataPropertyName = "FacultatifActiveDefaut"
    Me.col_Facultatif_ActiveDefaut.HeaderText = "Active"
    Me.col_Facultatif_ActiveDefaut.Name = "col_Facultatif_ActiveDefaut"
    Me.col_Facultatif_ActiveDefaut.Width = 60
    '
    'dBindTypeCotisArticle
    '
    Me.dBindTypeCotisArticle.DataMember = "Articles"
    Me.dBindTypeCotisArticle.DataSource = Me.dBindTypeCotisation
    '
    'dBindTypeCotisation
    '
    Me.dBindTypeCotisation.DataSource = GetType(Lordaren.Facturation.Objets.TypeCotisation)
    '
    'Btn_Enregistrer
    '
    Me.Btn_Enregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Enregistrer.Location = New System.Drawing.Point(713, 3)
    Me.Btn_Enregistrer.Name = "Btn_Enregistrer"
    Me.Btn_Enregistrer.Size = New System.Drawing.Size(179, 25)
    Me.Btn_Enregistrer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.Btn_Enregistrer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.Btn_Enregistrer.TabIndex = 10
    Me.Btn_Enregistrer.Values.Image = CType(resources.GetObject("Btn_Enregistrer.Values.Image"), System.Drawing.Image)
    Me.Btn_Enregistrer.Values.Text = "Enregistrer les modifications"
    '
    'Btn_Annuler
    '
    Me.Btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Annuler.Location = New System.Drawing.Point(713, 34)
    Me.Btn_Annuler.Name = "Btn_Annuler"
    Me.Btn_Annuler.Size = New System.Drawing.Size(179, 25)
    Me.Btn_Annuler.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.Btn_Annuler.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.Btn_Annuler.TabIndex = 11
    Me.Btn_Annuler.Values.Image = CType(resources.GetObject("Btn_Annuler.Values.Image"), System.Drawing.Image)
    Me.Btn_Annuler.Values.Text = "Annuler les modifications"
    '
    'hgrGeneral
    '
    Me.hgrGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.hgrGeneral.HeaderVisibleSecondary = False
    Me.hgrGeneral.Location = New System.Drawing.Point(3, 86)
    Me.hgrGeneral.Name = "hgrGeneral"
    '
    'hgrGeneral.Panel
    '
    Me.hgrGeneral.Panel.Controls.Add(Me.tabEspeces)
    Me.hgrGeneral.Panel.Controls.Add(Me.LabeledTextBox1)
    Me.hgrGeneral.Panel.Controls.Add(Me.txtTitreArticleFacultatif)
    Me.hgrGeneral.Panel.Controls.Add(Me.ck_AvecArticleFacultatif)
    Me.hgrGeneral.Panel.Controls.Add(Me.cmbSousType)
    Me.hgrGeneral.Panel.Controls.Add(Me.cmbModeSelection)
    Me.hgrGeneral.Panel.Controls.Add(Me.cmbDepartement)
    Me.hgrGeneral.Panel.Controls.Add(Me.cmbPrestation)
    Me.hgrGeneral.Panel.Controls.Add(Me.txtCampagne)
    Me.hgrGeneral.Panel.Controls.Add(Me.Btn_Annuler)
    Me.hgrGeneral.Panel.Controls.Add(Me.Btn_Enregistrer)
    Me.hgrGeneral.Panel.Controls.Add(Me.txtOrganisme)
    Me.hgrGeneral.Panel.Controls.Add(Me.txtLibelle)
    Me.hgrGeneral.Panel.Controls.Add(Me.txtEspece)
    Me.hgrGeneral.Size = New System.Drawing.Size(902, 323)
    Me.hgrGeneral.TabIndex = 0
    Me.hgrGeneral.ValuesPrimary.Heading = "Caractéristiques générales du type de cotisation"
    Me.hgrGeneral.ValuesPrimary.Image = CType(resources.GetObject("hgrGeneral.ValuesPrimary.Image"), System.Drawing.Image)
    '
    'tabEspeces
    '
    Me.tabEspeces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tabEspeces.Controls.Add(Me.tabPgBovins)
    Me.tabEspeces.Controls.Add(Me.tabPgOviCap)
    Me.tabEspeces.Controls.Add(Me.tabPgVolailles)
    Me.tabEspeces.Location = New System.Drawing.Point(5, 113)
    Me.tabEspeces.Name = "tabEspeces"
    Me.tabEspeces.SelectedIndex = 0
    Me.tabEspeces.Size = New System.Drawing.Size(891, 185)
    Me.tabEspeces.TabIndex = 5
    Me.tabEspeces.Visible = False
    '
    'tabPgBovins
    '
    Me.tabPgBovins.Controls.Add(Me.KryptonBorderEdge4)
    Me.tabPgBovins.Controls.Add(Me.KryptonBorderEdge3)
    Me.tabPgBovins.Controls.Add(Me.KryptonBorderEdge2)
    Me.tabPgBovins.Controls.Add(Me.KryptonBorderEdge1)
    Me.tabPgBovins.Controls.Add(Me.PictureBox3)
    Me.tabPgBovins.Controls.Add(Me.PictureBox1)
    Me.tabPgBovins.Controls.Add(Me.PictureBox2)
    Me.tabPgBovins.Controls.Add(Me.ckAvecVeauxCPB)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationR2Conv)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationR2)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationN98)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationBouclesNaisBovin)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFactMouvements)
    Me.tabPgBovins.Controls.Add(Me.ck_NbBovinsArrondi)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationN10)
    Me.tabPgBovins.Controls.Add(Me.ckAvecFacturationR2Elec)
    Me.tabPgBovins.Controls.Add(Me.ckAvecCotisationCPB)
    Me.tabPgBovins.Controls.Add(Me.ckAvecForfaitNotifElec)
    Me.tabPgBovins.Controls.Add(Me.KryptonLabel2)
    Me.tabPgBovins.Controls.Add(Me.KryptonLabel1)
    Me.tabPgBovins.Controls.Add(Me.txtFranchiseN98)
    Me.tabPgBovins.Controls.Add(Me.chkRemiseN98)
    Me.tabPgBovins.Controls.Add(Me.txtRemiseElect)
    Me.tabPgBovins.Controls.Add(Me.txtNbBovinMax)
    Me.tabPgBovins.Controls.Add(Me.txtNbBovinMin)
    Me.tabPgBovins.Controls.Add(Me.chkAvecRemiseElect)
    Me.tabPgBovins.Location = New System.Drawing.Point(4, 23)
    Me.tabPgBovins.Name = "tabPgBovins"
    Me.tabPgBovins.Padding = New System.Windows.Forms.Padding(3)
    Me.tabPgBovins.Size = New System.Drawing.Size(883, 158)
    Me.tabPgBovins.TabIndex = 0
    Me.tabPgBovins.Text = "Bovins"
    Me.tabPgBovins.UseVisualStyleBackColor = True
    '
    'KryptonBorderEdge4
    '
    Me.KryptonBorderEdge4.Location = New System.Drawing.Point(200, 35)
    Me.KryptonBorderEdge4.Name = "KryptonBorderEdge4"
    Me.KryptonBorderEdge4.Orientation = System.Windows.Forms.Orientation.Vertical
    Me.KryptonBorderEdge4.Size = New System.Drawing.Size(1, 50)
    Me.KryptonBorderEdge4.Text = "KryptonBorderEdge4"
    '
    'KryptonBorderEdge3
    '
    Me.KryptonBorderEdge3.Location = New System.Drawing.Point(686, 36)
    Me.KryptonBorderEdge3.Name = "KryptonBorderEdge3"
    Me.KryptonBorderEdge3.Orientation = System.Windows.Forms.Orientation.Vertical
    Me.KryptonBorderEdge3.Size = New System.Drawing.Size(1, 50)
    Me.KryptonBorderEdge3.Text = "KryptonBorderEdge3"
    '
    'KryptonBorderEdge2
    '
    Me.KryptonBorderEdge2.Location = New System.Drawing.Point(117, 28)
    Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
    Me.KryptonBorderEdge2.Size = New System.Drawing.Size(600, 1)
    Me.KryptonBorderEdge2.Text = "KryptonBorderEdge2"
    '
    'KryptonBorderEdge1
    '
    Me.KryptonBorderEdge1.Location = New System.Drawing.Point(114, 94)
    Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
    Me.KryptonBorderEdge1.Size = New System.Drawing.Size(600, 1)
    Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
    '
    'PictureBox3
    '
    Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
    Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
    Me.PictureBox3.Location = New System.Drawing.Point(8, 32)
    Me.PictureBox3.Name = "PictureBox3"
    Me.PictureBox3.Size = New System.Drawing.Size(49, 48)
    Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.PictureBox3.TabIndex = 39
    Me.PictureBox3.TabStop = False
    '
    'PictureBox1
    '
    Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(699, 36)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.PictureBox1.TabIndex = 38
    Me.PictureBox1.TabStop = False
    '
    'PictureBox2
    '
    Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
    Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
    Me.PictureBox2.Location = New System.Drawing.Point(213, 36)
    Me.PictureBox2.Name = "PictureBox2"
    Me.PictureBox2.Size = New System.Drawing.Size(49, 48)
    Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.PictureBox2.TabIndex = 37
    Me.PictureBox2.TabStop = False
    '
    'ckAvecVeauxCPB
    '
    Me.ckAvecVeauxCPB.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactVeauxCPB", True))
    Me.ckAvecVeauxCPB.Location = New System.Drawing.Point(753, 68)
    Me.ckAvecVeauxCPB.Name = "ckAvecVeauxCPB"
    Me.ckAvecVeauxCPB.Size = New System.Drawing.Size(116, 16)
    Me.ckAvecVeauxCPB.TabIndex = 22
    Me.ckAvecVeauxCPB.Values.Text = "Avec Veaux C.P.B"
    '
    'ckAvecFacturationR2Conv
    '
    Me.ckAvecFacturationR2Conv.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesR2Conv", True))
    Me.ckAvecFacturationR2Conv.Location = New System.Drawing.Point(564, 65)
    Me.ckAvecFacturationR2Conv.Name = "ckAvecFacturationR2Conv"
    Me.ckAvecFacturationR2Conv.Size = New System.Drawing.Size(123, 16)
    Me.ckAvecFacturationR2Conv.TabIndex = 36
    Me.ckAvecFacturationR2Conv.Values.Text = "Avec fact. R2 Conv."
    '
    'ckAvecFacturationR2
    '
    Me.ckAvecFacturationR2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesR2", True))
    Me.ckAvecFacturationR2.Location = New System.Drawing.Point(268, 65)
    Me.ckAvecFacturationR2.Name = "ckAvecFacturationR2"
    Me.ckAvecFacturationR2.Size = New System.Drawing.Size(168, 16)
    Me.ckAvecFacturationR2.TabIndex = 34
    Me.ckAvecFacturationR2.Values.Text = "Avec fact. R2 (Conv. + Elec.)"
    '
    'ckAvecFacturationN98
    '
    Me.ckAvecFacturationN98.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesN98", True))
    Me.ckAvecFacturationN98.Location = New System.Drawing.Point(563, 43)
    Me.ckAvecFacturationN98.Name = "ckAvecFacturationN98"
    Me.ckAvecFacturationN98.Size = New System.Drawing.Size(97, 16)
    Me.ckAvecFacturationN98.TabIndex = 32
    Me.ckAvecFacturationN98.Values.Text = "Avec fact. N98"
    '
    'ckAvecFacturationBouclesNaisBovin
    '
    Me.ckAvecFacturationBouclesNaisBovin.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesNaisBovin", True))
    Me.ckAvecFacturationBouclesNaisBovin.Location = New System.Drawing.Point(268, 43)
    Me.ckAvecFacturationBouclesNaisBovin.Name = "ckAvecFacturationBouclesNaisBovin"
    Me.ckAvecFacturationBouclesNaisBovin.Size = New System.Drawing.Size(130, 16)
    Me.ckAvecFacturationBouclesNaisBovin.TabIndex = 30
    Me.ckAvecFacturationBouclesNaisBovin.Values.Text = "Avec fact. N98 + N10"
    '
    'ckAvecFactMouvements
    '
    Me.ckAvecFactMouvements.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactMouvements", True))
    Me.ckAvecFactMouvements.Location = New System.Drawing.Point(69, 43)
    Me.ckAvecFactMouvements.Name = "ckAvecFactMouvements"
    Me.ckAvecFactMouvements.Size = New System.Drawing.Size(130, 16)
    Me.ckAvecFactMouvements.TabIndex = 33
    Me.ckAvecFactMouvements.Values.Text = "Avec fact. Mvt Papier"
    '
    'ck_NbBovinsArrondi
    '
    Me.ck_NbBovinsArrondi.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "NombreBovinsArrondi", True))
    Me.ck_NbBovinsArrondi.Location = New System.Drawing.Point(320, 5)
    Me.ck_NbBovinsArrondi.Name = "ck_NbBovinsArrondi"
    Me.ck_NbBovinsArrondi.Size = New System.Drawing.Size(100, 16)
    Me.ck_NbBovinsArrondi.TabIndex = 20
    Me.ck_NbBovinsArrondi.Values.Text = "Nb bov. arrondi"
    '
    'ckAvecFacturationN10
    '
    Me.ckAvecFacturationN10.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesN10", True))
    Me.ckAvecFacturationN10.Location = New System.Drawing.Point(442, 43)
    Me.ckAvecFacturationN10.Name = "ckAvecFacturationN10"
    Me.ckAvecFacturationN10.Size = New System.Drawing.Size(97, 16)
    Me.ckAvecFacturationN10.TabIndex = 31
    Me.ckAvecFacturationN10.Values.Text = "Avec fact. N10"
    '
    'ckAvecFacturationR2Elec
    '
    Me.ckAvecFacturationR2Elec.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecFactBouclesR2Elec", True))
    Me.ckAvecFacturationR2Elec.Location = New System.Drawing.Point(442, 65)
    Me.ckAvecFacturationR2Elec.Name = "ckAvecFacturationR2Elec"
    Me.ckAvecFacturationR2Elec.Size = New System.Drawing.Size(119, 16)
    Me.ckAvecFacturationR2Elec.TabIndex = 35
    Me.ckAvecFacturationR2Elec.Values.Text = "Avec fact. R2 Elec."
    '
    'ckAvecCotisationCPB
    '
    Me.ckAvecCotisationCPB.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecCotisationCpb", True))
    Me.ckAvecCotisationCPB.Location = New System.Drawing.Point(753, 43)
    Me.ckAvecCotisationCPB.Name = "ckAvecCotisationCPB"
    Me.ckAvecCotisationCPB.Size = New System.Drawing.Size(81, 16)
    Me.ckAvecCotisationCPB.TabIndex = 21
    Me.ckAvecCotisationCPB.Values.Text = "Avec C.P.B"
    '
    'ckAvecForfaitNotifElec
    '
    Me.ckAvecForfaitNotifElec.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecForfaitNotificationElectronique", True))
    Me.ckAvecForfaitNotifElec.Location = New System.Drawing.Point(616, 103)
    Me.ckAvecForfaitNotifElec.Name = "ckAvecForfaitNotifElec"
    Me.ckAvecForfaitNotifElec.Size = New System.Drawing.Size(213, 16)
    Me.ckAvecForfaitNotifElec.TabIndex = 29
    Me.ckAvecForfaitNotifElec.Values.Text = "Avec forfait ""Notification Electronique"""
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.Location = New System.Drawing.Point(512, 103)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(69, 16)
    Me.KryptonLabel2.TabIndex = 24
    Me.KryptonLabel2.Values.Text = "% minimum"
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.Location = New System.Drawing.Point(559, 130)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(49, 16)
    Me.KryptonLabel1.TabIndex = 28
    Me.KryptonLabel1.Values.Text = "boucles"
    '
    'txtFranchiseN98
    '
    Me.txtFranchiseN98.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtFranchiseN98.ContentBackColor = System.Drawing.Color.Empty
    Me.txtFranchiseN98.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "FranchiseRemboursementN98", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.txtFranchiseN98.ErrorContentBackColor = System.Drawing.Color.LightSalmon
    Me.txtFranchiseN98.ErrorTextColor = System.Drawing.Color.Red
    Me.txtFranchiseN98.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFranchiseN98.LabelText = "Avec remise du stock de boucles au 31/12/N -1 : Appliquer sur le total une franchise de"
    Me.txtFranchiseN98.Location = New System.Drawing.Point(27, 128)
    Me.txtFranchiseN98.Margin = New System.Windows.Forms.Padding(0)
    Me.txtFranchiseN98.MaximumValue = New Decimal(New Integer() {9999, 0, 0, 0})
    Me.txtFranchiseN98.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtFranchiseN98.Name = "txtFranchiseN98"
    Me.txtFranchiseN98.ShowZero = True
    Me.txtFranchiseN98.Size = New System.Drawing.Size(526, 20)
    Me.txtFranchiseN98.TabIndex = 27
    Me.txtFranchiseN98.TextColor = System.Drawing.Color.Empty
    Me.txtFranchiseN98.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'chkRemiseN98
    '
    Me.chkRemiseN98.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecRemboursementN98", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.chkRemiseN98.Location = New System.Drawing.Point(8, 131)
    Me.chkRemiseN98.Name = "chkRemiseN98"
    Me.chkRemiseN98.Size = New System.Drawing.Size(19, 13)
    Me.chkRemiseN98.TabIndex = 26
    Me.chkRemiseN98.Values.Text = ""
    '
    'txtRemiseElect
    '
    Me.txtRemiseElect.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtRemiseElect.ContentBackColor = System.Drawing.Color.Empty
    Me.txtRemiseElect.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "TauxMinRemiseNotifElectronique", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.txtRemiseElect.ErrorContentBackColor = System.Drawing.Color.LightSalmon
    Me.txtRemiseElect.ErrorTextColor = System.Drawing.Color.Red
    Me.txtRemiseElect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtRemiseElect.LabelText = "Avec remise pour notification électronique : Appliquer la remise si le taux est de"
    Me.txtRemiseElect.Location = New System.Drawing.Point(27, 101)
    Me.txtRemiseElect.Margin = New System.Windows.Forms.Padding(0)
    Me.txtRemiseElect.MaximumValue = New Decimal(New Integer() {100, 0, 0, 0})
    Me.txtRemiseElect.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtRemiseElect.Name = "txtRemiseElect"
    Me.txtRemiseElect.ShowZero = True
    Me.txtRemiseElect.Size = New System.Drawing.Size(484, 20)
    Me.txtRemiseElect.TabIndex = 25
    Me.txtRemiseElect.TextColor = System.Drawing.Color.Empty
    Me.txtRemiseElect.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'txtNbBovinMax
    '
    Me.txtNbBovinMax.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtNbBovinMax.ContentBackColor = System.Drawing.Color.Empty
    Me.txtNbBovinMax.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "MaximumNombreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.txtNbBovinMax.ErrorContentBackColor = System.Drawing.Color.LightSalmon
    Me.txtNbBovinMax.ErrorTextColor = System.Drawing.Color.Red
    Me.txtNbBovinMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNbBovinMax.LabelText = "Nb. bovins max"
    Me.txtNbBovinMax.Location = New System.Drawing.Point(162, 3)
    Me.txtNbBovinMax.Margin = New System.Windows.Forms.Padding(0)
    Me.txtNbBovinMax.MaximumValue = New Decimal(New Integer() {999999, 0, 0, 0})
    Me.txtNbBovinMax.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtNbBovinMax.Name = "txtNbBovinMax"
    Me.txtNbBovinMax.ShowZero = True
    Me.txtNbBovinMax.Size = New System.Drawing.Size(141, 20)
    Me.txtNbBovinMax.TabIndex = 19
    Me.txtNbBovinMax.TextColor = System.Drawing.Color.Empty
    Me.txtNbBovinMax.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'txtNbBovinMin
    '
    Me.txtNbBovinMin.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtNbBovinMin.ContentBackColor = System.Drawing.Color.Empty
    Me.txtNbBovinMin.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "MinimumNombreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.txtNbBovinMin.ErrorContentBackColor = System.Drawing.Color.LightSalmon
    Me.txtNbBovinMin.ErrorTextColor = System.Drawing.Color.Red
    Me.txtNbBovinMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNbBovinMin.LabelText = "Nb. bovins min."
    Me.txtNbBovinMin.Location = New System.Drawing.Point(3, 3)
    Me.txtNbBovinMin.Margin = New System.Windows.Forms.Padding(0)
    Me.txtNbBovinMin.MaximumValue = New Decimal(New Integer() {999999, 0, 0, 0})
    Me.txtNbBovinMin.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtNbBovinMin.Name = "txtNbBovinMin"
    Me.txtNbBovinMin.ShowZero = True
    Me.txtNbBovinMin.Size = New System.Drawing.Size(139, 20)
    Me.txtNbBovinMin.TabIndex = 18
    Me.txtNbBovinMin.TextColor = System.Drawing.Color.Empty
    Me.txtNbBovinMin.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'chkAvecRemiseElect
    '
    Me.chkAvecRemiseElect.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecRemiseNotifElectronique", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.chkAvecRemiseElect.Location = New System.Drawing.Point(8, 104)
    Me.chkAvecRemiseElect.Name = "chkAvecRemiseElect"
    Me.chkAvecRemiseElect.Size = New System.Drawing.Size(19, 13)
    Me.chkAvecRemiseElect.TabIndex = 23
    Me.chkAvecRemiseElect.Values.Text = ""
    '
    'tabPgOviCap
    '
    Me.tabPgOviCap.Controls.Add(Me.ckAvecDocCircOC)
    Me.tabPgOviCap.Controls.Add(Me.ckForfaitNotifElecOC)
    Me.tabPgOviCap.Controls.Add(Me.dtRechActifsOC)
    Me.tabPgOviCap.Controls.Add(Me.chkOnlyActifsDateJour)
    Me.tabPgOviCap.Location = New System.Drawing.Point(4, 23)
    Me.tabPgOviCap.Name = "tabPgOviCap"
    Me.tabPgOviCap.Padding = New System.Windows.Forms.Padding(3)
    Me.tabPgOviCap.Size = New System.Drawing.Size(883, 153)
    Me.tabPgOviCap.TabIndex = 1
    Me.tabPgOviCap.Text = "Ovins - Caprins"
    Me.tabPgOviCap.UseVisualStyleBackColor = True
    '
    'ckAvecDocCircOC
    '
    Me.ckAvecDocCircOC.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecDocumentCirculationOC", True))
    Me.ckAvecDocCircOC.Location = New System.Drawing.Point(6, 49)
    Me.ckAvecDocCircOC.Name = "ckAvecDocCircOC"
    Me.ckAvecDocCircOC.Size = New System.Drawing.Size(253, 20)
    Me.ckAvecDocCircOC.TabIndex = 3
    Me.ckAvecDocCircOC.Values.Text = "Avec facturation documents de circulation"
    '
    'ckForfaitNotifElecOC
    '
    Me.ckForfaitNotifElecOC.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecForfaitNotificationElectronique", True))
    Me.ckForfaitNotifElecOC.Location = New System.Drawing.Point(6, 98)
    Me.ckForfaitNotifElecOC.Name = "ckForfaitNotifElecOC"
    Me.ckForfaitNotifElecOC.Size = New System.Drawing.Size(234, 20)
    Me.ckForfaitNotifElecOC.TabIndex = 2
    Me.ckForfaitNotifElecOC.Values.Text = "Avec forfait ""Notification Electronique"""
    '
    'dtRechActifsOC
    '
    Me.dtRechActifsOC.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.dtRechActifsOC.CustomNullText = " à renseigner"
    Me.dtRechActifsOC.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "DateRechercheActifOC", True))
    Me.dtRechActifsOC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dtRechActifsOC.LabelText = "Date de recherche des cheptels ovins/caprins actifis"
    Me.dtRechActifsOC.Location = New System.Drawing.Point(6, 6)
    Me.dtRechActifsOC.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
    Me.dtRechActifsOC.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.dtRechActifsOC.Name = "dtRechActifsOC"
    Me.dtRechActifsOC.Size = New System.Drawing.Size(359, 21)
    Me.dtRechActifsOC.TabIndex = 0
    '
    'chkOnlyActifsDateJour
    '
    Me.chkOnlyActifsDateJour.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "OnlyActifsDateJourTraitement", True))
    Me.chkOnlyActifsDateJour.Location = New System.Drawing.Point(371, 6)
    Me.chkOnlyActifsDateJour.Name = "chkOnlyActifsDateJour"
    Me.chkOnlyActifsDateJour.Size = New System.Drawing.Size(357, 20)
    Me.chkOnlyActifsDateJour.TabIndex = 1
    Me.chkOnlyActifsDateJour.Values.Text = "Ne garder que les cheptels encore actifs le jour du traitement"
    '
    'tabPgVolailles
    '
    Me.tabPgVolailles.Controls.Add(Me.dGridDetailsCoupDurVolailles)
    Me.tabPgVolailles.Controls.Add(Me.ckCaisseCoupDurVolailles)
    Me.tabPgVolailles.Controls.Add(Me.ckUseDtMiseFact)
    Me.tabPgVolailles.Controls.Add(Me.txtDtCreationForcee)
    Me.tabPgVolailles.Controls.Add(Me.ckForceDateCreation)
    Me.tabPgVolailles.Controls.Add(Me.ckDetailVolailles)
    Me.tabPgVolailles.Controls.Add(Me.ckForfElevVolailles)
    Me.tabPgVolailles.Location = New System.Drawing.Point(4, 23)
    Me.tabPgVolailles.Name = "tabPgVolailles"
    Me.tabPgVolailles.Size = New System.Drawing.Size(883, 153)
    Me.tabPgVolailles.TabIndex = 2
    Me.tabPgVolailles.Text = "Volailles"
    Me.tabPgVolailles.UseVisualStyleBackColor = True
    '
    'dGridDetailsCoupDurVolailles
    '
    Me.dGridDetailsCoupDurVolailles.AllowUserToResizeRows = False
    DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.White
    Me.dGridDetailsCoupDurVolailles.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
    Me.dGridDetailsCoupDurVolailles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGridDetailsCoupDurVolailles.AutoGenerateColumns = False
    Me.dGridDetailsCoupDurVolailles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewComboBoxColumn1})
    Me.dGridDetailsCoupDurVolailles.DataSource = Me.dBindDetailsCoupDurVolailles
    Me.dGridDetailsCoupDurVolailles.DisableContextMenu = False
    Me.dGridDetailsCoupDurVolailles.DisableTopLeftMenu = False
    Me.dGridDetailsCoupDurVolailles.Location = New System.Drawing.Point(581, 6)
    Me.dGridDetailsCoupDurVolailles.Name = "dGridDetailsCoupDurVolailles"
    Me.dGridDetailsCoupDurVolailles.RowHeadersWidth = 22
    Me.dGridDetailsCoupDurVolailles.Size = New System.Drawing.Size(290, 144)
    Me.dGridDetailsCoupDurVolailles.TabIndex = 13
    '
    'DataGridViewComboBoxColumn1
    '
    Me.DataGridViewComboBoxColumn1.DataPropertyName = "TypeVolaille"
    Me.DataGridViewComboBoxColumn1.DataSource = Me.dBindTypeVolaille
    Me.DataGridViewComboBoxColumn1.DisplayMember = "LibRef"
    Me.DataGridViewComboBoxColumn1.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
    Me.DataGridViewComboBoxColumn1.DisplayStyleForCurrentCellOnly = True
    Me.DataGridViewComboBoxColumn1.HeaderText = "Type de volaille décomptée 'Coup dur'"
    Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
    Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.DataGridViewComboBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.DataGridViewComboBoxColumn1.ValueMember = "ValRef"
    Me.DataGridViewComboBoxColumn1.Width = 250
    '
    'dBindTypeVolaille
    '
    Me.dBindTypeVolaille.AllowNew = False
    Me.dBindTypeVolaille.DataSource = GetType(Lordaren.Facturation.Objets.RefFacturationDivers)
    '
    'dBindDetailsCoupDurVolailles
    '
    Me.dBindDetailsCoupDurVolailles.AllowNew = True
    Me.dBindDetailsCoupDurVolailles.DataMember = "DetailsCoupDurVolaille"
    Me.dBindDetailsCoupDurVolailles.DataSource = Me.dBindTypeCotisation
    '
    'ckCaisseCoupDurVolailles
    '
    Me.ckCaisseCoupDurVolailles.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecCaisseCoupDurVolaille", True))
    Me.ckCaisseCoupDurVolailles.Location = New System.Drawing.Point(434, 9)
    Me.ckCaisseCoupDurVolailles.Name = "ckCaisseCoupDurVolailles"
    Me.ckCaisseCoupDurVolailles.Size = New System.Drawing.Size(149, 20)
    Me.ckCaisseCoupDurVolailles.TabIndex = 12
    Me.ckCaisseCoupDurVolailles.Values.Text = "Avec caisse ""Coup dur"""
    '
    'ckUseDtMiseFact
    '
    Me.ckUseDtMiseFact.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "UtiliserDateMiseFacturation", True))
    Me.ckUseDtMiseFact.Location = New System.Drawing.Point(10, 72)
    Me.ckUseDtMiseFact.Name = "ckUseDtMiseFact"
    Me.ckUseDtMiseFact.Size = New System.Drawing.Size(387, 20)
    Me.ckUseDtMiseFact.TabIndex = 11
    Me.ckUseDtMiseFact.Values.Text = "Utiliser la date de mise en facturation pour la date d'édition initiale "
    '
    'txtDtCreationForcee
    '
    Me.txtDtCreationForcee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtDtCreationForcee.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindTypeCotisation, "DateValeurForcee", True))
    Me.txtDtCreationForcee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtDtCreationForcee.LabelText = "Date création initiale"
    Me.txtDtCreationForcee.Location = New System.Drawing.Point(252, 50)
    Me.txtDtCreationForcee.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
    Me.txtDtCreationForcee.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.txtDtCreationForcee.Name = "txtDtCreationForcee"
    Me.txtDtCreationForcee.ShowLabel = False
    Me.txtDtCreationForcee.Size = New System.Drawing.Size(80, 21)
    Me.txtDtCreationForcee.TabIndex = 10
    '
    'ckForceDateCreation
    '
    Me.ckForceDateCreation.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "ForcerDateValeur", True))
    Me.ckForceDateCreation.Location = New System.Drawing.Point(10, 50)
    Me.ckForceDateCreation.Name = "ckForceDateCreation"
    Me.ckForceDateCreation.Size = New System.Drawing.Size(252, 20)
    Me.ckForceDateCreation.TabIndex = 9
    Me.ckForceDateCreation.Values.Text = "Forcer la date de valeur des cotisations au"
    '
    'ckDetailVolailles
    '
    Me.ckDetailVolailles.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecDetailVolaille", True))
    Me.ckDetailVolailles.Location = New System.Drawing.Point(10, 28)
    Me.ckDetailVolailles.Name = "ckDetailVolailles"
    Me.ckDetailVolailles.Size = New System.Drawing.Size(269, 20)
    Me.ckDetailVolailles.TabIndex = 8
    Me.ckDetailVolailles.Values.Text = "Avec détail des mises en places pour la C.V.O"
    '
    'ckForfElevVolailles
    '
    Me.ckForfElevVolailles.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecForfaitElevageVolaille", True))
    Me.ckForfElevVolailles.Location = New System.Drawing.Point(10, 6)
    Me.ckForfElevVolailles.Name = "ckForfElevVolailles"
    Me.ckForfElevVolailles.Size = New System.Drawing.Size(176, 20)
    Me.ckForfElevVolailles.TabIndex = 7
    Me.ckForfElevVolailles.Values.Text = "Appliquer un forfait élevage"
    '
    'LabeledTextBox1
    '
    Me.LabeledTextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LabeledTextBox1.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.LabeledTextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "CodeOrganismePrestation", True))
    Me.LabeledTextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LabeledTextBox1.LabelText = "Org. Prest."
    Me.LabeledTextBox1.Location = New System.Drawing.Point(763, 65)
    Me.LabeledTextBox1.MaxLength = 32767
    Me.LabeledTextBox1.Name = "LabeledTextBox1"
    Me.LabeledTextBox1.Size = New System.Drawing.Size(129, 19)
    Me.LabeledTextBox1.TabIndex = 12
    Me.LabeledTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.LabeledTextBox1.TextBackColor = System.Drawing.Color.Empty
    Me.LabeledTextBox1.TextEnabled = False
    '
    'txtTitreArticleFacultatif
    '
    Me.txtTitreArticleFacultatif.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTitreArticleFacultatif.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtTitreArticleFacultatif.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "TitreArticleFacultatif", True))
    Me.txtTitreArticleFacultatif.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtTitreArticleFacultatif.LabelText = "dont le titre du groupe pour la facture est"
    Me.txtTitreArticleFacultatif.Location = New System.Drawing.Point(140, 90)
    Me.txtTitreArticleFacultatif.MaxLength = 32767
    Me.txtTitreArticleFacultatif.Name = "txtTitreArticleFacultatif"
    Me.txtTitreArticleFacultatif.Size = New System.Drawing.Size(752, 19)
    Me.txtTitreArticleFacultatif.TabIndex = 9
    Me.txtTitreArticleFacultatif.TextBackColor = System.Drawing.Color.Empty
    '
    'ck_AvecArticleFacultatif
    '
    Me.ck_AvecArticleFacultatif.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindTypeCotisation, "AvecArticleFacultatif", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.ck_AvecArticleFacultatif.Location = New System.Drawing.Point(5, 91)
    Me.ck_AvecArticleFacultatif.Name = "ck_AvecArticleFacultatif"
    Me.ck_AvecArticleFacultatif.Size = New System.Drawing.Size(138, 16)
    Me.ck_AvecArticleFacultatif.TabIndex = 8
    Me.ck_AvecArticleFacultatif.Values.Text = "Avec articles facultatifs"
    '
    'cmbSousType
    '
    Me.cmbSousType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbSousType.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.cmbSousType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindTypeCotisation, "CodeSousTypeCotisation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.cmbSousType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbSousType.Location = New System.Drawing.Point(370, 36)
    Me.cmbSousType.Name = "cmbSousType"
    Me.cmbSousType.Size = New System.Drawing.Size(337, 18)
    Me.cmbSousType.TabIndex = 5
    Me.cmbSousType.Titre = "Sous-type"
    '
    'cmbModeSelection
    '
    Me.cmbModeSelection.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.cmbModeSelection.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindTypeCotisation, "CodeModeSelection", True))
    Me.cmbModeSelection.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbModeSelection.Location = New System.Drawing.Point(3, 36)
    Me.cmbModeSelection.Name = "cmbModeSelection"
    Me.cmbModeSelection.Size = New System.Drawing.Size(361, 18)
    Me.cmbModeSelection.TabIndex = 4
    Me.cmbModeSelection.Titre = "Mode sélection"
    '
    'cmbDepartement
    '
    Me.cmbDepartement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.cmbDepartement.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindTypeCotisation, "CodeDepartementSelection", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.cmbDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbDepartement.Location = New System.Drawing.Point(453, 5)
    Me.cmbDepartement.Name = "cmbDepartement"
    Me.cmbDepartement.Size = New System.Drawing.Size(251, 18)
    Me.cmbDepartement.TabIndex = 3
    Me.cmbDepartement.Titre = "Département"
    '
    'cmbPrestation
    '
    Me.cmbPrestation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbPrestation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.cmbPrestation.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindTypeCotisation, "CodePrestation", True))
    Me.cmbPrestation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbPrestation.Location = New System.Drawing.Point(395, 65)
    Me.cmbPrestation.Name = "cmbPrestation"
    Me.cmbPrestation.Size = New System.Drawing.Size(362, 18)
    Me.cmbPrestation.TabIndex = 7
    Me.cmbPrestation.Titre = "Prestation rattachée"
    '
    'txtCampagne
    '
    Me.txtCampagne.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtCampagne.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "LibelleCampagne", True))
    Me.txtCampagne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtCampagne.LabelText = "Campagne"
    Me.txtCampagne.Location = New System.Drawing.Point(201, 5)
    Me.txtCampagne.MaxLength = 32767
    Me.txtCampagne.Name = "txtCampagne"
    Me.txtCampagne.Size = New System.Drawing.Size(111, 19)
    Me.txtCampagne.TabIndex = 1
    Me.txtCampagne.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.txtCampagne.TextBackColor = System.Drawing.Color.Empty
    Me.txtCampagne.TextEnabled = False
    '
    'txtOrganisme
    '
    Me.txtOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtOrganisme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "CodeOrganisme", True))
    Me.txtOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtOrganisme.LabelText = "Organisme"
    Me.txtOrganisme.Location = New System.Drawing.Point(318, 5)
    Me.txtOrganisme.MaxLength = 32767
    Me.txtOrganisme.Name = "txtOrganisme"
    Me.txtOrganisme.Size = New System.Drawing.Size(129, 19)
    Me.txtOrganisme.TabIndex = 2
    Me.txtOrganisme.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.txtOrganisme.TextBackColor = System.Drawing.Color.Empty
    Me.txtOrganisme.TextEnabled = False
    '
    'txtLibelle
    '
    Me.txtLibelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtLibelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtLibelle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "Libelle", True))
    Me.txtLibelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtLibelle.LabelText = "Libellé"
    Me.txtLibelle.Location = New System.Drawing.Point(3, 65)
    Me.txtLibelle.MaxLength = 32767
    Me.txtLibelle.Name = "txtLibelle"
    Me.txtLibelle.Size = New System.Drawing.Size(386, 19)
    Me.txtLibelle.TabIndex = 6
    Me.txtLibelle.TextBackColor = System.Drawing.Color.Empty
    '
    'txtEspece
    '
    Me.txtEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.PanelClient
    Me.txtEspece.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTypeCotisation, "LibelleEspece", True))
    Me.txtEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtEspece.LabelText = "Espèce"
    Me.txtEspece.Location = New System.Drawing.Point(3, 5)
    Me.txtEspece.MaxLength = 32767
    Me.txtEspece.Name = "txtEspece"
    Me.txtEspece.Size = New System.Drawing.Size(192, 19)
    Me.txtEspece.TabIndex = 0
    Me.txtEspece.TextBackColor = System.Drawing.Color.Empty
    Me.txtEspece.TextEnabled = False
    '
    'Pan_AvertModifInterdite
    '
    Me.Pan_AvertModifInterdite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Pan_AvertModifInterdite.Controls.Add(Me.PicBox_Avertissement)
    Me.Pan_AvertModifInterdite.Controls.Add(Me.Lbl_Avertissement)
    Me.Pan_AvertModifInterdite.Location = New System.Drawing.Point(3, 578)
    Me.Pan_AvertModifInterdite.Name = "Pan_AvertModifInterdite"
    Me.Pan_AvertModifInterdite.Size = New System.Drawing.Size(820, 24)
    Me.Pan_AvertModifInterdite.TabIndex = 2
    '
    'PicBox_Avertissement
    '
    Me.PicBox_Avertissement.BackColor = System.Drawing.Color.Transparent
    Me.PicBox_Avertissement.Image = CType(resources.GetObject("PicBox_Avertissement.Image"), System.Drawing.Image)
    Me.PicBox_Avertissement.Location = New System.Drawing.Point(0, 2)
    Me.PicBox_Avertissement.Name = "PicBox_Avertissement"
    Me.PicBox_Avertissement.Size = New System.Drawing.Size(22, 16)
    Me.PicBox_Avertissement.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.PicBox_Avertissement.TabIndex = 1
    Me.PicBox_Avertissement.TabStop = False
    '
    'Lbl_Avertissement
    '
    Me.Lbl_Avertissement.Location = New System.Drawing.Point(28, 2)
    Me.Lbl_Avertissement.Name = "Lbl_Avertissement"
    Me.Lbl_Avertissement.Size = New System.Drawing.Size(511, 16)
    Me.Lbl_Avertissement.TabIndex = 0
    Me.Lbl_Avertissement.Values.Text = "ATTENTION : Cette cotisation n'est pas modifiable car vous ne disposez pas de droits de type <{0}>"
    '
    'MajTypeCotisation
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
    Me.BanniereTexte = "Cette fenêtre vous permet de modifier les éléments d'un type de cotisation"
    Me.BanniereTitre = "Mise à jour du type de cotisation n°{0}"
    Me.ClientSize = New System.Drawing.Size(912, 632)
    Me.Controls.Add(Me.Pan_AvertModifInterdite)
    Me.Controls.Add(Me.btnFermer)
    Me.Controls.Add(Me.hgrArticles)
    Me.Controls.Add(Me.hgrGeneral)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(761, 585)
    Me.Name = "MajTypeCotisation"
    Me.ShowBanniere = True
    Me.ShowSizeGrip = False
    Me.ShowStatusStrip = True
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Visualisation et mise à jour d'un type de cotisation"
    Me.Controls.SetChildIndex(Me.hgrGeneral, 0)
    Me.Controls.SetChildIndex(Me.hgrArticles, 0)
    Me.Controls.SetChildIndex(Me.btnFermer, 0)
    Me.Controls.SetChildIndex(Me.Pan_AvertModifInterdite, 0)
    CType(Me.hgrArticles.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrArticles.Panel.ResumeLayout(False)
    CType(Me.hgrArticles, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrArticles.ResumeLayout(False)
    CType(Me.dgwArticles, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindModeDecompte, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindTarifs, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindTypeCotisArticle, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.hgrGeneral.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrGeneral.Panel.ResumeLayout(False)
    Me.hgrGeneral.Panel.PerformLayout()
    CType(Me.hgrGeneral, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrGeneral.ResumeLayout(False)
    Me.tabEspeces.ResumeLayout(False)
    Me.tabPgBovins.ResumeLayout(False)
    Me.tabPgBovins.PerformLayout()
    CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtFranchiseN98, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtRemiseElect, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtNbBovinMax, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtNbBovinMin, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tabPgOviCap.ResumeLayout(False)
    Me.tabPgOviCap.PerformLayout()
    CType(Me.dtRechActifsOC, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tabPgVolailles.ResumeLayout(False)
    Me.tabPgVolailles.PerformLayout()
    CType(Me.dGridDetailsCoupDurVolailles, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindTypeVolaille, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindDetailsCoupDurVolailles, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtDtCreationForcee, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtTitreArticleFacultatif, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbSousType, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbModeSelection, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbPrestation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtCampagne, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtEspece, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Pan_AvertModifInterdite, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Pan_AvertModifInterdite.ResumeLayout(False)
    Me.Pan_AvertModifInterdite.PerformLayout()
    CType(Me.PicBox_Avertissement, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  ''' <summary>
  ''' Opérations à réaliser sur le composant "Binding source".
  ''' </summary>
  Friend WithEvents dBindTypeCotisation As System.Windows.Forms.BindingSource
  ''' <summary>
  ''' Bouton permettant de "fermer" la fenêtre popup.
  ''' </summary>
  Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  ''' <summary>
  ''' Groupe de boutons avec entete concernant les articles relatifs aux type de cotisation.
  ''' </summary>
  Friend WithEvents hgrArticles As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
  ''' <summary>
  ''' Groupe de boutons avec entete concernant les tous les autres controles.
  ''' </summary>
  Friend WithEvents hgrGeneral As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
  ''' <summary>
  ''' Bouton "Annnuler les modifications"
  ''' </summary>
  Friend WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
  ''' <summary>
  ''' Bouton "Enregistrer la création/modification"
  ''' </summary>
  Friend WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
  ''' <summary>
  ''' Liaison de données entre le type cotisation et ses articles.
  ''' </summary>
  Friend WithEvents dBindTypeCotisArticle As System.Windows.Forms.BindingSource
  ''' <summary>
  ''' Panel permettant d'afficher un avertissement lorsqu'il n'est pas possible de réaliser 
  ''' de modifs sur le type de cotisation sélectionné.
  ''' </summary>
  Friend WithEvents Pan_AvertModifInterdite As ComponentFactory.Krypton.Toolkit.KryptonPanel
  ''' <summary>
  ''' PictureBox contenant le pictogramme du panel d'avertissement.
  ''' </summary>
  Friend WithEvents PicBox_Avertissement As System.Windows.Forms.PictureBox
  ''' <summary>
  ''' Champ "Espèce"
  ''' </summary>
  Friend WithEvents txtEspece As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  ''' <summary>
  ''' Combo "Prestation"
  ''' </summary>
  Friend WithEvents cmbPrestation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  ''' <summary>
  ''' Champ "campagne"
  ''' </summary>
  Friend WithEvents txtCampagne As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  ''' <summary>
  ''' Champ "Organisme"
  ''' </summary>
  Friend WithEvents txtOrganisme As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  ''' <summary>
  ''' Champ "Libellé"
  ''' </summary>
  Friend WithEvents txtLibelle As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  ''' <summary>
  ''' Tableau des articles de la cotisation.
  ''' </summary>
  Friend WithEvents dgwArticles As GallaTor.Winforms.Krypton.Controls.DataGridView
  ''' <summary>
  ''' Liaison avec les modes de décomptes
  ''' </summary>
  Friend WithEvents dBindModeDecompte As System.Windows.Forms.BindingSource
  ''' <summary>
  ''' Liaison avec les tarifs
  ''' </summary>
  Friend WithEvents dBindTarifs As System.Windows.Forms.BindingSource
  ''' <summary>
  ''' Combo des départements
  ''' </summary>
  Friend WithEvents cmbDepartement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  ''' <summary>
  ''' Mode de sélection
  ''' </summary>
  Friend WithEvents cmbModeSelection As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  ''' <summary>
  ''' Sous Type
  ''' </summary>
  Friend WithEvents cmbSousType As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents tabEspeces As System.Windows.Forms.TabControl
  Friend WithEvents tabPgBovins As System.Windows.Forms.TabPage
  Friend WithEvents tabPgOviCap As System.Windows.Forms.TabPage
  Friend WithEvents ckAvecDocCircOC As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckForfaitNotifElecOC As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents chkOnlyActifsDateJour As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents dtRechActifsOC As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
  Friend WithEvents tabPgVolailles As System.Windows.Forms.TabPage
  Friend WithEvents ck_AvecArticleFacultatif As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents txtTitreArticleFacultatif As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  Friend WithEvents LabeledTextBox1 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  Friend WithEvents dBindTypeVolaille As System.Windows.Forms.BindingSource
  Friend WithEvents dBindDetailsCoupDurVolailles As System.Windows.Forms.BindingSource
  Friend WithEvents CodeModeDecompte As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents CodeTarifArticle As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents TarifMontantHT As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents QuantiteFixe As GallaTor.Winforms.Krypton.Controls.DataGridViewDecimalTextBoxColumn
  Friend WithEvents Facultatif As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents col_Facultatif_ActiveDefaut As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents Lbl_Avertissement As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents ckAvecVeauxCPB As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationR2Conv As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationR2 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationN98 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationBouclesNaisBovin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFactMouvements As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ck_NbBovinsArrondi As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationN10 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecFacturationR2Elec As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecCotisationCPB As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckAvecForfaitNotifElec As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents txtFranchiseN98 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Friend WithEvents chkRemiseN98 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents txtRemiseElect As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Friend WithEvents txtNbBovinMax As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Friend WithEvents txtNbBovinMin As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Friend WithEvents chkAvecRemiseElect As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Private WithEvents PictureBox2 As PictureBox
  Private WithEvents PictureBox1 As PictureBox
  Friend WithEvents KryptonBorderEdge4 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
  Friend WithEvents KryptonBorderEdge3 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
  Friend WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
  Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
  Private WithEvents PictureBox3 As PictureBox
  Friend WithEvents dGridDetailsCoupDurVolailles As GallaTor.Winforms.Krypton.Controls.DataGridView
  Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents ckCaisseCoupDurVolailles As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckUseDtMiseFact As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents txtDtCreationForcee As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
  Friend WithEvents ckForceDateCreation As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckDetailVolailles As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckForfElevVolailles As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
End Namespace
