Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Compta
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class FactAFacturer

#Region " Windows Form Designer generated code "

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FactAFacturer))
            Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.Btn_CreerDemandeFact = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGridPrestations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_NbFactures = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_SelectButton = New GallaTor.Winforms.Krypton.Controls.DataGridViewEnhancedButtonColumn()
            Me.Col_NbSelected = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindPrestNbToFact = New System.Windows.Forms.BindingSource(Me.components)
            Me.cmbTypeFacture = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
            Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.pan_WarningOldElements = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
            Me.btn_DetailOldElements = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.lbl_WarnOldElements = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
            Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
            Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.txtFacturesSelected = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
            Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.cmenuSelect = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu()
            Me.KryptonContextMenuHeading1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading()
            Me.KryptonContextMenuItems3 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems()
            Me.KryptonContextMenuItem3 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
            Me.comSelect = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
            Me.KryptonContextMenuSeparator3 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator()
            Me.KryptonContextMenuItem1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
            Me.comSelectAll = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
            Me.KryptonContextMenuItem2 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
            Me.comSelectNone = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
            Me.KryptonContextMenuSeparator4 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator()
            Me.KryptonContextMenuItem4 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
            Me.comMettrePrelevement = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
            Me.KryptonContextMenuItems1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems()
            Me.KryptonContextMenuItems2 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems()
            Me.KryptonContextMenuSeparator1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator()
            Me.KryptonContextMenuSeparator2 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator()
            CType(Me.dGridPrestations, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindPrestNbToFact, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.cmbTypeFacture, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup1.Panel.SuspendLayout()
            Me.KryptonGroup1.SuspendLayout()
            CType(Me.pan_WarningOldElements, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pan_WarningOldElements.SuspendLayout()
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup2.Panel.SuspendLayout()
            Me.KryptonGroup2.SuspendLayout()
            CType(Me.txtFacturesSelected, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Btn_Fermer
            '
            Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Btn_Fermer.Location = New System.Drawing.Point(555, 45)
            Me.Btn_Fermer.Name = "Btn_Fermer"
            Me.Btn_Fermer.Size = New System.Drawing.Size(70, 25)
            Me.Btn_Fermer.TabIndex = 6
            Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
            Me.Btn_Fermer.Values.Text = "Fermer"
            '
            'Btn_CreerDemandeFact
            '
            Me.Btn_CreerDemandeFact.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Btn_CreerDemandeFact.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Btn_CreerDemandeFact.Location = New System.Drawing.Point(224, 182)
            Me.Btn_CreerDemandeFact.Name = "Btn_CreerDemandeFact"
            Me.Btn_CreerDemandeFact.Size = New System.Drawing.Size(252, 25)
            Me.Btn_CreerDemandeFact.TabIndex = 19
            Me.Btn_CreerDemandeFact.Values.Image = CType(resources.GetObject("Btn_CreerDemandeFact.Values.Image"), System.Drawing.Image)
            Me.Btn_CreerDemandeFact.Values.Text = "Créer une nouvelle demande de facturation"
            '
            'dGridPrestations
            '
            Me.dGridPrestations.AllowUserToAddRows = False
            Me.dGridPrestations.AllowUserToDeleteRows = False
            Me.dGridPrestations.AllowUserToResizeRows = False
            DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
            Me.dGridPrestations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
            Me.dGridPrestations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGridPrestations.AutoGenerateColumns = False
            Me.dGridPrestations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Libelle, Me.Col_NbFactures, Me.Col_SelectButton, Me.Col_NbSelected})
            Me.dGridPrestations.DataSource = Me.dBindPrestNbToFact
            Me.dGridPrestations.DisableContextMenu = False
            Me.dGridPrestations.DisableTopLeftMenu = False
            Me.dGridPrestations.Location = New System.Drawing.Point(8, 33)
            Me.dGridPrestations.MultiSelect = False
            Me.dGridPrestations.Name = "dGridPrestations"
            Me.dGridPrestations.RowHeadersWidth = 20
            Me.dGridPrestations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGridPrestations.Size = New System.Drawing.Size(617, 143)
            Me.dGridPrestations.TabIndex = 1
            '
            'Col_Libelle
            '
            Me.Col_Libelle.DataPropertyName = "LibellePrestation"
            Me.Col_Libelle.FillWeight = 300.0!
            Me.Col_Libelle.HeaderText = "Type de prestation"
            Me.Col_Libelle.Name = "Col_Libelle"
            Me.Col_Libelle.Width = 300
            '
            'Col_NbFactures
            '
            Me.Col_NbFactures.DataPropertyName = "NombreFacturesUnselected"
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Col_NbFactures.DefaultCellStyle = DataGridViewCellStyle2
            Me.Col_NbFactures.HeaderText = "Nb. à facturer"
            Me.Col_NbFactures.Name = "Col_NbFactures"
            '
            'Col_SelectButton
            '
            Me.Col_SelectButton.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.Standalone
            DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(10, 2, 10, 2)
            Me.Col_SelectButton.DefaultCellStyle = DataGridViewCellStyle3
            Me.Col_SelectButton.FillWeight = 40.0!
            Me.Col_SelectButton.HeaderText = "<->"
            Me.Col_SelectButton.Name = "Col_SelectButton"
            Me.Col_SelectButton.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_SelectButton.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
            Me.Col_SelectButton.Width = 40
            '
            'Col_NbSelected
            '
            Me.Col_NbSelected.DataPropertyName = "NombreFacturesSelected"
            DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Col_NbSelected.DefaultCellStyle = DataGridViewCellStyle4
            Me.Col_NbSelected.HeaderText = "Nb. sélect."
            Me.Col_NbSelected.Name = "Col_NbSelected"
            '
            'dBindPrestNbToFact
            '
            Me.dBindPrestNbToFact.DataSource = GetType(Lordaren.Facturation.Objets.AttenteFacturation)
            '
            'cmbTypeFacture
            '
            Me.cmbTypeFacture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmbTypeFacture.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Page
            Me.cmbTypeFacture.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmbTypeFacture.Location = New System.Drawing.Point(305, 47)
            Me.cmbTypeFacture.Name = "cmbTypeFacture"
            Me.cmbTypeFacture.Size = New System.Drawing.Size(139, 18)
            Me.cmbTypeFacture.TabIndex = 3
            Me.cmbTypeFacture.Titre = "Type"
            '
            'KryptonGroup1
            '
            Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup1.Location = New System.Drawing.Point(2, 84)
            Me.KryptonGroup1.Name = "KryptonGroup1"
            '
            'KryptonGroup1.Panel
            '
            Me.KryptonGroup1.Panel.Controls.Add(Me.pan_WarningOldElements)
            Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
            Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
            Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
            Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
            Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeFacture)
            Me.KryptonGroup1.Size = New System.Drawing.Size(638, 79)
            Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup1.StateCommon.Border.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit
            Me.KryptonGroup1.StateCommon.Border.Rounding = 7
            Me.KryptonGroup1.TabIndex = 7
            '
            'pan_WarningOldElements
            '
            Me.pan_WarningOldElements.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.pan_WarningOldElements.Controls.Add(Me.btn_DetailOldElements)
            Me.pan_WarningOldElements.Controls.Add(Me.lbl_WarnOldElements)
            Me.pan_WarningOldElements.Controls.Add(Me.PictureBox1)
            Me.pan_WarningOldElements.Location = New System.Drawing.Point(124, 3)
            Me.pan_WarningOldElements.Name = "pan_WarningOldElements"
            Me.pan_WarningOldElements.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelCustom3
            Me.pan_WarningOldElements.Size = New System.Drawing.Size(504, 35)
            Me.pan_WarningOldElements.TabIndex = 10
            '
            'btn_DetailOldElements
            '
            Me.btn_DetailOldElements.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btn_DetailOldElements.Location = New System.Drawing.Point(405, 3)
            Me.btn_DetailOldElements.Name = "btn_DetailOldElements"
            Me.btn_DetailOldElements.Size = New System.Drawing.Size(96, 25)
            Me.btn_DetailOldElements.TabIndex = 7
            Me.btn_DetailOldElements.Values.Image = CType(resources.GetObject("btn_DetailOldElements.Values.Image"), System.Drawing.Image)
            Me.btn_DetailOldElements.Values.Text = "  Voir le détail"
            '
            'lbl_WarnOldElements
            '
            Me.lbl_WarnOldElements.Location = New System.Drawing.Point(29, 6)
            Me.lbl_WarnOldElements.Name = "lbl_WarnOldElements"
            Me.lbl_WarnOldElements.Size = New System.Drawing.Size(354, 16)
            Me.lbl_WarnOldElements.TabIndex = 1
            Me.lbl_WarnOldElements.Values.Text = "Il subsiste {0} élément(s) à facturer sur des années antérieures à {1}."
            '
            'PictureBox1
            '
            Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
            Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
            Me.PictureBox1.Location = New System.Drawing.Point(3, 6)
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Size = New System.Drawing.Size(20, 18)
            Me.PictureBox1.TabIndex = 0
            Me.PictureBox1.TabStop = False
            '
            'ctlOrganisme
            '
            Me.ctlOrganisme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Page
            Me.ctlOrganisme.Comptabilite = Nothing
            Me.ctlOrganisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
            Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
            Me.ctlOrganisme.Location = New System.Drawing.Point(7, 47)
            Me.ctlOrganisme.Name = "ctlOrganisme"
            Me.ctlOrganisme.Organisme = Nothing
            Me.ctlOrganisme.Size = New System.Drawing.Size(292, 21)
            Me.ctlOrganisme.TabIndex = 9
            '
            'ctlAnnee
            '
            Me.ctlAnnee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Page
            Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlAnnee.Location = New System.Drawing.Point(450, 47)
            Me.ctlAnnee.Name = "ctlAnnee"
            Me.ctlAnnee.Size = New System.Drawing.Size(96, 18)
            Me.ctlAnnee.TabIndex = 8
            '
            'KryptonLabel1
            '
            Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
            Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
            Me.KryptonLabel1.Name = "KryptonLabel1"
            Me.KryptonLabel1.Size = New System.Drawing.Size(88, 24)
            Me.KryptonLabel1.TabIndex = 7
            Me.KryptonLabel1.Values.Text = "Sélection"
            '
            'KryptonGroup2
            '
            Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup2.Location = New System.Drawing.Point(2, 169)
            Me.KryptonGroup2.Name = "KryptonGroup2"
            '
            'KryptonGroup2.Panel
            '
            Me.KryptonGroup2.Panel.Controls.Add(Me.txtFacturesSelected)
            Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
            Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_CreerDemandeFact)
            Me.KryptonGroup2.Panel.Controls.Add(Me.dGridPrestations)
            Me.KryptonGroup2.Size = New System.Drawing.Size(638, 220)
            Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup2.StateCommon.Border.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit
            Me.KryptonGroup2.StateCommon.Border.Rounding = 7
            Me.KryptonGroup2.TabIndex = 8
            '
            'txtFacturesSelected
            '
            Me.txtFacturesSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.txtFacturesSelected.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Page
            Me.txtFacturesSelected.ContentBackColor = System.Drawing.Color.Empty
            Me.txtFacturesSelected.ErrorContentBackColor = System.Drawing.Color.LightSalmon
            Me.txtFacturesSelected.ErrorTextColor = System.Drawing.Color.Red
            Me.txtFacturesSelected.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtFacturesSelected.LabelText = "Nb. de factures sélectionnées"
            Me.txtFacturesSelected.Location = New System.Drawing.Point(8, 185)
            Me.txtFacturesSelected.Margin = New System.Windows.Forms.Padding(0)
            Me.txtFacturesSelected.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
            Me.txtFacturesSelected.MinimumValue = New Decimal(New Integer() {-1, -1, -1, Integer.MinValue})
            Me.txtFacturesSelected.Name = "txtFacturesSelected"
            Me.txtFacturesSelected.ReadOnly = True
            Me.txtFacturesSelected.ShowZero = True
            Me.txtFacturesSelected.Size = New System.Drawing.Size(210, 20)
            Me.txtFacturesSelected.TabIndex = 21
            Me.txtFacturesSelected.TextColor = System.Drawing.Color.Empty
            Me.txtFacturesSelected.Value = 0
            '
            'KryptonLabel2
            '
            Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
            Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
            Me.KryptonLabel2.Name = "KryptonLabel2"
            Me.KryptonLabel2.Size = New System.Drawing.Size(358, 24)
            Me.KryptonLabel2.TabIndex = 8
            Me.KryptonLabel2.Values.Text = "Liste des prestations et des factures à faire"
            '
            'cmenuSelect
            '
            Me.cmenuSelect.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.KryptonContextMenuHeading1, Me.KryptonContextMenuItems3})
            '
            'KryptonContextMenuHeading1
            '
            Me.KryptonContextMenuHeading1.ExtraText = ""
            Me.KryptonContextMenuHeading1.Text = "Sélection des factures"
            '
            'KryptonContextMenuItems3
            '
            Me.KryptonContextMenuItems3.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.KryptonContextMenuItem3, Me.KryptonContextMenuSeparator3, Me.KryptonContextMenuItem1, Me.KryptonContextMenuItem2, Me.KryptonContextMenuSeparator4, Me.KryptonContextMenuItem4})
            '
            'KryptonContextMenuItem3
            '
            Me.KryptonContextMenuItem3.Image = CType(resources.GetObject("KryptonContextMenuItem3.Image"), System.Drawing.Image)
            Me.KryptonContextMenuItem3.KryptonCommand = Me.comSelect
            Me.KryptonContextMenuItem3.Text = "Choisir les factures à sélectionner"
            '
            'comSelect
            '
            Me.comSelect.ImageSmall = CType(resources.GetObject("comSelect.ImageSmall"), System.Drawing.Image)
            Me.comSelect.Text = "Choisir les factures à sélectionner"
            '
            'KryptonContextMenuItem1
            '
            Me.KryptonContextMenuItem1.Image = CType(resources.GetObject("KryptonContextMenuItem1.Image"), System.Drawing.Image)
            Me.KryptonContextMenuItem1.KryptonCommand = Me.comSelectAll
            Me.KryptonContextMenuItem1.Text = "Sélectionner tout"
            '
            'comSelectAll
            '
            Me.comSelectAll.ImageSmall = CType(resources.GetObject("comSelectAll.ImageSmall"), System.Drawing.Image)
            Me.comSelectAll.Text = "Sélectionner tout"
            '
            'KryptonContextMenuItem2
            '
            Me.KryptonContextMenuItem2.Image = CType(resources.GetObject("KryptonContextMenuItem2.Image"), System.Drawing.Image)
            Me.KryptonContextMenuItem2.KryptonCommand = Me.comSelectNone
            Me.KryptonContextMenuItem2.Text = "Désélectionner tout"
            '
            'comSelectNone
            '
            Me.comSelectNone.ImageSmall = CType(resources.GetObject("comSelectNone.ImageSmall"), System.Drawing.Image)
            Me.comSelectNone.Text = "Désélectionner tout"
            '
            'KryptonContextMenuItem4
            '
            Me.KryptonContextMenuItem4.Image = CType(resources.GetObject("KryptonContextMenuItem4.Image"), System.Drawing.Image)
            Me.KryptonContextMenuItem4.KryptonCommand = Me.comMettrePrelevement
            Me.KryptonContextMenuItem4.Text = "Mettre si possible en prélèvement"
            '
            'comMettrePrelevement
            '
            Me.comMettrePrelevement.ImageSmall = CType(resources.GetObject("comMettrePrelevement.ImageSmall"), System.Drawing.Image)
            Me.comMettrePrelevement.Text = "Tester si des factures sont à mettre en prélèvement ou l'inverse"
            '
            'FactAFacturer
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
            Me.BanniereTexte = "Choisissez la ou les prestations que vous désirez faire facturer par la comptabil" & _
                "ité et cliquez sur le bouton ""Créer une nouvelle demande"". "
            Me.BanniereTitre = "Liste des prestations avec total des éléments à facturer"
            Me.ClientSize = New System.Drawing.Size(642, 418)
            Me.Controls.Add(Me.KryptonGroup2)
            Me.Controls.Add(Me.KryptonGroup1)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MinimumSize = New System.Drawing.Size(640, 450)
            Me.Name = "FactAFacturer"
            Me.ShowBanniere = True
            Me.ShowStatusStrip = True
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Factures - Eléments à facturer par la comptabilité"
            Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
            Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
            CType(Me.dGridPrestations, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindPrestNbToFact, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.cmbTypeFacture, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.Panel.ResumeLayout(False)
            Me.KryptonGroup1.Panel.PerformLayout()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.ResumeLayout(False)
            CType(Me.pan_WarningOldElements, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pan_WarningOldElements.ResumeLayout(False)
            Me.pan_WarningOldElements.PerformLayout()
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.Panel.ResumeLayout(False)
            Me.KryptonGroup2.Panel.PerformLayout()
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.ResumeLayout(False)
            CType(Me.txtFacturesSelected, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents dGridPrestations As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents dBindPrestNbToFact As System.Windows.Forms.BindingSource
        Private WithEvents Btn_CreerDemandeFact As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents cmbTypeFacture As LabeledComboBox
        Private WithEvents KryptonGroup1 As KryptonGroup
        Private WithEvents KryptonLabel1 As KryptonLabel
        Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
        Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents ctlAnnee As AnneeSelector
        Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Private WithEvents cmenuSelect As KryptonContextMenu
        Private WithEvents KryptonContextMenuHeading1 As KryptonContextMenuHeading
        Private WithEvents KryptonContextMenuItems1 As KryptonContextMenuItems
        Private WithEvents KryptonContextMenuItems2 As KryptonContextMenuItems
        Private WithEvents KryptonContextMenuItems3 As KryptonContextMenuItems
        Private WithEvents KryptonContextMenuItem1 As KryptonContextMenuItem
        Private WithEvents KryptonContextMenuItem2 As KryptonContextMenuItem
        Private WithEvents KryptonContextMenuItem3 As KryptonContextMenuItem
        Private WithEvents KryptonContextMenuSeparator3 As KryptonContextMenuSeparator
        Private WithEvents KryptonContextMenuSeparator1 As KryptonContextMenuSeparator
        Private WithEvents KryptonContextMenuSeparator2 As KryptonContextMenuSeparator
        Private WithEvents comSelectAll As KryptonCommand
        Private WithEvents comSelectNone As KryptonCommand
        Private WithEvents comSelect As KryptonCommand
        Private WithEvents Col_Libelle As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_NbFactures As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_SelectButton As DataGridViewEnhancedButtonColumn
        Private WithEvents Col_NbSelected As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents txtFacturesSelected As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Private WithEvents KryptonContextMenuSeparator4 As KryptonContextMenuSeparator
        Private WithEvents KryptonContextMenuItem4 As KryptonContextMenuItem
        Private WithEvents comMettrePrelevement As KryptonCommand
        Private WithEvents pan_WarningOldElements As KryptonPanel
        Private WithEvents btn_DetailOldElements As KryptonButton
        Private WithEvents lbl_WarnOldElements As KryptonLabel
        Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region

    End Class
End Namespace
