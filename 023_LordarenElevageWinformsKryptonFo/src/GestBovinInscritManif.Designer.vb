Partial Public NotInheritable Class GestBovinInscritManif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(GestBovinInscritManif))
        Dim DataGridViewCellStyle11 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle7 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle8 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle9 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle10 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Me.btnAddBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGridBovins = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.colIDBovin = New DataGridViewTextBoxColumn()
        Me.colSelected = New DataGridViewCheckBoxColumn()
        Me.colAlerteIcon = New DataGridViewImageColumn()
        Me.col_Bovin = New DataGridViewTextBoxColumn()
        Me.colNomBovin = New DataGridViewTextBoxColumn()
        Me.colRaceSujet = New DataGridViewTextBoxColumn()
        Me.colAgeMois = New DataGridViewTextBoxColumn()
        Me.colCategorie = New DataGridViewTextBoxColumn()
        Me.colTypePerformanceLaitiere = New DataGridViewTextBoxColumn()
        Me.colNumeroCheptelDetenteur = New DataGridViewTextBoxColumn()
        Me.NomComplet = New DataGridViewTextBoxColumn()
        Me.colDateMaj = New DataGridViewTextBoxColumn()
        Me.colUserMaj = New DataGridViewTextBoxColumn()
        Me.dBindListeBovin = New BindingSource(Me.components)
        Me.InfoBulle = New ToolTip(Me.components)
        Me.Btn_PrintPanneauBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_SavePanneauBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Pan_MajBovin = New Panel()
        Me.hdrAlertes = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnReactiverAlerte = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnDetailAlerte = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnLeverAlerte = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGridAlertes = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.CodeAlerte = New DataGridViewTextBoxColumn()
        Me.Libelle = New DataGridViewTextBoxColumn()
        Me.DateLevee = New DataGridViewTextBoxColumn()
        Me.UtilisateurLevee = New DataGridViewTextBoxColumn()
        Me.dBindAlertes = New BindingSource(Me.components)
        Me.dBindBovin = New BindingSource(Me.components)
        Me.hdrPerformance = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.grpPerfLaitieres = New GroupBox()
        Me.txtNbLaitMeilleurCtle = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnActualiserPerfLait = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.DtPick_PerfLaitDtControle = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtNbPerfTA = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbPerfTB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbPerfLait = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbPerfDureeLact = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbPerfNumLact = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.cmbTypePerfLaitiere = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtNbRangLactActuelle = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.cmbCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.btnActualiserCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.grpDivers = New GroupBox()
        Me.txtAgePremierVelage = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.DtPick_DernierVelage = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_PremierVelage = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_DerniereIA = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.hdrDetenteur = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Btn_RechargeAdresse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Txt_DET_Adresse1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Txt_DET_Adresse2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Txt_DET_NomEleveur = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Txt_DET_Ville = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.uChep_DET_NumChep = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.Txt_DET_CPostal = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.hdrIdentite = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnMajIdentite = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtNumTravail = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbSexe_Sujet = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtAge_Sujet = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtRace_Mere = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtRace_Pere = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtRace_Sujet = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNom_Mere = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNom_Pere = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNom_Sujet = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.ctlBovin_Mere = New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector()
        Me.ctlBovin_Pere = New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector()
        Me.ctlBovin_Sujet = New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector()
        Me.txt_ECB_NomGPM = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.DtPick_ECB_DtNaiss = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Btn_ModifierBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_SupprimerBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_AjouterBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_EffacerBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.hdrListeBovins = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.multiSelBovins = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        Me.btnActualiserListe = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlBovin_LoadBovin = New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector()
        Me.Txt_Date_Manifestation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.dBindEvenement = New BindingSource(Me.components)
        Me.cmbManifestation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.btnDernMajIC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.dGridBovins, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindListeBovin, ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_MajBovin.SuspendLayout()
        CType(Me.hdrAlertes, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrAlertes.Panel, ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrAlertes.Panel.SuspendLayout()
        Me.hdrAlertes.SuspendLayout()
        CType(Me.dGridAlertes, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindAlertes, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindBovin, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrPerformance, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrPerformance.Panel, ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrPerformance.Panel.SuspendLayout()
        Me.hdrPerformance.SuspendLayout()
        Me.grpPerfLaitieres.SuspendLayout()
        CType(Me.txtNbLaitMeilleurCtle, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_PerfLaitDtControle, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPerfTA, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPerfTB, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPerfLait, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPerfDureeLact, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPerfNumLact, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypePerfLaitiere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbRangLactActuelle, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCategorie, ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDivers.SuspendLayout()
        CType(Me.txtAgePremierVelage, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DernierVelage, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_PremierVelage, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DerniereIA, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrDetenteur, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrDetenteur.Panel, ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrDetenteur.Panel.SuspendLayout()
        Me.hdrDetenteur.SuspendLayout()
        CType(Me.uChep_DET_NumChep, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrIdentite, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrIdentite.Panel, ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrIdentite.Panel.SuspendLayout()
        Me.hdrIdentite.SuspendLayout()
        CType(Me.txtNumTravail, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSexe_Sujet, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAge_Sujet, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRace_Mere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRace_Pere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRace_Sujet, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNom_Mere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNom_Pere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNom_Sujet, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlBovin_Mere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlBovin_Pere, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlBovin_Sujet, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txt_ECB_NomGPM, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_ECB_DtNaiss, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrListeBovins, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrListeBovins.Panel, ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrListeBovins.Panel.SuspendLayout()
        Me.hdrListeBovins.SuspendLayout()
        CType(Me.multiSelBovins, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlBovin_LoadBovin, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Date_Manifestation, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindEvenement, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbManifestation, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAddBovin
        '
        Me.btnAddBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.btnAddBovin.Enabled = False
        Me.btnAddBovin.Location = New Global.System.Drawing.Point(268, 556)
        Me.btnAddBovin.Name = "btnAddBovin"
        Me.btnAddBovin.Size = New Global.System.Drawing.Size(24, 26)
        Me.btnAddBovin.TabIndex = 2
        Me.btnAddBovin.Values.Image = CType(resources.GetObject("btnAddBovin.Values.Image"), Global.System.Drawing.Image)
        '
        'dGridBovins
        '
        Me.dGridBovins.AllowUserToAddRows = False
        Me.dGridBovins.AllowUserToDeleteRows = False
        Me.dGridBovins.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = Global.System.Drawing.Color.White
        DataGridViewCellStyle11.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.SelectionBackColor = Global.System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle11.SelectionForeColor = Global.System.Drawing.Color.White
        Me.dGridBovins.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dGridBovins.Anchor = CType((((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Bottom) _
            Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.dGridBovins.AutoGenerateColumns = False
        Me.dGridBovins.Columns.AddRange(New DataGridViewColumn() {Me.colIDBovin, Me.colSelected, Me.colAlerteIcon, Me.col_Bovin, Me.colNomBovin, Me.colRaceSujet, Me.colAgeMois, Me.colCategorie, Me.colTypePerformanceLaitiere, Me.colNumeroCheptelDetenteur, Me.NomComplet, Me.colDateMaj, Me.colUserMaj})
        Me.dGridBovins.DataSource = Me.dBindListeBovin
        Me.dGridBovins.DisableContextMenu = False
        Me.dGridBovins.DisableTopLeftMenu = False
        Me.dGridBovins.Location = New Global.System.Drawing.Point(3, 5)
        Me.dGridBovins.MultiSelect = False
        Me.dGridBovins.Name = "dGridBovins"
        Me.dGridBovins.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.dGridBovins.Size = New Global.System.Drawing.Size(596, 544)
        Me.dGridBovins.TabIndex = 0
        '
        'colIDBovin
        '
        Me.colIDBovin.DataPropertyName = "IdBovin"
        Me.colIDBovin.HeaderText = "IDBovin"
        Me.colIDBovin.Name = "colIDBovin"
        Me.colIDBovin.Visible = False
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "Selected"
        Me.colSelected.HeaderText = "*"
        Me.colSelected.Name = "colSelected"
        Me.colSelected.SortMode = DataGridViewColumnSortMode.Automatic
        Me.colSelected.Width = 20
        '
        'colAlerteIcon
        '
        Me.colAlerteIcon.DataPropertyName = "AlerteIcon"
        Me.colAlerteIcon.HeaderText = "!"
        Me.colAlerteIcon.Name = "colAlerteIcon"
        Me.colAlerteIcon.ReadOnly = True
        Me.colAlerteIcon.SortMode = DataGridViewColumnSortMode.Automatic
        Me.colAlerteIcon.ToolTipText = "Présence d'alertes"
        Me.colAlerteIcon.Width = 20
        '
        'col_Bovin
        '
        Me.col_Bovin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.col_Bovin.DataPropertyName = "NumeroBovinComplet"
        Me.col_Bovin.HeaderText = "N° national"
        Me.col_Bovin.MaxInputLength = 14
        Me.col_Bovin.Name = "col_Bovin"
        Me.col_Bovin.ReadOnly = True
        Me.col_Bovin.Width = 88
        '
        'colNomBovin
        '
        Me.colNomBovin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.colNomBovin.DataPropertyName = "NomBovin"
        Me.colNomBovin.HeaderText = "Nom bov."
        Me.colNomBovin.Name = "colNomBovin"
        Me.colNomBovin.ReadOnly = True
        Me.colNomBovin.Width = 82
        '
        'colRaceSujet
        '
        Me.colRaceSujet.DataPropertyName = "CodeRaceSujet"
        Me.colRaceSujet.FillWeight = 40!
        Me.colRaceSujet.HeaderText = "Race"
        Me.colRaceSujet.Name = "colRaceSujet"
        Me.colRaceSujet.ReadOnly = True
        Me.colRaceSujet.Resizable = DataGridViewTriState.[False]
        Me.colRaceSujet.ToolTipText = "Race du sujet"
        Me.colRaceSujet.Width = 40
        '
        'colAgeMois
        '
        Me.colAgeMois.DataPropertyName = "AgeMois"
        Me.colAgeMois.FillWeight = 35!
        Me.colAgeMois.HeaderText = "Age"
        Me.colAgeMois.Name = "colAgeMois"
        Me.colAgeMois.ReadOnly = True
        Me.colAgeMois.Resizable = DataGridViewTriState.[False]
        Me.colAgeMois.Width = 35
        '
        'colCategorie
        '
        Me.colCategorie.DataPropertyName = "CodeCategorieComplet"
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colCategorie.DefaultCellStyle = DataGridViewCellStyle2
        Me.colCategorie.HeaderText = "Cat."
        Me.colCategorie.Name = "colCategorie"
        Me.colCategorie.ReadOnly = True
        Me.colCategorie.Resizable = DataGridViewTriState.[False]
        Me.colCategorie.Width = 40
        '
        'colTypePerformanceLaitiere
        '
        Me.colTypePerformanceLaitiere.DataPropertyName = "TypePerformanceLaitiere"
        Me.colTypePerformanceLaitiere.HeaderText = "Perf."
        Me.colTypePerformanceLaitiere.Name = "colTypePerformanceLaitiere"
        Me.colTypePerformanceLaitiere.ReadOnly = True
        Me.colTypePerformanceLaitiere.Resizable = DataGridViewTriState.[False]
        Me.colTypePerformanceLaitiere.Width = 40
        '
        'colNumeroCheptelDetenteur
        '
        Me.colNumeroCheptelDetenteur.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.colNumeroCheptelDetenteur.DataPropertyName = "NumeroCheptelDetenteur"
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colNumeroCheptelDetenteur.DefaultCellStyle = DataGridViewCellStyle3
        Me.colNumeroCheptelDetenteur.HeaderText = "Cheptel"
        Me.colNumeroCheptelDetenteur.Name = "colNumeroCheptelDetenteur"
        Me.colNumeroCheptelDetenteur.ReadOnly = True
        Me.colNumeroCheptelDetenteur.Width = 72
        '
        'NomComplet
        '
        Me.NomComplet.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.NomComplet.DataPropertyName = "NomComplet"
        Me.NomComplet.HeaderText = "Nom détenteur"
        Me.NomComplet.Name = "NomComplet"
        Me.NomComplet.ReadOnly = True
        Me.NomComplet.Width = 106
        '
        'colDateMaj
        '
        Me.colDateMaj.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.colDateMaj.DataPropertyName = "DateMaj"
        dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle4.Format = "g"
        dataGridViewCellStyle4.NullValue = Nothing
        Me.colDateMaj.DefaultCellStyle = dataGridViewCellStyle4
        Me.colDateMaj.HeaderText = "Dt. màj"
        Me.colDateMaj.Name = "colDateMaj"
        Me.colDateMaj.ReadOnly = True
        Me.colDateMaj.ToolTipText = "Date de dernière mise à jour"
        Me.colDateMaj.Width = 69
        '
        'colUserMaj
        '
        Me.colUserMaj.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Me.colUserMaj.DataPropertyName = "UserMaj"
        dataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.colUserMaj.DefaultCellStyle = dataGridViewCellStyle5
        Me.colUserMaj.HeaderText = "Par"
        Me.colUserMaj.Name = "colUserMaj"
        Me.colUserMaj.ReadOnly = True
        Me.colUserMaj.Width = 52
        '
        'dBindListeBovin
        '
        Me.dBindListeBovin.DataSource = GetType(Global.Lordaren.Elevage.Objets.ManifElevage.BovinPresente)
        '
        'Btn_PrintPanneauBovin
        '
        Me.Btn_PrintPanneauBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_PrintPanneauBovin.Enabled = False
        Me.Btn_PrintPanneauBovin.Location = New Global.System.Drawing.Point(412, 589)
        Me.Btn_PrintPanneauBovin.Name = "Btn_PrintPanneauBovin"
        Me.Btn_PrintPanneauBovin.Size = New Global.System.Drawing.Size(117, 26)
        Me.Btn_PrintPanneauBovin.TabIndex = 8
        Me.InfoBulle.SetToolTip(Me.Btn_PrintPanneauBovin, "Editer le panneau de ce bovin")
        Me.Btn_PrintPanneauBovin.Values.Image = CType(resources.GetObject("Btn_PrintPanneauBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_PrintPanneauBovin.Values.Text = "Editer le panneau"
        '
        'Btn_SavePanneauBovin
        '
        Me.Btn_SavePanneauBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_SavePanneauBovin.Enabled = False
        Me.Btn_SavePanneauBovin.Location = New Global.System.Drawing.Point(258, 589)
        Me.Btn_SavePanneauBovin.Name = "Btn_SavePanneauBovin"
        Me.Btn_SavePanneauBovin.Size = New Global.System.Drawing.Size(148, 26)
        Me.Btn_SavePanneauBovin.TabIndex = 7
        Me.InfoBulle.SetToolTip(Me.Btn_SavePanneauBovin, "Editer le panneau de ce bovin")
        Me.Btn_SavePanneauBovin.Values.Image = CType(resources.GetObject("Btn_SavePanneauBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_SavePanneauBovin.Values.Text = "Enregistrer le panneau"
        '
        'Pan_MajBovin
        '
        Me.Pan_MajBovin.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Bottom) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Pan_MajBovin.BackColor = Global.System.Drawing.Color.Transparent
        Me.Pan_MajBovin.Controls.Add(Me.hdrAlertes)
        Me.Pan_MajBovin.Controls.Add(Me.hdrPerformance)
        Me.Pan_MajBovin.Controls.Add(Me.hdrDetenteur)
        Me.Pan_MajBovin.Controls.Add(Me.hdrIdentite)
        Me.Pan_MajBovin.Location = New Global.System.Drawing.Point(612, 42)
        Me.Pan_MajBovin.Name = "Pan_MajBovin"
        Me.Pan_MajBovin.Size = New Global.System.Drawing.Size(495, 645)
        Me.Pan_MajBovin.TabIndex = 7
        Me.Pan_MajBovin.Visible = False
        '
        'hdrAlertes
        '
        Me.hdrAlertes.Dock = DockStyle.Fill
        Me.hdrAlertes.HeaderVisibleSecondary = False
        Me.hdrAlertes.Location = New Global.System.Drawing.Point(0, 497)
        Me.hdrAlertes.Name = "hdrAlertes"
        '
        'hdrAlertes.Panel
        '
        Me.hdrAlertes.Panel.Controls.Add(Me.btnReactiverAlerte)
        Me.hdrAlertes.Panel.Controls.Add(Me.btnDetailAlerte)
        Me.hdrAlertes.Panel.Controls.Add(Me.btnLeverAlerte)
        Me.hdrAlertes.Panel.Controls.Add(Me.dGridAlertes)
        Me.hdrAlertes.Panel.Padding = New Global.System.Windows.Forms.Padding(5)
        Me.hdrAlertes.Size = New Global.System.Drawing.Size(495, 148)
        Me.hdrAlertes.TabIndex = 3
        Me.hdrAlertes.ValuesPrimary.Description = "Nb alertes : {0}"
        Me.hdrAlertes.ValuesPrimary.Heading = "Alertes"
        Me.hdrAlertes.ValuesPrimary.Image = CType(resources.GetObject("hdrAlertes.ValuesPrimary.Image"), Global.System.Drawing.Image)
        '
        'btnReactiverAlerte
        '
        Me.btnReactiverAlerte.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.btnReactiverAlerte.Enabled = False
        Me.btnReactiverAlerte.Location = New Global.System.Drawing.Point(132, 91)
        Me.btnReactiverAlerte.Name = "btnReactiverAlerte"
        Me.btnReactiverAlerte.Size = New Global.System.Drawing.Size(141, 26)
        Me.btnReactiverAlerte.TabIndex = 3
        Me.btnReactiverAlerte.Values.Image = CType(resources.GetObject("btnReactiverAlerte.Values.Image"), Global.System.Drawing.Image)
        Me.btnReactiverAlerte.Values.Text = "Réactiver cette alerte"
        '
        'btnDetailAlerte
        '
        Me.btnDetailAlerte.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnDetailAlerte.Enabled = False
        Me.btnDetailAlerte.Location = New Global.System.Drawing.Point(368, 91)
        Me.btnDetailAlerte.Name = "btnDetailAlerte"
        Me.btnDetailAlerte.Size = New Global.System.Drawing.Size(121, 26)
        Me.btnDetailAlerte.TabIndex = 1
        Me.btnDetailAlerte.Values.Image = CType(resources.GetObject("btnDetailAlerte.Values.Image"), Global.System.Drawing.Image)
        Me.btnDetailAlerte.Values.Text = "Détails de l'alerte"
        '
        'btnLeverAlerte
        '
        Me.btnLeverAlerte.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.btnLeverAlerte.Enabled = False
        Me.btnLeverAlerte.Location = New Global.System.Drawing.Point(5, 91)
        Me.btnLeverAlerte.Name = "btnLeverAlerte"
        Me.btnLeverAlerte.Size = New Global.System.Drawing.Size(121, 26)
        Me.btnLeverAlerte.TabIndex = 2
        Me.btnLeverAlerte.Values.Image = CType(resources.GetObject("btnLeverAlerte.Values.Image"), Global.System.Drawing.Image)
        Me.btnLeverAlerte.Values.Text = "Lever cette alerte"
        '
        'dGridAlertes
        '
        Me.dGridAlertes.AllowUserToAddRows = False
        Me.dGridAlertes.AllowUserToDeleteRows = False
        Me.dGridAlertes.AllowUserToResizeRows = False
        dataGridViewCellStyle6.BackColor = Global.System.Drawing.Color.White
        dataGridViewCellStyle6.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle6.SelectionBackColor = Global.System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        dataGridViewCellStyle6.SelectionForeColor = Global.System.Drawing.Color.White
        Me.dGridAlertes.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle6
        Me.dGridAlertes.Anchor = CType((((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Bottom) _
            Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.dGridAlertes.AutoGenerateColumns = False
        Me.dGridAlertes.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Me.dGridAlertes.Columns.AddRange(New DataGridViewColumn() {Me.CodeAlerte, Me.Libelle, Me.DateLevee, Me.UtilisateurLevee})
        Me.dGridAlertes.DataSource = Me.dBindAlertes
        Me.dGridAlertes.DisableContextMenu = False
        Me.dGridAlertes.DisableTopLeftMenu = False
        Me.dGridAlertes.Location = New Global.System.Drawing.Point(5, 3)
        Me.dGridAlertes.MultiSelect = False
        Me.dGridAlertes.Name = "dGridAlertes"
        Me.dGridAlertes.ReadOnly = True
        Me.dGridAlertes.ScrollBars = ScrollBars.Vertical
        Me.dGridAlertes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.dGridAlertes.Size = New Global.System.Drawing.Size(483, 82)
        Me.dGridAlertes.StateCommon.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.dGridAlertes.StateCommon.DataCell.Content.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.dGridAlertes.TabIndex = 0
        '
        'CodeAlerte
        '
        Me.CodeAlerte.DataPropertyName = "CodeAlerte"
        dataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.CodeAlerte.DefaultCellStyle = dataGridViewCellStyle7
        Me.CodeAlerte.HeaderText = "Code"
        Me.CodeAlerte.Name = "CodeAlerte"
        Me.CodeAlerte.ReadOnly = True
        Me.CodeAlerte.Width = 60
        '
        'Libelle
        '
        Me.Libelle.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Libelle.DataPropertyName = "Libelle"
        dataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle8.WrapMode = DataGridViewTriState.[True]
        Me.Libelle.DefaultCellStyle = dataGridViewCellStyle8
        Me.Libelle.HeaderText = "Libelle"
        Me.Libelle.Name = "Libelle"
        Me.Libelle.ReadOnly = True
        '
        'DateLevee
        '
        Me.DateLevee.DataPropertyName = "DateLevee"
        dataGridViewCellStyle9.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.DateLevee.DefaultCellStyle = dataGridViewCellStyle9
        Me.DateLevee.HeaderText = "Dt. Levée"
        Me.DateLevee.Name = "DateLevee"
        Me.DateLevee.ReadOnly = True
        '
        'UtilisateurLevee
        '
        Me.UtilisateurLevee.DataPropertyName = "UtilisateurLevee"
        dataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.UtilisateurLevee.DefaultCellStyle = dataGridViewCellStyle10
        Me.UtilisateurLevee.HeaderText = "Par"
        Me.UtilisateurLevee.Name = "UtilisateurLevee"
        Me.UtilisateurLevee.ReadOnly = True
        '
        'dBindAlertes
        '
        Me.dBindAlertes.DataMember = "Alertes"
        Me.dBindAlertes.DataSource = Me.dBindBovin
        '
        'dBindBovin
        '
        Me.dBindBovin.DataSource = GetType(Global.Lordaren.Elevage.Objets.ManifElevage.BovinPresente)
        '
        'hdrPerformance
        '
        Me.hdrPerformance.Dock = DockStyle.Top
        Me.hdrPerformance.HeaderVisibleSecondary = False
        Me.hdrPerformance.Location = New Global.System.Drawing.Point(0, 283)
        Me.hdrPerformance.Name = "hdrPerformance"
        '
        'hdrPerformance.Panel
        '
        Me.hdrPerformance.Panel.Controls.Add(Me.grpPerfLaitieres)
        Me.hdrPerformance.Panel.Controls.Add(Me.txtNbRangLactActuelle)
        Me.hdrPerformance.Panel.Controls.Add(Me.cmbCategorie)
        Me.hdrPerformance.Panel.Controls.Add(Me.btnActualiserCategorie)
        Me.hdrPerformance.Panel.Controls.Add(Me.grpDivers)
        Me.hdrPerformance.Size = New Global.System.Drawing.Size(495, 214)
        Me.hdrPerformance.TabIndex = 2
        Me.hdrPerformance.ValuesPrimary.Heading = "Catégorie - Performances laitières"
        Me.hdrPerformance.ValuesPrimary.Image = CType(resources.GetObject("hdrPerformance.ValuesPrimary.Image"), Global.System.Drawing.Image)
        '
        'grpPerfLaitieres
        '
        Me.grpPerfLaitieres.BackColor = Global.System.Drawing.Color.Transparent
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbLaitMeilleurCtle)
        Me.grpPerfLaitieres.Controls.Add(Me.btnActualiserPerfLait)
        Me.grpPerfLaitieres.Controls.Add(Me.DtPick_PerfLaitDtControle)
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbPerfTA)
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbPerfTB)
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbPerfLait)
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbPerfDureeLact)
        Me.grpPerfLaitieres.Controls.Add(Me.txtNbPerfNumLact)
        Me.grpPerfLaitieres.Controls.Add(Me.cmbTypePerfLaitiere)
        Me.grpPerfLaitieres.Location = New Global.System.Drawing.Point(4, 111)
        Me.grpPerfLaitieres.Name = "grpPerfLaitieres"
        Me.grpPerfLaitieres.Size = New Global.System.Drawing.Size(484, 68)
        Me.grpPerfLaitieres.TabIndex = 3
        Me.grpPerfLaitieres.TabStop = False
        Me.grpPerfLaitieres.Text = "Performances laitières"
        '
        'txtNbLaitMeilleurCtle
        '
        Me.txtNbLaitMeilleurCtle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbLaitMeilleurCtle.ContentBackColor = Nothing
        Me.txtNbLaitMeilleurCtle.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitProdMeilleurControle", True))
        Me.txtNbLaitMeilleurCtle.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbLaitMeilleurCtle.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbLaitMeilleurCtle.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbLaitMeilleurCtle.LabelText = "Lait"
        Me.txtNbLaitMeilleurCtle.Location = New Global.System.Drawing.Point(116, 43)
        Me.txtNbLaitMeilleurCtle.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbLaitMeilleurCtle.MaximumDecimales = 1
        Me.txtNbLaitMeilleurCtle.MaximumValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtNbLaitMeilleurCtle.MaxLength = 4
        Me.txtNbLaitMeilleurCtle.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbLaitMeilleurCtle.Name = "txtNbLaitMeilleurCtle"
        Me.txtNbLaitMeilleurCtle.Size = New Global.System.Drawing.Size(88, 20)
        Me.txtNbLaitMeilleurCtle.TabIndex = 4
        Me.txtNbLaitMeilleurCtle.TextColor = Nothing
        Me.txtNbLaitMeilleurCtle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnActualiserPerfLait
        '
        Me.btnActualiserPerfLait.Location = New Global.System.Drawing.Point(434, 9)
        Me.btnActualiserPerfLait.Name = "btnActualiserPerfLait"
        Me.btnActualiserPerfLait.Size = New Global.System.Drawing.Size(45, 54)
        Me.btnActualiserPerfLait.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.btnActualiserPerfLait.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.btnActualiserPerfLait.TabIndex = 8
        Me.btnActualiserPerfLait.Values.Image = CType(resources.GetObject("btnActualiserPerfLait.Values.Image"), Global.System.Drawing.Image)
        Me.btnActualiserPerfLait.Values.Text = ""
        '
        'DtPick_PerfLaitDtControle
        '
        Me.DtPick_PerfLaitDtControle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.DtPick_PerfLaitDtControle.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitDateControle", True))
        Me.DtPick_PerfLaitDtControle.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_PerfLaitDtControle.LabelText = "Dt. Cont."
        Me.DtPick_PerfLaitDtControle.Location = New Global.System.Drawing.Point(288, 19)
        Me.DtPick_PerfLaitDtControle.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_PerfLaitDtControle.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_PerfLaitDtControle.Name = "DtPick_PerfLaitDtControle"
        Me.DtPick_PerfLaitDtControle.Size = New Global.System.Drawing.Size(142, 18)
        Me.DtPick_PerfLaitDtControle.TabIndex = 1
        '
        'txtNbPerfTA
        '
        Me.txtNbPerfTA.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbPerfTA.ContentBackColor = Nothing
        Me.txtNbPerfTA.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitTA305Jours", True))
        Me.txtNbPerfTA.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbPerfTA.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbPerfTA.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPerfTA.LabelText = "TA"
        Me.txtNbPerfTA.Location = New Global.System.Drawing.Point(362, 43)
        Me.txtNbPerfTA.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbPerfTA.MaximumDecimales = 1
        Me.txtNbPerfTA.MaximumValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtNbPerfTA.MaxLength = 4
        Me.txtNbPerfTA.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbPerfTA.Name = "txtNbPerfTA"
        Me.txtNbPerfTA.Size = New Global.System.Drawing.Size(68, 20)
        Me.txtNbPerfTA.TabIndex = 7
        Me.txtNbPerfTA.TextColor = Nothing
        Me.txtNbPerfTA.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNbPerfTB
        '
        Me.txtNbPerfTB.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbPerfTB.ContentBackColor = Nothing
        Me.txtNbPerfTB.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitTB305Jours", True))
        Me.txtNbPerfTB.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbPerfTB.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbPerfTB.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPerfTB.LabelText = "TB"
        Me.txtNbPerfTB.Location = New Global.System.Drawing.Point(288, 43)
        Me.txtNbPerfTB.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbPerfTB.MaximumDecimales = 1
        Me.txtNbPerfTB.MaximumValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtNbPerfTB.MaxLength = 4
        Me.txtNbPerfTB.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbPerfTB.Name = "txtNbPerfTB"
        Me.txtNbPerfTB.Size = New Global.System.Drawing.Size(68, 20)
        Me.txtNbPerfTB.TabIndex = 6
        Me.txtNbPerfTB.TextColor = Nothing
        Me.txtNbPerfTB.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNbPerfLait
        '
        Me.txtNbPerfLait.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbPerfLait.ContentBackColor = Nothing
        Me.txtNbPerfLait.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitProduction305Jours", True))
        Me.txtNbPerfLait.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbPerfLait.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbPerfLait.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPerfLait.LabelText = "Lait"
        Me.txtNbPerfLait.Location = New Global.System.Drawing.Point(194, 43)
        Me.txtNbPerfLait.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbPerfLait.MaximumValue = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.txtNbPerfLait.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbPerfLait.Name = "txtNbPerfLait"
        Me.txtNbPerfLait.Size = New Global.System.Drawing.Size(88, 20)
        Me.txtNbPerfLait.TabIndex = 5
        Me.txtNbPerfLait.TextColor = Nothing
        Me.txtNbPerfLait.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNbPerfDureeLact
        '
        Me.txtNbPerfDureeLact.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbPerfDureeLact.ContentBackColor = Nothing
        Me.txtNbPerfDureeLact.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitDureeLactation", True))
        Me.txtNbPerfDureeLact.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbPerfDureeLact.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbPerfDureeLact.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPerfDureeLact.LabelText = "Durée"
        Me.txtNbPerfDureeLact.Location = New Global.System.Drawing.Point(100, 43)
        Me.txtNbPerfDureeLact.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbPerfDureeLact.MaximumValue = New Decimal(New Integer() {305, 0, 0, 0})
        Me.txtNbPerfDureeLact.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbPerfDureeLact.Name = "txtNbPerfDureeLact"
        Me.txtNbPerfDureeLact.Size = New Global.System.Drawing.Size(88, 20)
        Me.txtNbPerfDureeLact.TabIndex = 3
        Me.txtNbPerfDureeLact.TextColor = Nothing
        Me.txtNbPerfDureeLact.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNbPerfNumLact
        '
        Me.txtNbPerfNumLact.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbPerfNumLact.ContentBackColor = Nothing
        Me.txtNbPerfNumLact.DataBindings.Add(New Binding("Value", Me.dBindBovin, "PerfLaitNumeroLactation", True))
        Me.txtNbPerfNumLact.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbPerfNumLact.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbPerfNumLact.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPerfNumLact.LabelText = "N° lact."
        Me.txtNbPerfNumLact.Location = New Global.System.Drawing.Point(6, 43)
        Me.txtNbPerfNumLact.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbPerfNumLact.MaximumValue = New Decimal(New Integer() {20, 0, 0, 0})
        Me.txtNbPerfNumLact.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbPerfNumLact.Name = "txtNbPerfNumLact"
        Me.txtNbPerfNumLact.Size = New Global.System.Drawing.Size(90, 20)
        Me.txtNbPerfNumLact.TabIndex = 2
        Me.txtNbPerfNumLact.TextColor = Nothing
        Me.txtNbPerfNumLact.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'cmbTypePerfLaitiere
        '
        Me.cmbTypePerfLaitiere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.cmbTypePerfLaitiere.DataBindings.Add(New Binding("SelectedValue", Me.dBindBovin, "TypePerformanceLaitiere", True))
        Me.cmbTypePerfLaitiere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypePerfLaitiere.Location = New Global.System.Drawing.Point(6, 19)
        Me.cmbTypePerfLaitiere.Name = "cmbTypePerfLaitiere"
        Me.cmbTypePerfLaitiere.Size = New Global.System.Drawing.Size(276, 18)
        Me.cmbTypePerfLaitiere.TabIndex = 0
        Me.cmbTypePerfLaitiere.Titre = "Type perf. laitière"
        '
        'txtNbRangLactActuelle
        '
        Me.txtNbRangLactActuelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNbRangLactActuelle.ContentBackColor = Nothing
        Me.txtNbRangLactActuelle.DataBindings.Add(New Binding("Value", Me.dBindBovin, "NumeroLactationEnCours", True))
        Me.txtNbRangLactActuelle.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtNbRangLactActuelle.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtNbRangLactActuelle.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbRangLactActuelle.LabelText = "Rang lactation actuelle"
        Me.txtNbRangLactActuelle.Location = New Global.System.Drawing.Point(208, 7)
        Me.txtNbRangLactActuelle.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtNbRangLactActuelle.MaximumValue = New Decimal(New Integer() {20, 0, 0, 0})
        Me.txtNbRangLactActuelle.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbRangLactActuelle.Name = "txtNbRangLactActuelle"
        Me.txtNbRangLactActuelle.Size = New Global.System.Drawing.Size(174, 20)
        Me.txtNbRangLactActuelle.TabIndex = 1
        Me.txtNbRangLactActuelle.TextColor = Nothing
        Me.txtNbRangLactActuelle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'cmbCategorie
        '
        Me.cmbCategorie.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.cmbCategorie.DataBindings.Add(New Binding("SelectedValue", Me.dBindBovin, "CodeCategorie", True))
        Me.cmbCategorie.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCategorie.Location = New Global.System.Drawing.Point(4, 7)
        Me.cmbCategorie.Name = "cmbCategorie"
        Me.cmbCategorie.Size = New Global.System.Drawing.Size(198, 18)
        Me.cmbCategorie.TabIndex = 0
        Me.cmbCategorie.Titre = "Catégorie"
        '
        'btnActualiserCategorie
        '
        Me.btnActualiserCategorie.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnActualiserCategorie.Location = New Global.System.Drawing.Point(411, 3)
        Me.btnActualiserCategorie.Name = "btnActualiserCategorie"
        Me.btnActualiserCategorie.Size = New Global.System.Drawing.Size(77, 26)
        Me.btnActualiserCategorie.TabIndex = 4
        Me.btnActualiserCategorie.Values.Image = CType(resources.GetObject("btnActualiserCategorie.Values.Image"), Global.System.Drawing.Image)
        Me.btnActualiserCategorie.Values.Text = "Actualiser"
        '
        'grpDivers
        '
        Me.grpDivers.BackColor = Global.System.Drawing.Color.Transparent
        Me.grpDivers.Controls.Add(Me.txtAgePremierVelage)
        Me.grpDivers.Controls.Add(Me.DtPick_DernierVelage)
        Me.grpDivers.Controls.Add(Me.DtPick_PremierVelage)
        Me.grpDivers.Controls.Add(Me.DtPick_DerniereIA)
        Me.grpDivers.Location = New Global.System.Drawing.Point(4, 33)
        Me.grpDivers.Name = "grpDivers"
        Me.grpDivers.Size = New Global.System.Drawing.Size(484, 72)
        Me.grpDivers.TabIndex = 2
        Me.grpDivers.TabStop = False
        Me.grpDivers.Text = "Vêlage / IA"
        '
        'txtAgePremierVelage
        '
        Me.txtAgePremierVelage.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtAgePremierVelage.ContentBackColor = Nothing
        Me.txtAgePremierVelage.DataBindings.Add(New Binding("Value", Me.dBindBovin, "AgePremierVelage", True))
        Me.txtAgePremierVelage.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtAgePremierVelage.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtAgePremierVelage.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAgePremierVelage.LabelText = "Age 1er vêl. (mois)"
        Me.txtAgePremierVelage.Location = New Global.System.Drawing.Point(325, 20)
        Me.txtAgePremierVelage.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtAgePremierVelage.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtAgePremierVelage.MaxLength = 3
        Me.txtAgePremierVelage.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtAgePremierVelage.Name = "txtAgePremierVelage"
        Me.txtAgePremierVelage.ReadOnly = True
        Me.txtAgePremierVelage.Size = New Global.System.Drawing.Size(154, 20)
        Me.txtAgePremierVelage.TabIndex = 13
        Me.txtAgePremierVelage.TextColor = Nothing
        Me.txtAgePremierVelage.TextEnabled = False
        Me.txtAgePremierVelage.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'DtPick_DernierVelage
        '
        Me.DtPick_DernierVelage.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.DtPick_DernierVelage.DataBindings.Add(New Binding("Value", Me.dBindBovin, "DateDernierVelage", True))
        Me.DtPick_DernierVelage.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DernierVelage.LabelText = "Dernier vêlage"
        Me.DtPick_DernierVelage.Location = New Global.System.Drawing.Point(158, 44)
        Me.DtPick_DernierVelage.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DernierVelage.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DernierVelage.Name = "DtPick_DernierVelage"
        Me.DtPick_DernierVelage.Size = New Global.System.Drawing.Size(161, 18)
        Me.DtPick_DernierVelage.TabIndex = 2
        '
        'DtPick_PremierVelage
        '
        Me.DtPick_PremierVelage.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.DtPick_PremierVelage.DataBindings.Add(New Binding("Value", Me.dBindBovin, "DatePremierVelage", True))
        Me.DtPick_PremierVelage.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_PremierVelage.LabelText = "Premier vêlage"
        Me.DtPick_PremierVelage.Location = New Global.System.Drawing.Point(155, 20)
        Me.DtPick_PremierVelage.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_PremierVelage.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_PremierVelage.Name = "DtPick_PremierVelage"
        Me.DtPick_PremierVelage.Size = New Global.System.Drawing.Size(164, 18)
        Me.DtPick_PremierVelage.TabIndex = 1
        '
        'DtPick_DerniereIA
        '
        Me.DtPick_DerniereIA.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.DtPick_DerniereIA.DataBindings.Add(New Binding("Value", Me.dBindBovin, "DateDerniereIA", True))
        Me.DtPick_DerniereIA.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DerniereIA.LabelText = "Dernière IA"
        Me.DtPick_DerniereIA.Location = New Global.System.Drawing.Point(5, 20)
        Me.DtPick_DerniereIA.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DerniereIA.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DerniereIA.Name = "DtPick_DerniereIA"
        Me.DtPick_DerniereIA.Size = New Global.System.Drawing.Size(148, 18)
        Me.DtPick_DerniereIA.TabIndex = 0
        '
        'hdrDetenteur
        '
        Me.hdrDetenteur.Dock = DockStyle.Top
        Me.hdrDetenteur.HeaderVisibleSecondary = False
        Me.hdrDetenteur.Location = New Global.System.Drawing.Point(0, 155)
        Me.hdrDetenteur.Name = "hdrDetenteur"
        '
        'hdrDetenteur.Panel
        '
        Me.hdrDetenteur.Panel.Controls.Add(Me.Btn_RechargeAdresse)
        Me.hdrDetenteur.Panel.Controls.Add(Me.Txt_DET_Adresse1)
        Me.hdrDetenteur.Panel.Controls.Add(Me.Txt_DET_Adresse2)
        Me.hdrDetenteur.Panel.Controls.Add(Me.Txt_DET_NomEleveur)
        Me.hdrDetenteur.Panel.Controls.Add(Me.Txt_DET_Ville)
        Me.hdrDetenteur.Panel.Controls.Add(Me.uChep_DET_NumChep)
        Me.hdrDetenteur.Panel.Controls.Add(Me.Txt_DET_CPostal)
        Me.hdrDetenteur.Size = New Global.System.Drawing.Size(495, 128)
        Me.hdrDetenteur.TabIndex = 1
        Me.hdrDetenteur.ValuesPrimary.Heading = "Détenteur"
        Me.hdrDetenteur.ValuesPrimary.Image = CType(resources.GetObject("hdrDetenteur.ValuesPrimary.Image"), Global.System.Drawing.Image)
        '
        'Btn_RechargeAdresse
        '
        Me.Btn_RechargeAdresse.Anchor = Global.System.Windows.Forms.AnchorStyles.Right
        Me.Btn_RechargeAdresse.Location = New Global.System.Drawing.Point(15, 56)
        Me.Btn_RechargeAdresse.Name = "Btn_RechargeAdresse"
        Me.Btn_RechargeAdresse.Size = New Global.System.Drawing.Size(83, 38)
        Me.Btn_RechargeAdresse.TabIndex = 6
        Me.Btn_RechargeAdresse.Values.Image = CType(resources.GetObject("Btn_RechargeAdresse.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_RechargeAdresse.Values.Text = "Recharger " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l'adresse"
        '
        'Txt_DET_Adresse1
        '
        Me.Txt_DET_Adresse1.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Txt_DET_Adresse1.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_DET_Adresse1.DataBindings.Add(New Binding("Text", Me.dBindBovin, "Adr1CheptelDetenteur", True))
        Me.Txt_DET_Adresse1.Location = New Global.System.Drawing.Point(112, 30)
        Me.Txt_DET_Adresse1.MaxLength = 60
        Me.Txt_DET_Adresse1.Name = "Txt_DET_Adresse1"
        Me.Txt_DET_Adresse1.Size = New Global.System.Drawing.Size(376, 20)
        Me.Txt_DET_Adresse1.TabIndex = 2
        '
        'Txt_DET_Adresse2
        '
        Me.Txt_DET_Adresse2.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Txt_DET_Adresse2.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_DET_Adresse2.DataBindings.Add(New Binding("Text", Me.dBindBovin, "Adr2CheptelDetenteur", True))
        Me.Txt_DET_Adresse2.Location = New Global.System.Drawing.Point(112, 53)
        Me.Txt_DET_Adresse2.MaxLength = 60
        Me.Txt_DET_Adresse2.Name = "Txt_DET_Adresse2"
        Me.Txt_DET_Adresse2.Size = New Global.System.Drawing.Size(376, 20)
        Me.Txt_DET_Adresse2.TabIndex = 3
        '
        'Txt_DET_NomEleveur
        '
        Me.Txt_DET_NomEleveur.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Txt_DET_NomEleveur.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_DET_NomEleveur.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NomCheptelDetenteur", True))
        Me.Txt_DET_NomEleveur.Location = New Global.System.Drawing.Point(112, 7)
        Me.Txt_DET_NomEleveur.MaxLength = 60
        Me.Txt_DET_NomEleveur.Name = "Txt_DET_NomEleveur"
        Me.Txt_DET_NomEleveur.Size = New Global.System.Drawing.Size(376, 20)
        Me.Txt_DET_NomEleveur.TabIndex = 1
        '
        'Txt_DET_Ville
        '
        Me.Txt_DET_Ville.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Txt_DET_Ville.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_DET_Ville.DataBindings.Add(New Binding("Text", Me.dBindBovin, "VilleCheptelDetenteur", True))
        Me.Txt_DET_Ville.Location = New Global.System.Drawing.Point(168, 76)
        Me.Txt_DET_Ville.MaxLength = 60
        Me.Txt_DET_Ville.Name = "Txt_DET_Ville"
        Me.Txt_DET_Ville.Size = New Global.System.Drawing.Size(321, 20)
        Me.Txt_DET_Ville.TabIndex = 5
        '
        'uChep_DET_NumChep
        '
        Me.uChep_DET_NumChep.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.OnlyCheptel
        Me.uChep_DET_NumChep.AutoLoadTiers = False
        Me.uChep_DET_NumChep.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.uChep_DET_NumChep.DataBindings.Add(New Binding("NumeroTiers", Me.dBindBovin, "NumeroTiersDetenteur", True))
        Me.uChep_DET_NumChep.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uChep_DET_NumChep.Location = New Global.System.Drawing.Point(3, 7)
        Me.uChep_DET_NumChep.MaxLength = 8
        Me.uChep_DET_NumChep.Name = "uChep_DET_NumChep"
        Me.uChep_DET_NumChep.NumeroTiers = CType(resources.GetObject("uChep_DET_NumChep.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
        Me.uChep_DET_NumChep.Size = New Global.System.Drawing.Size(103, 20)
        Me.uChep_DET_NumChep.TabIndex = 0
        '
        'Txt_DET_CPostal
        '
        Me.Txt_DET_CPostal.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_DET_CPostal.DataBindings.Add(New Binding("Text", Me.dBindBovin, "CodePostalCheptelDetenteur", True))
        Me.Txt_DET_CPostal.Location = New Global.System.Drawing.Point(112, 76)
        Me.Txt_DET_CPostal.MaxLength = 5
        Me.Txt_DET_CPostal.Name = "Txt_DET_CPostal"
        Me.Txt_DET_CPostal.Size = New Global.System.Drawing.Size(49, 20)
        Me.Txt_DET_CPostal.TabIndex = 4
        '
        'hdrIdentite
        '
        Me.hdrIdentite.Dock = DockStyle.Top
        Me.hdrIdentite.HeaderVisibleSecondary = False
        Me.hdrIdentite.Location = New Global.System.Drawing.Point(0, 0)
        Me.hdrIdentite.Name = "hdrIdentite"
        '
        'hdrIdentite.Panel
        '
        Me.hdrIdentite.Panel.Controls.Add(Me.btnMajIdentite)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtNumTravail)
        Me.hdrIdentite.Panel.Controls.Add(Me.cmbSexe_Sujet)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtAge_Sujet)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtRace_Mere)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtRace_Pere)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtRace_Sujet)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtNom_Mere)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtNom_Pere)
        Me.hdrIdentite.Panel.Controls.Add(Me.txtNom_Sujet)
        Me.hdrIdentite.Panel.Controls.Add(Me.ctlBovin_Mere)
        Me.hdrIdentite.Panel.Controls.Add(Me.ctlBovin_Pere)
        Me.hdrIdentite.Panel.Controls.Add(Me.ctlBovin_Sujet)
        Me.hdrIdentite.Panel.Controls.Add(Me.txt_ECB_NomGPM)
        Me.hdrIdentite.Panel.Controls.Add(Me.DtPick_ECB_DtNaiss)
        Me.hdrIdentite.Size = New Global.System.Drawing.Size(495, 155)
        Me.hdrIdentite.TabIndex = 0
        Me.hdrIdentite.ValuesPrimary.Description = "ID : {0}"
        Me.hdrIdentite.ValuesPrimary.Heading = "Identité du bovin - Généalogie"
        Me.hdrIdentite.ValuesPrimary.Image = CType(resources.GetObject("hdrIdentite.ValuesPrimary.Image"), Global.System.Drawing.Image)
        '
        'btnMajIdentite
        '
        Me.btnMajIdentite.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnMajIdentite.Location = New Global.System.Drawing.Point(402, 99)
        Me.btnMajIdentite.Name = "btnMajIdentite"
        Me.btnMajIdentite.Size = New Global.System.Drawing.Size(86, 26)
        Me.btnMajIdentite.TabIndex = 14
        Me.btnMajIdentite.Values.Image = CType(resources.GetObject("btnMajIdentite.Values.Image"), Global.System.Drawing.Image)
        Me.btnMajIdentite.Values.Text = "Actualiser"
        '
        'txtNumTravail
        '
        Me.txtNumTravail.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNumTravail.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtNumTravail.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NumeroTravail", True))
        Me.txtNumTravail.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumTravail.LabelText = "N° Travail"
        Me.txtNumTravail.Location = New Global.System.Drawing.Point(159, 5)
        Me.txtNumTravail.MaxLength = 4
        Me.txtNumTravail.Name = "txtNumTravail"
        Me.txtNumTravail.Size = New Global.System.Drawing.Size(129, 19)
        Me.txtNumTravail.TabIndex = 1
        Me.txtNumTravail.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNumTravail.TextBackColor = Nothing
        '
        'cmbSexe_Sujet
        '
        Me.cmbSexe_Sujet.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.cmbSexe_Sujet.DataBindings.Add(New Binding("SelectedValue", Me.dBindBovin, "Sexe", True))
        Me.cmbSexe_Sujet.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSexe_Sujet.Location = New Global.System.Drawing.Point(288, 5)
        Me.cmbSexe_Sujet.Name = "cmbSexe_Sujet"
        Me.cmbSexe_Sujet.Size = New Global.System.Drawing.Size(122, 18)
        Me.cmbSexe_Sujet.TabIndex = 2
        Me.cmbSexe_Sujet.Titre = "Sexe"
        '
        'txtAge_Sujet
        '
        Me.txtAge_Sujet.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtAge_Sujet.ContentBackColor = Nothing
        Me.txtAge_Sujet.DataBindings.Add(New Binding("Value", Me.dBindBovin, "AgeMois", True))
        Me.txtAge_Sujet.ErrorContentBackColor = Global.System.Drawing.Color.LightSalmon
        Me.txtAge_Sujet.ErrorTextColor = Global.System.Drawing.Color.Red
        Me.txtAge_Sujet.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAge_Sujet.LabelText = "Age (en mois)"
        Me.txtAge_Sujet.Location = New Global.System.Drawing.Point(5, 101)
        Me.txtAge_Sujet.Margin = New Global.System.Windows.Forms.Padding(0)
        Me.txtAge_Sujet.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtAge_Sujet.MaxLength = 3
        Me.txtAge_Sujet.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtAge_Sujet.Name = "txtAge_Sujet"
        Me.txtAge_Sujet.ReadOnly = True
        Me.txtAge_Sujet.Size = New Global.System.Drawing.Size(141, 20)
        Me.txtAge_Sujet.TabIndex = 12
        Me.txtAge_Sujet.TextColor = Nothing
        Me.txtAge_Sujet.TextEnabled = False
        Me.txtAge_Sujet.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtRace_Mere
        '
        Me.txtRace_Mere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtRace_Mere.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtRace_Mere.DataBindings.Add(New Binding("Text", Me.dBindBovin, "CodeRaceMere", True))
        Me.txtRace_Mere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRace_Mere.LabelText = "Race"
        Me.txtRace_Mere.Location = New Global.System.Drawing.Point(411, 77)
        Me.txtRace_Mere.MaxLength = 20
        Me.txtRace_Mere.Name = "txtRace_Mere"
        Me.txtRace_Mere.Size = New Global.System.Drawing.Size(77, 19)
        Me.txtRace_Mere.TabIndex = 11
        Me.txtRace_Mere.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRace_Mere.TextBackColor = Nothing
        '
        'txtRace_Pere
        '
        Me.txtRace_Pere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtRace_Pere.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtRace_Pere.DataBindings.Add(New Binding("Text", Me.dBindBovin, "CodeRacePere", True))
        Me.txtRace_Pere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRace_Pere.LabelText = "Race"
        Me.txtRace_Pere.Location = New Global.System.Drawing.Point(411, 52)
        Me.txtRace_Pere.MaxLength = 20
        Me.txtRace_Pere.Name = "txtRace_Pere"
        Me.txtRace_Pere.Size = New Global.System.Drawing.Size(77, 19)
        Me.txtRace_Pere.TabIndex = 8
        Me.txtRace_Pere.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRace_Pere.TextBackColor = Nothing
        '
        'txtRace_Sujet
        '
        Me.txtRace_Sujet.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtRace_Sujet.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtRace_Sujet.DataBindings.Add(New Binding("Text", Me.dBindBovin, "CodeRaceSujet", True))
        Me.txtRace_Sujet.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRace_Sujet.LabelText = "Race"
        Me.txtRace_Sujet.Location = New Global.System.Drawing.Point(411, 5)
        Me.txtRace_Sujet.MaxLength = 20
        Me.txtRace_Sujet.Name = "txtRace_Sujet"
        Me.txtRace_Sujet.Size = New Global.System.Drawing.Size(77, 19)
        Me.txtRace_Sujet.TabIndex = 3
        Me.txtRace_Sujet.TextAlign = Global.System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRace_Sujet.TextBackColor = Nothing
        '
        'txtNom_Mere
        '
        Me.txtNom_Mere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNom_Mere.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtNom_Mere.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NomMere", True))
        Me.txtNom_Mere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNom_Mere.LabelText = "Nom"
        Me.txtNom_Mere.Location = New Global.System.Drawing.Point(152, 77)
        Me.txtNom_Mere.MaxLength = 50
        Me.txtNom_Mere.Name = "txtNom_Mere"
        Me.txtNom_Mere.Size = New Global.System.Drawing.Size(258, 19)
        Me.txtNom_Mere.TabIndex = 10
        Me.txtNom_Mere.TextBackColor = Nothing
        '
        'txtNom_Pere
        '
        Me.txtNom_Pere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNom_Pere.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtNom_Pere.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NomPere", True))
        Me.txtNom_Pere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNom_Pere.LabelText = "Nom"
        Me.txtNom_Pere.Location = New Global.System.Drawing.Point(152, 52)
        Me.txtNom_Pere.MaxLength = 50
        Me.txtNom_Pere.Name = "txtNom_Pere"
        Me.txtNom_Pere.Size = New Global.System.Drawing.Size(258, 19)
        Me.txtNom_Pere.TabIndex = 7
        Me.txtNom_Pere.TextBackColor = Nothing
        '
        'txtNom_Sujet
        '
        Me.txtNom_Sujet.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txtNom_Sujet.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txtNom_Sujet.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NomBovin", True))
        Me.txtNom_Sujet.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNom_Sujet.LabelText = "Nom"
        Me.txtNom_Sujet.Location = New Global.System.Drawing.Point(152, 28)
        Me.txtNom_Sujet.MaxLength = 50
        Me.txtNom_Sujet.Name = "txtNom_Sujet"
        Me.txtNom_Sujet.Size = New Global.System.Drawing.Size(336, 19)
        Me.txtNom_Sujet.TabIndex = 5
        Me.txtNom_Sujet.TextBackColor = Nothing
        '
        'ctlBovin_Mere
        '
        Me.ctlBovin_Mere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.ctlBovin_Mere.Bovin = CType(resources.GetObject("ctlBovin_Mere.Bovin"), Global.Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)
        Me.ctlBovin_Mere.DataBindings.Add(New Binding("Bovin", Me.dBindBovin, "NumeroMere", True))
        Me.ctlBovin_Mere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlBovin_Mere.LabelText = "Mère"
        Me.ctlBovin_Mere.Location = New Global.System.Drawing.Point(5, 77)
        Me.ctlBovin_Mere.Name = "ctlBovin_Mere"
        Me.ctlBovin_Mere.Size = New Global.System.Drawing.Size(141, 18)
        Me.ctlBovin_Mere.TabIndex = 9
        '
        'ctlBovin_Pere
        '
        Me.ctlBovin_Pere.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.ctlBovin_Pere.Bovin = CType(resources.GetObject("ctlBovin_Pere.Bovin"), Global.Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)
        Me.ctlBovin_Pere.DataBindings.Add(New Binding("Bovin", Me.dBindBovin, "NumeroPere", True))
        Me.ctlBovin_Pere.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlBovin_Pere.LabelText = "Père"
        Me.ctlBovin_Pere.Location = New Global.System.Drawing.Point(5, 53)
        Me.ctlBovin_Pere.Name = "ctlBovin_Pere"
        Me.ctlBovin_Pere.Size = New Global.System.Drawing.Size(141, 18)
        Me.ctlBovin_Pere.TabIndex = 6
        '
        'ctlBovin_Sujet
        '
        Me.ctlBovin_Sujet.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.ctlBovin_Sujet.Bovin = CType(resources.GetObject("ctlBovin_Sujet.Bovin"), Global.Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)
        Me.ctlBovin_Sujet.DataBindings.Add(New Binding("Bovin", Me.dBindBovin, "NumeroBovin", True))
        Me.ctlBovin_Sujet.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlBovin_Sujet.LabelText = "N° IPG"
        Me.ctlBovin_Sujet.Location = New Global.System.Drawing.Point(5, 5)
        Me.ctlBovin_Sujet.Name = "ctlBovin_Sujet"
        Me.ctlBovin_Sujet.NumeroBovinEnabled = False
        Me.ctlBovin_Sujet.PaysBovinEnabled = False
        Me.ctlBovin_Sujet.Size = New Global.System.Drawing.Size(150, 18)
        Me.ctlBovin_Sujet.TabIndex = 0
        '
        'txt_ECB_NomGPM
        '
        Me.txt_ECB_NomGPM.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.txt_ECB_NomGPM.CharacterCasing = Global.System.Windows.Forms.CharacterCasing.Upper
        Me.txt_ECB_NomGPM.DataBindings.Add(New Binding("Text", Me.dBindBovin, "NomGrandPereMaternel", True))
        Me.txt_ECB_NomGPM.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ECB_NomGPM.LabelText = "Nom Grand-Père Maternel"
        Me.txt_ECB_NomGPM.Location = New Global.System.Drawing.Point(152, 101)
        Me.txt_ECB_NomGPM.MaxLength = 20
        Me.txt_ECB_NomGPM.Name = "txt_ECB_NomGPM"
        Me.txt_ECB_NomGPM.Size = New Global.System.Drawing.Size(231, 19)
        Me.txt_ECB_NomGPM.TabIndex = 13
        Me.txt_ECB_NomGPM.TextBackColor = Nothing
        '
        'DtPick_ECB_DtNaiss
        '
        Me.DtPick_ECB_DtNaiss.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.DtPick_ECB_DtNaiss.DataBindings.Add(New Binding("Value", Me.dBindBovin, "DateNaissance", True))
        Me.DtPick_ECB_DtNaiss.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_ECB_DtNaiss.LabelText = "Né(e) le"
        Me.DtPick_ECB_DtNaiss.Location = New Global.System.Drawing.Point(5, 29)
        Me.DtPick_ECB_DtNaiss.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_ECB_DtNaiss.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_ECB_DtNaiss.Name = "DtPick_ECB_DtNaiss"
        Me.DtPick_ECB_DtNaiss.Size = New Global.System.Drawing.Size(141, 18)
        Me.DtPick_ECB_DtNaiss.TabIndex = 4
        '
        'Btn_ModifierBovin
        '
        Me.Btn_ModifierBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_ModifierBovin.Enabled = False
        Me.Btn_ModifierBovin.Location = New Global.System.Drawing.Point(73, 589)
        Me.Btn_ModifierBovin.Name = "Btn_ModifierBovin"
        Me.Btn_ModifierBovin.Size = New Global.System.Drawing.Size(72, 26)
        Me.Btn_ModifierBovin.TabIndex = 5
        Me.Btn_ModifierBovin.Values.Image = CType(resources.GetObject("Btn_ModifierBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_ModifierBovin.Values.Text = "Modifier"
        '
        'Btn_SupprimerBovin
        '
        Me.Btn_SupprimerBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerBovin.Enabled = False
        Me.Btn_SupprimerBovin.Location = New Global.System.Drawing.Point(151, 589)
        Me.Btn_SupprimerBovin.Name = "Btn_SupprimerBovin"
        Me.Btn_SupprimerBovin.Size = New Global.System.Drawing.Size(86, 26)
        Me.Btn_SupprimerBovin.TabIndex = 6
        Me.Btn_SupprimerBovin.Values.Image = CType(resources.GetObject("Btn_SupprimerBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_SupprimerBovin.Values.Text = "Supprimer"
        '
        'Btn_AjouterBovin
        '
        Me.Btn_AjouterBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_AjouterBovin.Enabled = False
        Me.Btn_AjouterBovin.Location = New Global.System.Drawing.Point(3, 589)
        Me.Btn_AjouterBovin.Name = "Btn_AjouterBovin"
        Me.Btn_AjouterBovin.Size = New Global.System.Drawing.Size(64, 26)
        Me.Btn_AjouterBovin.TabIndex = 4
        Me.Btn_AjouterBovin.Values.Image = CType(resources.GetObject("Btn_AjouterBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_AjouterBovin.Values.Text = "Ajouter"
        '
        'Btn_EffacerBovin
        '
        Me.Btn_EffacerBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_EffacerBovin.Enabled = False
        Me.Btn_EffacerBovin.Location = New Global.System.Drawing.Point(535, 589)
        Me.Btn_EffacerBovin.Name = "Btn_EffacerBovin"
        Me.Btn_EffacerBovin.Size = New Global.System.Drawing.Size(64, 26)
        Me.Btn_EffacerBovin.TabIndex = 9
        Me.Btn_EffacerBovin.Values.Image = CType(resources.GetObject("Btn_EffacerBovin.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_EffacerBovin.Values.Text = "Effacer"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New Global.System.Drawing.Point(1042, 10)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New Global.System.Drawing.Size(65, 26)
        Me.Btn_Fermer.TabIndex = 4
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Global.System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'ctlAnnee
        '
        Me.ctlAnnee.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New Global.System.Drawing.Point(0, 13)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New Global.System.Drawing.Size(97, 18)
        Me.ctlAnnee.TabIndex = 0
        '
        'hdrListeBovins
        '
        Me.hdrListeBovins.Anchor = CType((((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Bottom) _
            Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.hdrListeBovins.HeaderVisibleSecondary = False
        Me.hdrListeBovins.Location = New Global.System.Drawing.Point(0, 42)
        Me.hdrListeBovins.Name = "hdrListeBovins"
        '
        'hdrListeBovins.Panel
        '
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_SavePanneauBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.multiSelBovins)
        Me.hdrListeBovins.Panel.Controls.Add(Me.btnActualiserListe)
        Me.hdrListeBovins.Panel.Controls.Add(Me.ctlBovin_LoadBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.btnAddBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.dGridBovins)
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_ModifierBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_AjouterBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_SupprimerBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_PrintPanneauBovin)
        Me.hdrListeBovins.Panel.Controls.Add(Me.Btn_EffacerBovin)
        Me.hdrListeBovins.Size = New Global.System.Drawing.Size(606, 645)
        Me.hdrListeBovins.TabIndex = 3
        Me.hdrListeBovins.ValuesPrimary.Description = "Nb : {0}"
        Me.hdrListeBovins.ValuesPrimary.Heading = "Liste des bovins"
        Me.hdrListeBovins.ValuesPrimary.Image = CType(resources.GetObject("hdrListeBovins.ValuesPrimary.Image"), Global.System.Drawing.Image)
        '
        'multiSelBovins
        '
        Me.multiSelBovins.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.multiSelBovins.Location = New Global.System.Drawing.Point(3, 555)
        Me.multiSelBovins.MaximumSize = New Global.System.Drawing.Size(50, 31)
        Me.multiSelBovins.MinimumSize = New Global.System.Drawing.Size(50, 31)
        Me.multiSelBovins.Name = "multiSelBovins"
        Me.multiSelBovins.Size = New Global.System.Drawing.Size(50, 31)
        Me.multiSelBovins.TabIndex = 3
        '
        'btnActualiserListe
        '
        Me.btnActualiserListe.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnActualiserListe.Location = New Global.System.Drawing.Point(329, 557)
        Me.btnActualiserListe.Name = "btnActualiserListe"
        Me.btnActualiserListe.Size = New Global.System.Drawing.Size(270, 26)
        Me.btnActualiserListe.TabIndex = 10
        Me.btnActualiserListe.Values.Image = CType(resources.GetObject("btnActualiserListe.Values.Image"), Global.System.Drawing.Image)
        Me.btnActualiserListe.Values.Text = "Actualiser les bovins sélectionnés (Cat. - Perf.)"
        '
        'ctlBovin_LoadBovin
        '
        Me.ctlBovin_LoadBovin.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Bottom Or Global.System.Windows.Forms.AnchorStyles.Left), Global.System.Windows.Forms.AnchorStyles)
        Me.ctlBovin_LoadBovin.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.KryptonPanel
        Me.ctlBovin_LoadBovin.Bovin = CType(resources.GetObject("ctlBovin_LoadBovin.Bovin"), Global.Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)
        Me.ctlBovin_LoadBovin.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlBovin_LoadBovin.LabelText = "Ajouter le bovin"
        Me.ctlBovin_LoadBovin.Location = New Global.System.Drawing.Point(61, 560)
        Me.ctlBovin_LoadBovin.Name = "ctlBovin_LoadBovin"
        Me.ctlBovin_LoadBovin.Size = New Global.System.Drawing.Size(197, 18)
        Me.ctlBovin_LoadBovin.TabIndex = 1
        '
        'Txt_Date_Manifestation
        '
        Me.Txt_Date_Manifestation.DataBindings.Add(New Binding("Value", Me.dBindEvenement, "DateManifestation", True))
        Me.Txt_Date_Manifestation.DateEnabled = False
        Me.Txt_Date_Manifestation.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Date_Manifestation.LabelText = "Date"
        Me.Txt_Date_Manifestation.Location = New Global.System.Drawing.Point(106, 13)
        Me.Txt_Date_Manifestation.MaxDate = New Global.System.DateTime(9998, 12, 31, 0, 0, 0, 0)
        Me.Txt_Date_Manifestation.MinDate = New Global.System.DateTime(1753, 1, 1, 0, 0, 0, 0)
        Me.Txt_Date_Manifestation.Name = "Txt_Date_Manifestation"
        Me.Txt_Date_Manifestation.Size = New Global.System.Drawing.Size(122, 18)
        Me.Txt_Date_Manifestation.TabIndex = 1
        '
        'dBindEvenement
        '
        Me.dBindEvenement.DataSource = GetType(Global.Lordaren.Elevage.Objets.ManifElevage.Evenement)
        '
        'cmbManifestation
        '
        Me.cmbManifestation.Anchor = CType(((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Left) _
            Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.cmbManifestation.Font = New Global.System.Drawing.Font("Arial", 8.25!, Global.System.Drawing.FontStyle.Regular, Global.System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbManifestation.Location = New Global.System.Drawing.Point(234, 13)
        Me.cmbManifestation.Name = "cmbManifestation"
        Me.cmbManifestation.Size = New Global.System.Drawing.Size(617, 18)
        Me.cmbManifestation.TabIndex = 2
        Me.cmbManifestation.Titre = "Manifestation"
        '
        'btnDernMajIC
        '
        Me.btnDernMajIC.Anchor = CType((Global.System.Windows.Forms.AnchorStyles.Top Or Global.System.Windows.Forms.AnchorStyles.Right), Global.System.Windows.Forms.AnchorStyles)
        Me.btnDernMajIC.Location = New Global.System.Drawing.Point(901, 10)
        Me.btnDernMajIC.Name = "btnDernMajIC"
        Me.btnDernMajIC.Size = New Global.System.Drawing.Size(135, 26)
        Me.btnDernMajIC.TabIndex = 8
        Me.btnDernMajIC.Values.Image = CType(resources.GetObject("btnDernMajIC.Values.Image"), Global.System.Drawing.Image)
        Me.btnDernMajIC.Values.Text = "Info. Màj Infocentre"
        '
        'GestBovinInscritManif
        '
        Me.AutoScaleDimensions = New Global.System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Global.System.Drawing.Size(1119, 712)
        Me.Controls.Add(Me.btnDernMajIC)
        Me.Controls.Add(Me.cmbManifestation)
        Me.Controls.Add(Me.Txt_Date_Manifestation)
        Me.Controls.Add(Me.hdrListeBovins)
        Me.Controls.Add(Me.ctlAnnee)
        Me.Controls.Add(Me.Pan_MajBovin)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Cursor = Global.System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), Global.System.Drawing.Icon)
        Me.Name = "GestBovinInscritManif"
        Me.ShowStatusStrip = True
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Concours - Gestion des animaux inscrits"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.Pan_MajBovin, 0)
        Me.Controls.SetChildIndex(Me.ctlAnnee, 0)
        Me.Controls.SetChildIndex(Me.hdrListeBovins, 0)
        Me.Controls.SetChildIndex(Me.Txt_Date_Manifestation, 0)
        Me.Controls.SetChildIndex(Me.cmbManifestation, 0)
        Me.Controls.SetChildIndex(Me.btnDernMajIC, 0)
        CType(Me.dGridBovins, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindListeBovin, ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_MajBovin.ResumeLayout(False)
        CType(Me.hdrAlertes.Panel, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrAlertes.Panel.ResumeLayout(False)
        CType(Me.hdrAlertes, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrAlertes.ResumeLayout(False)
        CType(Me.dGridAlertes, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindAlertes, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindBovin, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hdrPerformance.Panel, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrPerformance.Panel.ResumeLayout(False)
        CType(Me.hdrPerformance, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrPerformance.ResumeLayout(False)
        Me.grpPerfLaitieres.ResumeLayout(False)
        CType(Me.txtNbLaitMeilleurCtle, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_PerfLaitDtControle, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPerfTA, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPerfTB, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPerfLait, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPerfDureeLact, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPerfNumLact, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypePerfLaitiere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbRangLactActuelle, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCategorie, ComponentModel.ISupportInitialize).EndInit()
        Me.grpDivers.ResumeLayout(False)
        CType(Me.txtAgePremierVelage, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DernierVelage, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_PremierVelage, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DerniereIA, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hdrDetenteur.Panel, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrDetenteur.Panel.ResumeLayout(False)
        Me.hdrDetenteur.Panel.PerformLayout()
        CType(Me.hdrDetenteur, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrDetenteur.ResumeLayout(False)
        CType(Me.uChep_DET_NumChep, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hdrIdentite.Panel, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrIdentite.Panel.ResumeLayout(False)
        CType(Me.hdrIdentite, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrIdentite.ResumeLayout(False)
        CType(Me.txtNumTravail, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSexe_Sujet, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAge_Sujet, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRace_Mere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRace_Pere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRace_Sujet, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNom_Mere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNom_Pere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNom_Sujet, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlBovin_Mere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlBovin_Pere, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlBovin_Sujet, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txt_ECB_NomGPM, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_ECB_DtNaiss, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hdrListeBovins.Panel, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrListeBovins.Panel.ResumeLayout(False)
        CType(Me.hdrListeBovins, ComponentModel.ISupportInitialize).EndInit()
        Me.hdrListeBovins.ResumeLayout(False)
        CType(Me.multiSelBovins, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlBovin_LoadBovin, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Date_Manifestation, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindEvenement, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbManifestation, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
