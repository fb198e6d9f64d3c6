Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ExtractCotisation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtractCotisation))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.Lbl_CatElev = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Ck_ElevCPLV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Ck_ElevCPV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Ck_ElevCPL = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Ck_ElevHCP = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Lbl_MaxElev2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnExtract = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSupprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.SelectedDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LibelleTypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEspeceRegroupement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CommuneDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FactureAnnule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dBindCotisations = New System.Windows.Forms.BindingSource(Me.components)
        Me.hgrCotisations = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtLibelleZone = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panCategorieBovin = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.MultiSelectCheptels = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ckAllowDoublon = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.btnExtractCheptel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlSaisieCheptel = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.lbl_Ou = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmbDepartement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtNumMaxEleveur = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnVisualiser = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hgrCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hgrCotisations.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.hgrCotisations.Panel.SuspendLayout()
        Me.hgrCotisations.SuspendLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.txtLibelleZone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panCategorieBovin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panCategorieBovin.SuspendLayout()
        CType(Me.MultiSelectCheptels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.ctlSaisieCheptel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumMaxEleveur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(160, 32)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(96, 18)
        Me.ctlAnnee.TabIndex = 2
        '
        'Lbl_CatElev
        '
        Me.Lbl_CatElev.Location = New System.Drawing.Point(4, 3)
        Me.Lbl_CatElev.Name = "Lbl_CatElev"
        Me.Lbl_CatElev.Size = New System.Drawing.Size(66, 16)
        Me.Lbl_CatElev.TabIndex = 0
        Me.Lbl_CatElev.Values.Text = "Catégorie :"
        '
        'Ck_ElevCPLV
        '
        Me.Ck_ElevCPLV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_ElevCPLV.Checked = True
        Me.Ck_ElevCPLV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Ck_ElevCPLV.Location = New System.Drawing.Point(233, 3)
        Me.Ck_ElevCPLV.Name = "Ck_ElevCPLV"
        Me.Ck_ElevCPLV.Size = New System.Drawing.Size(53, 16)
        Me.Ck_ElevCPLV.TabIndex = 4
        Me.Ck_ElevCPLV.Values.Text = "CPLV"
        '
        'Ck_ElevCPV
        '
        Me.Ck_ElevCPV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_ElevCPV.Checked = True
        Me.Ck_ElevCPV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Ck_ElevCPV.Location = New System.Drawing.Point(180, 3)
        Me.Ck_ElevCPV.Name = "Ck_ElevCPV"
        Me.Ck_ElevCPV.Size = New System.Drawing.Size(46, 16)
        Me.Ck_ElevCPV.TabIndex = 3
        Me.Ck_ElevCPV.Values.Text = "CPV"
        '
        'Ck_ElevCPL
        '
        Me.Ck_ElevCPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_ElevCPL.Checked = True
        Me.Ck_ElevCPL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Ck_ElevCPL.Location = New System.Drawing.Point(129, 3)
        Me.Ck_ElevCPL.Name = "Ck_ElevCPL"
        Me.Ck_ElevCPL.Size = New System.Drawing.Size(45, 16)
        Me.Ck_ElevCPL.TabIndex = 2
        Me.Ck_ElevCPL.Values.Text = "CPL"
        '
        'Ck_ElevHCP
        '
        Me.Ck_ElevHCP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_ElevHCP.Checked = True
        Me.Ck_ElevHCP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Ck_ElevHCP.Location = New System.Drawing.Point(76, 3)
        Me.Ck_ElevHCP.Name = "Ck_ElevHCP"
        Me.Ck_ElevHCP.Size = New System.Drawing.Size(47, 16)
        Me.Ck_ElevHCP.TabIndex = 1
        Me.Ck_ElevHCP.Values.Text = "HCP"
        '
        'Lbl_MaxElev2
        '
        Me.Lbl_MaxElev2.Location = New System.Drawing.Point(178, 35)
        Me.Lbl_MaxElev2.Name = "Lbl_MaxElev2"
        Me.Lbl_MaxElev2.Size = New System.Drawing.Size(53, 16)
        Me.Lbl_MaxElev2.TabIndex = 3
        Me.Lbl_MaxElev2.Values.Text = "éleveurs"
        '
        'btnExtract
        '
        Me.btnExtract.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExtract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExtract.Location = New System.Drawing.Point(589, 30)
        Me.btnExtract.Name = "btnExtract"
        Me.btnExtract.Size = New System.Drawing.Size(204, 27)
        Me.btnExtract.TabIndex = 5
        Me.btnExtract.Values.Image = CType(resources.GetObject("btnExtract.Values.Image"), System.Drawing.Image)
        Me.btnExtract.Values.Text = "EXTRAIRE LES COTISATIONS      "
        '
        'btnSupprimer
        '
        Me.btnSupprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSupprimer.Enabled = False
        Me.btnSupprimer.Location = New System.Drawing.Point(516, 474)
        Me.btnSupprimer.Name = "btnSupprimer"
        Me.btnSupprimer.Size = New System.Drawing.Size(252, 29)
        Me.btnSupprimer.TabIndex = 5
        Me.btnSupprimer.Values.Image = CType(resources.GetObject("btnSupprimer.Values.Image"), System.Drawing.Image)
        Me.btnSupprimer.Values.Text = "Supprimer les cotisations sélectionnées"
        '
        'btnFermer
        '
        Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFermer.Location = New System.Drawing.Point(774, 474)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(70, 29)
        Me.btnFermer.TabIndex = 6
        Me.btnFermer.Values.Image = CType(resources.GetObject("btnFermer.Values.Image"), System.Drawing.Image)
        Me.btnFermer.Values.Text = "Fermer"
        '
        'dGrid_Cotisations
        '
        Me.dGrid_Cotisations.AllowUserToAddRows = False
        Me.dGrid_Cotisations.AllowUserToDeleteRows = False
        Me.dGrid_Cotisations.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Cotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dGrid_Cotisations.AutoGenerateColumns = False
        Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectedDataGridViewCheckBoxColumn, Me.LibelleTypeFacture, Me.colEspeceRegroupement, Me.NumTiers, Me.NomDataGridViewTextBoxColumn, Me.CommuneDataGridViewTextBoxColumn, Me.TotalTTC, Me.FactureAnnule})
        Me.dGrid_Cotisations.DataSource = Me.dBindCotisations
        Me.dGrid_Cotisations.DisableContextMenu = False
        Me.dGrid_Cotisations.DisableTopLeftMenu = False
        Me.dGrid_Cotisations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dGrid_Cotisations.HideOuterBorders = True
        Me.dGrid_Cotisations.Location = New System.Drawing.Point(0, 0)
        Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
        Me.dGrid_Cotisations.RowHeadersWidth = 20
        Me.dGrid_Cotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Cotisations.Size = New System.Drawing.Size(834, 227)
        Me.dGrid_Cotisations.TabIndex = 0
        '
        'SelectedDataGridViewCheckBoxColumn
        '
        Me.SelectedDataGridViewCheckBoxColumn.DataPropertyName = "Selected"
        Me.SelectedDataGridViewCheckBoxColumn.Frozen = True
        Me.SelectedDataGridViewCheckBoxColumn.HeaderText = "*"
        Me.SelectedDataGridViewCheckBoxColumn.Name = "SelectedDataGridViewCheckBoxColumn"
        Me.SelectedDataGridViewCheckBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SelectedDataGridViewCheckBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SelectedDataGridViewCheckBoxColumn.Width = 20
        '
        'LibelleTypeFacture
        '
        Me.LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
        Me.LibelleTypeFacture.Frozen = True
        Me.LibelleTypeFacture.HeaderText = "Type"
        Me.LibelleTypeFacture.Name = "LibelleTypeFacture"
        Me.LibelleTypeFacture.ReadOnly = True
        Me.LibelleTypeFacture.Width = 60
        '
        'colEspeceRegroupement
        '
        Me.colEspeceRegroupement.DataPropertyName = "EspeceRegroupement"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colEspeceRegroupement.DefaultCellStyle = DataGridViewCellStyle8
        Me.colEspeceRegroupement.Frozen = True
        Me.colEspeceRegroupement.HeaderText = "Esp. reg."
        Me.colEspeceRegroupement.Name = "colEspeceRegroupement"
        Me.colEspeceRegroupement.ReadOnly = True
        Me.colEspeceRegroupement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEspeceRegroupement.ToolTipText = "Espèce de regroupement"
        Me.colEspeceRegroupement.Width = 70
        '
        'NumTiers
        '
        Me.NumTiers.DataPropertyName = "IdentifiantTiers"
        Me.NumTiers.FillWeight = 80.0!
        Me.NumTiers.HeaderText = "N° Tiers"
        Me.NumTiers.Name = "NumTiers"
        Me.NumTiers.ReadOnly = True
        Me.NumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NumTiers.Width = 80
        '
        'NomDataGridViewTextBoxColumn
        '
        Me.NomDataGridViewTextBoxColumn.DataPropertyName = "FactureDestinataire1"
        Me.NomDataGridViewTextBoxColumn.FillWeight = 230.0!
        Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
        Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
        Me.NomDataGridViewTextBoxColumn.ReadOnly = True
        Me.NomDataGridViewTextBoxColumn.Width = 230
        '
        'CommuneDataGridViewTextBoxColumn
        '
        Me.CommuneDataGridViewTextBoxColumn.DataPropertyName = "FactureCommune"
        Me.CommuneDataGridViewTextBoxColumn.FillWeight = 180.0!
        Me.CommuneDataGridViewTextBoxColumn.HeaderText = "Commune"
        Me.CommuneDataGridViewTextBoxColumn.Name = "CommuneDataGridViewTextBoxColumn"
        Me.CommuneDataGridViewTextBoxColumn.ReadOnly = True
        Me.CommuneDataGridViewTextBoxColumn.Width = 180
        '
        'TotalTTC
        '
        Me.TotalTTC.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C2"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.TotalTTC.DefaultCellStyle = DataGridViewCellStyle9
        Me.TotalTTC.FillWeight = 80.0!
        Me.TotalTTC.HeaderText = "Total"
        Me.TotalTTC.Name = "TotalTTC"
        Me.TotalTTC.ReadOnly = True
        Me.TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TotalTTC.Width = 80
        '
        'FactureAnnule
        '
        Me.FactureAnnule.DataPropertyName = "FactureAnnule"
        Me.FactureAnnule.HeaderText = "Annulé"
        Me.FactureAnnule.Name = "FactureAnnule"
        Me.FactureAnnule.ReadOnly = True
        Me.FactureAnnule.Width = 60
        '
        'dBindCotisations
        '
        Me.dBindCotisations.DataSource = GetType(Lordaren.Facturation.Objets.Cotisation)
        '
        'hgrCotisations
        '
        Me.hgrCotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hgrCotisations.HeaderVisibleSecondary = False
        Me.hgrCotisations.Location = New System.Drawing.Point(9, 214)
        Me.hgrCotisations.Name = "hgrCotisations"
        '
        'hgrCotisations.Panel
        '
        Me.hgrCotisations.Panel.Controls.Add(Me.dGrid_Cotisations)
        Me.hgrCotisations.Size = New System.Drawing.Size(836, 254)
        Me.hgrCotisations.TabIndex = 2
        Me.hgrCotisations.ValuesPrimary.Description = "Nb : {0}"
        Me.hgrCotisations.ValuesPrimary.Heading = "Liste des cotisations"
        Me.hgrCotisations.ValuesPrimary.Image = CType(resources.GetObject("hgrCotisations.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(9, 7)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtLibelleZone)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Size = New System.Drawing.Size(836, 66)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'txtLibelleZone
        '
        Me.txtLibelleZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLibelleZone.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtLibelleZone.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibelleZone.LabelText = "Zone"
        Me.txtLibelleZone.Location = New System.Drawing.Point(682, 31)
        Me.txtLibelleZone.MaxLength = 32767
        Me.txtLibelleZone.Name = "txtLibelleZone"
        Me.txtLibelleZone.Size = New System.Drawing.Size(141, 19)
        Me.txtLibelleZone.TabIndex = 11
        Me.txtLibelleZone.TextBackColor = System.Drawing.Color.Empty
        Me.txtLibelleZone.TextEnabled = False
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(446, 31)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(230, 18)
        Me.cmbTypeCotisation.TabIndex = 10
        Me.cmbTypeCotisation.Titre = "Type"
        '
        'cmbEspece
        '
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(262, 31)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(178, 18)
        Me.cmbEspece.TabIndex = 9
        Me.cmbEspece.Titre = "Espèce"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(3, 32)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(150, 21)
        Me.ctlOrganisme.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(214, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Sélection de la cotisation"
        '
        'panCategorieBovin
        '
        Me.panCategorieBovin.Controls.Add(Me.Ck_ElevCPLV)
        Me.panCategorieBovin.Controls.Add(Me.Ck_ElevCPV)
        Me.panCategorieBovin.Controls.Add(Me.Ck_ElevCPL)
        Me.panCategorieBovin.Controls.Add(Me.Lbl_CatElev)
        Me.panCategorieBovin.Controls.Add(Me.Ck_ElevHCP)
        Me.panCategorieBovin.Location = New System.Drawing.Point(237, 33)
        Me.panCategorieBovin.Name = "panCategorieBovin"
        Me.panCategorieBovin.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.ControlClient
        Me.panCategorieBovin.Size = New System.Drawing.Size(291, 21)
        Me.panCategorieBovin.TabIndex = 4
        '
        'MultiSelectCheptels
        '
        Me.MultiSelectCheptels.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiSelectCheptels.Location = New System.Drawing.Point(9, 476)
        Me.MultiSelectCheptels.MaximumSize = New System.Drawing.Size(50, 27)
        Me.MultiSelectCheptels.MinimumSize = New System.Drawing.Size(50, 27)
        Me.MultiSelectCheptels.Name = "MultiSelectCheptels"
        Me.MultiSelectCheptels.Size = New System.Drawing.Size(50, 27)
        Me.MultiSelectCheptels.TabIndex = 3
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(9, 79)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.ckAllowDoublon)
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnExtractCheptel)
        Me.KryptonGroup2.Panel.Controls.Add(Me.ctlSaisieCheptel)
        Me.KryptonGroup2.Panel.Controls.Add(Me.lbl_Ou)
        Me.KryptonGroup2.Panel.Controls.Add(Me.cmbDepartement)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtNumMaxEleveur)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Lbl_MaxElev2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.panCategorieBovin)
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnExtract)
        Me.KryptonGroup2.Size = New System.Drawing.Size(835, 129)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'ckAllowDoublon
        '
        Me.ckAllowDoublon.Location = New System.Drawing.Point(299, 91)
        Me.ckAllowDoublon.Name = "ckAllowDoublon"
        Me.ckAllowDoublon.Size = New System.Drawing.Size(345, 16)
        Me.ckAllowDoublon.TabIndex = 9
        Me.ckAllowDoublon.Values.Text = "Autoriser d'extraire un cheptel déjà présent dans cette cotisation"
        '
        'btnExtractCheptel
        '
        Me.btnExtractCheptel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExtractCheptel.Location = New System.Drawing.Point(131, 86)
        Me.btnExtractCheptel.Name = "btnExtractCheptel"
        Me.btnExtractCheptel.Size = New System.Drawing.Size(162, 27)
        Me.btnExtractCheptel.TabIndex = 8
        Me.btnExtractCheptel.Values.Image = CType(resources.GetObject("btnExtractCheptel.Values.Image"), System.Drawing.Image)
        Me.btnExtractCheptel.Values.Text = "EXTRAIRE LE CHEPTEL"
        '
        'ctlSaisieCheptel
        '
        Me.ctlSaisieCheptel.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.Cheptel
        Me.ctlSaisieCheptel.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlSaisieCheptel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSaisieCheptel.Location = New System.Drawing.Point(5, 91)
        Me.ctlSaisieCheptel.MaxLength = 8
        Me.ctlSaisieCheptel.Name = "ctlSaisieCheptel"
        Me.ctlSaisieCheptel.NumeroTiers = CType(resources.GetObject("ctlSaisieCheptel.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
        Me.ctlSaisieCheptel.Size = New System.Drawing.Size(120, 20)
        Me.ctlSaisieCheptel.TabIndex = 7
        '
        'lbl_Ou
        '
        Me.lbl_Ou.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lbl_Ou.Location = New System.Drawing.Point(223, 61)
        Me.lbl_Ou.Name = "lbl_Ou"
        Me.lbl_Ou.Size = New System.Drawing.Size(39, 24)
        Me.lbl_Ou.TabIndex = 6
        Me.lbl_Ou.Values.Text = "OU"
        '
        'cmbDepartement
        '
        Me.cmbDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDepartement.Location = New System.Drawing.Point(237, 6)
        Me.cmbDepartement.Name = "cmbDepartement"
        Me.cmbDepartement.Size = New System.Drawing.Size(159, 18)
        Me.cmbDepartement.TabIndex = 1
        Me.cmbDepartement.Titre = "Département"
        '
        'txtNumMaxEleveur
        '
        Me.txtNumMaxEleveur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtNumMaxEleveur.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNumMaxEleveur.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNumMaxEleveur.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNumMaxEleveur.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumMaxEleveur.LabelText = "Extraire au maximum"
        Me.txtNumMaxEleveur.Location = New System.Drawing.Point(5, 35)
        Me.txtNumMaxEleveur.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumMaxEleveur.MaximumDecimales = 0
        Me.txtNumMaxEleveur.MaximumValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtNumMaxEleveur.MaxLength = 4
        Me.txtNumMaxEleveur.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNumMaxEleveur.Name = "txtNumMaxEleveur"
        Me.txtNumMaxEleveur.Size = New System.Drawing.Size(167, 20)
        Me.txtNumMaxEleveur.TabIndex = 2
        Me.txtNumMaxEleveur.TextColor = System.Drawing.Color.Empty
        Me.txtNumMaxEleveur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(5, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(204, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Paramètres d'extraction"
        '
        'btnVisualiser
        '
        Me.btnVisualiser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVisualiser.Enabled = False
        Me.btnVisualiser.Location = New System.Drawing.Point(279, 474)
        Me.btnVisualiser.Name = "btnVisualiser"
        Me.btnVisualiser.Size = New System.Drawing.Size(231, 29)
        Me.btnVisualiser.TabIndex = 4
        Me.btnVisualiser.Values.Image = CType(resources.GetObject("btnVisualiser.Values.Image"), System.Drawing.Image)
        Me.btnVisualiser.Values.Text = "Visualiser la cotisation sélectionnée"
        '
        'ExtractCotisation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(847, 535)
        Me.Controls.Add(Me.btnVisualiser)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.MultiSelectCheptels)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Controls.Add(Me.hgrCotisations)
        Me.Controls.Add(Me.btnFermer)
        Me.Controls.Add(Me.btnSupprimer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(766, 569)
        Me.Name = "ExtractCotisation"
        Me.ShowInTaskbar = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cotisation Annuelle - Extraction "
        Me.Controls.SetChildIndex(Me.btnSupprimer, 0)
        Me.Controls.SetChildIndex(Me.btnFermer, 0)
        Me.Controls.SetChildIndex(Me.hgrCotisations, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.MultiSelectCheptels, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.btnVisualiser, 0)
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hgrCotisations.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hgrCotisations.Panel.ResumeLayout(False)
        CType(Me.hgrCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hgrCotisations.ResumeLayout(False)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.txtLibelleZone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panCategorieBovin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panCategorieBovin.ResumeLayout(False)
        Me.panCategorieBovin.PerformLayout()
        CType(Me.MultiSelectCheptels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.ctlSaisieCheptel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumMaxEleveur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Lbl_MaxElev2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_CatElev As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Ck_ElevCPLV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Ck_ElevCPV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Ck_ElevCPL As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Ck_ElevHCP As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents btnExtract As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnSupprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindCotisations As System.Windows.Forms.BindingSource
    Private WithEvents DtEditLivreBovinDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NbBovinsDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents hgrCotisations As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents MultiSelectCheptels As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents panCategorieBovin As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnVisualiser As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents txtLibelleZone As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtNumMaxEleveur As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents cmbDepartement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents lbl_Ou As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlSaisieCheptel As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents btnExtractCheptel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ckAllowDoublon As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents SelectedDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LibelleTypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEspeceRegroupement As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NomDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CommuneDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FactureAnnule As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
End Namespace
