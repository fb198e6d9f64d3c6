Namespace Facturation.Winforms.Krypton.Forms.Extractions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsGenerator", "1.0.0.0")> _
Partial NotInheritable Class ExtrListBouclesBovElec
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtrListBouclesBovElec))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.dtPickFin = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
    Me.dtPickDebut = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
    Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
    Me.btnEffacer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGridMvt = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.dBindResultats = New System.Windows.Forms.BindingSource(Me.components)
    Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.btnPrint = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.NumeroCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DenominationTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.CommuneTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreN10Hdx = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreN10Fdx = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreTotalN10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreR2Hdx = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreR2Fdx = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NombreTotalR2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.dtPickFin, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtPickDebut, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup2.Panel.SuspendLayout()
    Me.KryptonGroup2.SuspendLayout()
    CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dGridMvt, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindResultats, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup3.Panel.SuspendLayout()
    Me.KryptonGroup3.SuspendLayout()
    Me.SuspendLayout()
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.Location = New System.Drawing.Point(9, 31)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(96, 16)
    Me.KryptonLabel1.TabIndex = 6
    Me.KryptonLabel1.Values.Text = "Type d'extraction"
    '
    'btnFermer
    '
    Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnFermer.Location = New System.Drawing.Point(365, 12)
    Me.btnFermer.Name = "btnFermer"
    Me.btnFermer.Size = New System.Drawing.Size(92, 25)
    Me.btnFermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.btnFermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.btnFermer.TabIndex = 1
    Me.btnFermer.Values.Image = CType(resources.GetObject("btnFermer.Values.Image"), System.Drawing.Image)
    Me.btnFermer.Values.Text = "Fermer"
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(3, 86)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.dtPickFin)
    Me.KryptonGroup1.Panel.Controls.Add(Me.dtPickDebut)
    Me.KryptonGroup1.Panel.Controls.Add(Me.btnRechercher)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
    Me.KryptonGroup1.Size = New System.Drawing.Size(415, 85)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomLeft) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomRight), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 0
    '
    'dtPickFin
    '
    Me.dtPickFin.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.dtPickFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dtPickFin.LabelText = "au"
    Me.dtPickFin.Location = New System.Drawing.Point(169, 37)
    Me.dtPickFin.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
    Me.dtPickFin.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.dtPickFin.Name = "dtPickFin"
    Me.dtPickFin.Size = New System.Drawing.Size(107, 18)
    Me.dtPickFin.TabIndex = 2
    '
    'dtPickDebut
    '
    Me.dtPickDebut.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.dtPickDebut.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dtPickDebut.LabelText = "Période : Du"
    Me.dtPickDebut.Location = New System.Drawing.Point(6, 37)
    Me.dtPickDebut.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
    Me.dtPickDebut.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.dtPickDebut.Name = "dtPickDebut"
    Me.dtPickDebut.Size = New System.Drawing.Size(157, 18)
    Me.dtPickDebut.TabIndex = 1
    '
    'btnRechercher
    '
    Me.btnRechercher.Location = New System.Drawing.Point(290, 34)
    Me.btnRechercher.Name = "btnRechercher"
    Me.btnRechercher.Size = New System.Drawing.Size(92, 25)
    Me.btnRechercher.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.btnRechercher.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.btnRechercher.TabIndex = 3
    Me.btnRechercher.Values.Image = CType(resources.GetObject("btnRechercher.Values.Image"), System.Drawing.Image)
    Me.btnRechercher.Values.Text = "Rechercher"
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
    Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(308, 24)
    Me.KryptonLabel2.TabIndex = 0
    Me.KryptonLabel2.Values.Text = "Sélection de la période de recherche"
    '
    'KryptonLabel3
    '
    Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
    Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel3.Name = "KryptonLabel3"
    Me.KryptonLabel3.Size = New System.Drawing.Size(316, 24)
    Me.KryptonLabel3.TabIndex = 0
    Me.KryptonLabel3.Values.Text = "Paramètres de sélection des cheptels"
    '
    'KryptonGroup2
    '
    Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup2.Location = New System.Drawing.Point(3, 177)
    Me.KryptonGroup2.Name = "KryptonGroup2"
    '
    'KryptonGroup2.Panel
    '
    Me.KryptonGroup2.Panel.Controls.Add(Me.MultiSel_Liste)
    Me.KryptonGroup2.Panel.Controls.Add(Me.btnEffacer)
    Me.KryptonGroup2.Panel.Controls.Add(Me.dGridMvt)
    Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel5)
    Me.KryptonGroup2.Size = New System.Drawing.Size(890, 417)
    Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomLeft) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomRight), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup2.StateCommon.Border.Rounding = 7
    Me.KryptonGroup2.TabIndex = 2
    '
    'MultiSel_Liste
    '
    Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.MultiSel_Liste.Location = New System.Drawing.Point(669, 4)
    Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 23)
    Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 23)
    Me.MultiSel_Liste.Name = "MultiSel_Liste"
    Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 23)
    Me.MultiSel_Liste.TabIndex = 1
    '
    'btnEffacer
    '
    Me.btnEffacer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnEffacer.Location = New System.Drawing.Point(726, 4)
    Me.btnEffacer.Name = "btnEffacer"
    Me.btnEffacer.Size = New System.Drawing.Size(152, 23)
    Me.btnEffacer.TabIndex = 2
    Me.btnEffacer.Values.Image = CType(resources.GetObject("btnEffacer.Values.Image"), System.Drawing.Image)
    Me.btnEffacer.Values.Text = "Effacer la liste"
    '
    'dGridMvt
    '
    Me.dGridMvt.AllowUserToAddRows = False
    Me.dGridMvt.AllowUserToDeleteRows = False
    Me.dGridMvt.AllowUserToResizeColumns = False
    Me.dGridMvt.AllowUserToResizeRows = False
    DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
    Me.dGridMvt.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    Me.dGridMvt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGridMvt.AutoGenerateColumns = False
    Me.dGridMvt.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
    Me.dGridMvt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Selected, Me.NumeroCheptel, Me.DenominationTiers, Me.CommuneTiers, Me.NombreN10Hdx, Me.NombreN10Fdx, Me.NombreTotalN10, Me.NombreR2Hdx, Me.NombreR2Fdx, Me.NombreTotalR2})
    Me.dGridMvt.DataSource = Me.dBindResultats
    Me.dGridMvt.DisableContextMenu = False
    Me.dGridMvt.DisableTopLeftMenu = False
    Me.dGridMvt.Location = New System.Drawing.Point(6, 33)
    Me.dGridMvt.Name = "dGridMvt"
    Me.dGridMvt.RowHeadersWidth = 20
    Me.dGridMvt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
    Me.dGridMvt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGridMvt.Size = New System.Drawing.Size(872, 375)
    Me.dGridMvt.TabIndex = 3
    '
    'dBindResultats
    '
    Me.dBindResultats.AllowNew = False
    Me.dBindResultats.DataSource = GetType(Lordaren.Elevage.Objets.Statistiques.BilanBoucBovinElec)
    '
    'KryptonLabel5
    '
    Me.KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
    Me.KryptonLabel5.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel5.Name = "KryptonLabel5"
    Me.KryptonLabel5.Size = New System.Drawing.Size(622, 24)
    Me.KryptonLabel5.TabIndex = 0
    Me.KryptonLabel5.Values.Text = "Liste des exploitations avec des commandes de boucles élec. sur la période"
    '
    'KryptonGroup3
    '
    Me.KryptonGroup3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup3.Location = New System.Drawing.Point(424, 86)
    Me.KryptonGroup3.Name = "KryptonGroup3"
    '
    'KryptonGroup3.Panel
    '
    Me.KryptonGroup3.Panel.Controls.Add(Me.btnPrint)
    Me.KryptonGroup3.Panel.Controls.Add(Me.btnFermer)
    Me.KryptonGroup3.Size = New System.Drawing.Size(469, 85)
    Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomLeft) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomRight), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup3.StateCommon.Border.Rounding = 7
    Me.KryptonGroup3.TabIndex = 1
    '
    'btnPrint
    '
    Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top
    Me.btnPrint.Enabled = False
    Me.btnPrint.Location = New System.Drawing.Point(81, 12)
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.Size = New System.Drawing.Size(201, 25)
    Me.btnPrint.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.btnPrint.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.btnPrint.TabIndex = 0
    Me.btnPrint.Values.Image = CType(resources.GetObject("btnPrint.Values.Image"), System.Drawing.Image)
    Me.btnPrint.Values.Text = "Impression des listes par cheptel"
    '
    'Selected
    '
    Me.Selected.DataPropertyName = "Selected"
    Me.Selected.Frozen = True
    Me.Selected.HeaderText = "*"
    Me.Selected.Name = "Selected"
    Me.Selected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.Selected.Width = 40
    '
    'NumeroCheptel
    '
    Me.NumeroCheptel.DataPropertyName = "NumeroCheptel"
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.NumeroCheptel.DefaultCellStyle = DataGridViewCellStyle2
    Me.NumeroCheptel.Frozen = True
    Me.NumeroCheptel.HeaderText = "Cheptel"
    Me.NumeroCheptel.Name = "NumeroCheptel"
    Me.NumeroCheptel.ReadOnly = True
    Me.NumeroCheptel.Width = 72
    '
    'DenominationTiers
    '
    Me.DenominationTiers.DataPropertyName = "DenominationTiers"
    Me.DenominationTiers.Frozen = True
    Me.DenominationTiers.HeaderText = "Nom"
    Me.DenominationTiers.Name = "DenominationTiers"
    Me.DenominationTiers.ReadOnly = True
    Me.DenominationTiers.Width = 58
    '
    'CommuneTiers
    '
    Me.CommuneTiers.DataPropertyName = "CommuneTiers"
    Me.CommuneTiers.Frozen = True
    Me.CommuneTiers.HeaderText = "Commune"
    Me.CommuneTiers.Name = "CommuneTiers"
    Me.CommuneTiers.ReadOnly = True
    Me.CommuneTiers.Width = 83
    '
    'NombreN10Hdx
    '
    Me.NombreN10Hdx.DataPropertyName = "NombreN10Hdx"
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.NombreN10Hdx.DefaultCellStyle = DataGridViewCellStyle3
    Me.NombreN10Hdx.HeaderText = "Nb. N10 HDX"
    Me.NombreN10Hdx.Name = "NombreN10Hdx"
    Me.NombreN10Hdx.ReadOnly = True
    Me.NombreN10Hdx.Width = 102
    '
    'NombreN10Fdx
    '
    Me.NombreN10Fdx.DataPropertyName = "NombreN10Fdx"
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.NombreN10Fdx.DefaultCellStyle = DataGridViewCellStyle4
    Me.NombreN10Fdx.HeaderText = "Nb. N10 FDX"
    Me.NombreN10Fdx.Name = "NombreN10Fdx"
    Me.NombreN10Fdx.ReadOnly = True
    '
    'NombreTotalN10
    '
    Me.NombreTotalN10.DataPropertyName = "NombreTotalN10"
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.NombreTotalN10.DefaultCellStyle = DataGridViewCellStyle5
    Me.NombreTotalN10.HeaderText = "Total N10"
    Me.NombreTotalN10.Name = "NombreTotalN10"
    Me.NombreTotalN10.ReadOnly = True
    Me.NombreTotalN10.Width = 83
    '
    'NombreR2Hdx
    '
    Me.NombreR2Hdx.DataPropertyName = "NombreR2Hdx"
    DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.NombreR2Hdx.DefaultCellStyle = DataGridViewCellStyle6
    Me.NombreR2Hdx.HeaderText = "Nb. R2 HDX"
    Me.NombreR2Hdx.Name = "NombreR2Hdx"
    Me.NombreR2Hdx.ReadOnly = True
    Me.NombreR2Hdx.Width = 96
    '
    'NombreR2Fdx
    '
    Me.NombreR2Fdx.DataPropertyName = "NombreR2Fdx"
    DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.NombreR2Fdx.DefaultCellStyle = DataGridViewCellStyle7
    Me.NombreR2Fdx.HeaderText = "Nb. R2 FDX"
    Me.NombreR2Fdx.Name = "NombreR2Fdx"
    Me.NombreR2Fdx.ReadOnly = True
    Me.NombreR2Fdx.Width = 94
    '
    'NombreTotalR2
    '
    Me.NombreTotalR2.DataPropertyName = "NombreTotalR2"
    DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.NombreTotalR2.DefaultCellStyle = DataGridViewCellStyle8
    Me.NombreTotalR2.HeaderText = "Total R2 Elec."
    Me.NombreTotalR2.Name = "NombreTotalR2"
    Me.NombreTotalR2.ReadOnly = True
    Me.NombreTotalR2.Width = 104
    '
    'ExtrListBouclesBovElec
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
    Me.BanniereTexte = "Cet écran permet d'extraire et d'imprimer les listes de boucles bovines électroniq" & _
        "ues commandées pour chaque éleveur sur une période donnée."
    Me.BanniereTitre = "Extraction des listes de boucles électroniques bovines commandées sur une période"
    Me.ClientSize = New System.Drawing.Size(896, 619)
    Me.Controls.Add(Me.KryptonGroup3)
    Me.Controls.Add(Me.KryptonGroup2)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "ExtrListBouclesBovElec"
    Me.ShowBanniere = True
    Me.ShowStatusStrip = True
    Me.Text = "Extraction des listes de boucles électroniques bovines commandées sur une période"
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.dtPickFin, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtPickDebut, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.Panel.ResumeLayout(False)
    Me.KryptonGroup2.Panel.PerformLayout()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.ResumeLayout(False)
    CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dGridMvt, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindResultats, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup3.Panel.ResumeLayout(False)
    CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup3.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents dGridMvt As GallaTor.Winforms.Krypton.Controls.DataGridView
  Private WithEvents btnEffacer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents dBindResultats As System.Windows.Forms.BindingSource
  Private WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents dtPickFin As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
  Private WithEvents dtPickDebut As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
  Friend WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
  Private WithEvents btnPrint As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Selected As DataGridViewCheckBoxColumn
  Friend WithEvents NumeroCheptel As DataGridViewTextBoxColumn
  Friend WithEvents DenominationTiers As DataGridViewTextBoxColumn
  Friend WithEvents CommuneTiers As DataGridViewTextBoxColumn
  Friend WithEvents NombreN10Hdx As DataGridViewTextBoxColumn
  Friend WithEvents NombreN10Fdx As DataGridViewTextBoxColumn
  Friend WithEvents NombreTotalN10 As DataGridViewTextBoxColumn
  Friend WithEvents NombreR2Hdx As DataGridViewTextBoxColumn
  Friend WithEvents NombreR2Fdx As DataGridViewTextBoxColumn
  Friend WithEvents NombreTotalR2 As DataGridViewTextBoxColumn
End Class
End Namespace
