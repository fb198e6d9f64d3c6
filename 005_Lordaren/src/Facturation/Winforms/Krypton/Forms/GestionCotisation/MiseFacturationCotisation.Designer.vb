Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class MiseFacturationCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiseFacturationCotisation))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_MettreFacturation = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.DtPick_MiseFact = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_Limite = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector()
        Me.panCategorieBovin = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.ckElevCPLV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckElevCPV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckElevCPL = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ckElevHCP = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.dGridCotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colNumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CommuneDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBindCotisations = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.MultiSelectCotisations = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panCategorieBovin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panCategorieBovin.SuspendLayout()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.MultiSelectCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Rechercher.Location = New System.Drawing.Point(635, 55)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(102, 26)
        Me.Btn_Rechercher.TabIndex = 8
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(635, 26)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(102, 26)
        Me.Btn_Fermer.TabIndex = 7
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_MettreFacturation
        '
        Me.Btn_MettreFacturation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_MettreFacturation.Location = New System.Drawing.Point(593, 31)
        Me.Btn_MettreFacturation.Name = "Btn_MettreFacturation"
        Me.Btn_MettreFacturation.Size = New System.Drawing.Size(144, 24)
        Me.Btn_MettreFacturation.TabIndex = 4
        Me.Btn_MettreFacturation.Values.Image = CType(resources.GetObject("Btn_MettreFacturation.Values.Image"), System.Drawing.Image)
        Me.Btn_MettreFacturation.Values.Text = "Mettre en facturation"
        '
        'DtPick_MiseFact
        '
        Me.DtPick_MiseFact.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.DtPick_MiseFact.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_MiseFact.LabelText = "Mise en facturation le"
        Me.DtPick_MiseFact.Location = New System.Drawing.Point(70, 35)
        Me.DtPick_MiseFact.Name = "DtPick_MiseFact"
        Me.DtPick_MiseFact.Size = New System.Drawing.Size(215, 18)
        Me.DtPick_MiseFact.TabIndex = 2
        '
        'DtPick_Limite
        '
        Me.DtPick_Limite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.DtPick_Limite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_Limite.LabelText = "Date limite de paiement"
        Me.DtPick_Limite.Location = New System.Drawing.Point(300, 35)
        Me.DtPick_Limite.Name = "DtPick_Limite"
        Me.DtPick_Limite.Size = New System.Drawing.Size(225, 18)
        Me.DtPick_Limite.TabIndex = 3
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(5, 6)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlDepartement)
        Me.KryptonGroup1.Panel.Controls.Add(Me.panCategorieBovin)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Size = New System.Drawing.Size(747, 94)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
            Or System.Windows.Forms.Border3DSide.Right) _
            Or System.Windows.Forms.Border3DSide.Bottom), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'cmbEspece
        '
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(262, 29)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(118, 18)
        Me.cmbEspece.TabIndex = 3
        Me.cmbEspece.Titre = "Espèce"
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(386, 29)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(243, 18)
        Me.cmbTypeCotisation.TabIndex = 4
        Me.cmbTypeCotisation.Titre = "Type"
        '
        'ctlDepartement
        '
        Me.ctlDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDepartement.Location = New System.Drawing.Point(386, 58)
        Me.ctlDepartement.Name = "ctlDepartement"
        Me.ctlDepartement.Size = New System.Drawing.Size(147, 18)
        Me.ctlDepartement.TabIndex = 6
        Me.ctlDepartement.Titre = "Dept."
        '
        'panCategorieBovin
        '
        Me.panCategorieBovin.Controls.Add(Me.ckElevCPLV)
        Me.panCategorieBovin.Controls.Add(Me.ckElevCPV)
        Me.panCategorieBovin.Controls.Add(Me.ckElevCPL)
        Me.panCategorieBovin.Controls.Add(Me.KryptonLabel4)
        Me.panCategorieBovin.Controls.Add(Me.ckElevHCP)
        Me.panCategorieBovin.Location = New System.Drawing.Point(5, 58)
        Me.panCategorieBovin.Name = "panCategorieBovin"
        Me.panCategorieBovin.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.ControlClient
        Me.panCategorieBovin.Size = New System.Drawing.Size(375, 21)
        Me.panCategorieBovin.TabIndex = 5
        '
        'ckElevCPLV
        '
        Me.ckElevCPLV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckElevCPLV.Checked = True
        Me.ckElevCPLV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPLV.Location = New System.Drawing.Point(317, 3)
        Me.ckElevCPLV.Name = "ckElevCPLV"
        Me.ckElevCPLV.Size = New System.Drawing.Size(53, 16)
        Me.ckElevCPLV.TabIndex = 4
        Me.ckElevCPLV.Values.Text = "CPLV"
        '
        'ckElevCPV
        '
        Me.ckElevCPV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckElevCPV.Checked = True
        Me.ckElevCPV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPV.Location = New System.Drawing.Point(264, 3)
        Me.ckElevCPV.Name = "ckElevCPV"
        Me.ckElevCPV.Size = New System.Drawing.Size(46, 16)
        Me.ckElevCPV.TabIndex = 3
        Me.ckElevCPV.Values.Text = "CPV"
        '
        'ckElevCPL
        '
        Me.ckElevCPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckElevCPL.Checked = True
        Me.ckElevCPL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPL.Location = New System.Drawing.Point(213, 3)
        Me.ckElevCPL.Name = "ckElevCPL"
        Me.ckElevCPL.Size = New System.Drawing.Size(45, 16)
        Me.ckElevCPL.TabIndex = 2
        Me.ckElevCPL.Values.Text = "CPL"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(4, 3)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(132, 16)
        Me.KryptonLabel4.TabIndex = 0
        Me.KryptonLabel4.Values.Text = "Catégorie à rechercher :"
        '
        'ckElevHCP
        '
        Me.ckElevHCP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckElevHCP.Checked = True
        Me.ckElevHCP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevHCP.Location = New System.Drawing.Point(160, 3)
        Me.ckElevHCP.Name = "ckElevHCP"
        Me.ckElevHCP.Size = New System.Drawing.Size(47, 16)
        Me.ckElevHCP.TabIndex = 1
        Me.ckElevHCP.Values.Text = "HCP"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(5, 29)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(147, 18)
        Me.ctlOrganisme.TabIndex = 1
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(158, 29)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(97, 18)
        Me.ctlAnnee.TabIndex = 2
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres généraux"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 106)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGridCotisations)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Size = New System.Drawing.Size(747, 324)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
            Or System.Windows.Forms.Border3DSide.Right) _
            Or System.Windows.Forms.Border3DSide.Bottom), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'dGridCotisations
        '
        Me.dGridCotisations.AllowUserToAddRows = False
        Me.dGridCotisations.AllowUserToDeleteRows = False
        Me.dGridCotisations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGridCotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGridCotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGridCotisations.AutoGenerateColumns = False
        Me.dGridCotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_Selected, Me.colNumTiers, Me.colLibNumOrdre, Me.NomDataGridViewTextBoxColumn, Me.CommuneDataGridViewTextBoxColumn, Me.TotalTTC})
        Me.dGridCotisations.DataSource = Me.dBindCotisations
        Me.dGridCotisations.DisableContextMenu = False
        Me.dGridCotisations.DisableTopLeftMenu = False
        Me.dGridCotisations.Location = New System.Drawing.Point(3, 33)
        Me.dGridCotisations.Name = "dGridCotisations"
        Me.dGridCotisations.RowHeadersWidth = 20
        Me.dGridCotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGridCotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridCotisations.Size = New System.Drawing.Size(735, 282)
        Me.dGridCotisations.TabIndex = 1
        '
        'col_Selected
        '
        Me.col_Selected.DataPropertyName = "Selected"
        Me.col_Selected.FillWeight = 20.0!
        Me.col_Selected.Frozen = True
        Me.col_Selected.HeaderText = "*"
        Me.col_Selected.Name = "col_Selected"
        Me.col_Selected.Width = 20
        '
        'colNumTiers
        '
        Me.colNumTiers.DataPropertyName = "IdentifiantTiers"
        Me.colNumTiers.FillWeight = 80.0!
        Me.colNumTiers.Frozen = True
        Me.colNumTiers.HeaderText = "N° Tiers"
        Me.colNumTiers.Name = "colNumTiers"
        Me.colNumTiers.ReadOnly = True
        Me.colNumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colNumTiers.Width = 80
        '
        'colLibNumOrdre
        '
        Me.colLibNumOrdre.DataPropertyName = "FactureLibelleNumeroOrdre"
        Me.colLibNumOrdre.FillWeight = 70.0!
        Me.colLibNumOrdre.Frozen = True
        Me.colLibNumOrdre.HeaderText = "N° ordre"
        Me.colLibNumOrdre.Name = "colLibNumOrdre"
        Me.colLibNumOrdre.ReadOnly = True
        Me.colLibNumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colLibNumOrdre.ToolTipText = "N° d'ordre de la facture"
        Me.colLibNumOrdre.Width = 70
        '
        'NomDataGridViewTextBoxColumn
        '
        Me.NomDataGridViewTextBoxColumn.DataPropertyName = "FactureDestinataire1"
        Me.NomDataGridViewTextBoxColumn.FillWeight = 200.0!
        Me.NomDataGridViewTextBoxColumn.Frozen = True
        Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
        Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
        Me.NomDataGridViewTextBoxColumn.ReadOnly = True
        Me.NomDataGridViewTextBoxColumn.Width = 200
        '
        'CommuneDataGridViewTextBoxColumn
        '
        Me.CommuneDataGridViewTextBoxColumn.DataPropertyName = "FactureCommune"
        Me.CommuneDataGridViewTextBoxColumn.FillWeight = 150.0!
        Me.CommuneDataGridViewTextBoxColumn.Frozen = True
        Me.CommuneDataGridViewTextBoxColumn.HeaderText = "Commune"
        Me.CommuneDataGridViewTextBoxColumn.Name = "CommuneDataGridViewTextBoxColumn"
        Me.CommuneDataGridViewTextBoxColumn.ReadOnly = True
        Me.CommuneDataGridViewTextBoxColumn.Width = 150
        '
        'TotalTTC
        '
        Me.TotalTTC.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle2.Format = "C2"
        Me.TotalTTC.DefaultCellStyle = DataGridViewCellStyle2
        Me.TotalTTC.FillWeight = 80.0!
        Me.TotalTTC.Frozen = True
        Me.TotalTTC.HeaderText = "Total TTC"
        Me.TotalTTC.Name = "TotalTTC"
        Me.TotalTTC.ReadOnly = True
        Me.TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TotalTTC.Width = 80
        '
        'dBindCotisations
        '
        Me.dBindCotisations.AllowNew = False
        Me.dBindCotisations.DataSource = GetType(Lordaren.Facturation.Objets.Cotisation)
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(176, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Liste des cotisations"
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup3.Location = New System.Drawing.Point(5, 436)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.MultiSelectCotisations)
        Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup3.Panel.Controls.Add(Me.DtPick_MiseFact)
        Me.KryptonGroup3.Panel.Controls.Add(Me.DtPick_Limite)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_MettreFacturation)
        Me.KryptonGroup3.Size = New System.Drawing.Size(747, 74)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
            Or System.Windows.Forms.Border3DSide.Right) _
            Or System.Windows.Forms.Border3DSide.Bottom), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 2
        '
        'MultiSelectCotisations
        '
        Me.MultiSelectCotisations.Location = New System.Drawing.Point(3, 31)
        Me.MultiSelectCotisations.MaximumSize = New System.Drawing.Size(50, 25)
        Me.MultiSelectCotisations.MinimumSize = New System.Drawing.Size(50, 25)
        Me.MultiSelectCotisations.Name = "MultiSelectCotisations"
        Me.MultiSelectCotisations.Size = New System.Drawing.Size(50, 25)
        Me.MultiSelectCotisations.TabIndex = 1
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(282, 24)
        Me.KryptonLabel3.TabIndex = 0
        Me.KryptonLabel3.Values.Text = "Paramètres de mise en facturation"
        '
        'MiseFacturationCotisation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 535)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(766, 569)
        Me.Name = "MiseFacturationCotisation"
        Me.ShowInTaskbar = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturation - Mise en facturation des cotisations"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panCategorieBovin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panCategorieBovin.ResumeLayout(False)
        Me.panCategorieBovin.PerformLayout()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        Me.KryptonGroup3.Panel.PerformLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.MultiSelectCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindCotisations As System.Windows.Forms.BindingSource
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_MettreFacturation As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents DtPick_MiseFact As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_Limite As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents dGridCotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents MultiSelectCotisations As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents panCategorieBovin As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents ckElevCPLV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents ckElevCPV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents ckElevCPL As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ckElevHCP As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents ctlDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents colNumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colLibNumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NomDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents CommuneDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
