Namespace Forms.Parametres
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ParamPrestation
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParamPrestation))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.Annee = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Montant = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.dGrid_Prestation = New GallaTor.Winforms.Krypton.Controls.DataGridView()
		Me.Btn_NewPrest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_EffacerPrest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_ModifierPrest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_SupprimerPrest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_AjouterPrest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.txtTauxRemise = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.txtLibelle = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.ctlOrg_Organisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
		Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.txtPrefixeCategorieBellemex = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.ckEstTypeSpecial = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
		Me.picInfoFicher = New System.Windows.Forms.PictureBox()
		Me.Btn_NewCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.Btn_EffacerCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.dGrid_CategorieArticle = New GallaTor.Winforms.Krypton.Controls.DataGridView()
		Me.Col_IDCategorie = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_LibCategorie = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_EstTypeSpecial = New System.Windows.Forms.DataGridViewCheckBoxColumn()
		Me.colPrefixeCategorieBellemex = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Btn_ModifierCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.txtIdCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.Btn_SupprimerCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.txtLibCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.Btn_AjouterCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.cmbGroupe = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
		Me.cmbTypeSpecial = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
		Me.txtCode = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.txtLibelleForPrint = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.lblIdPrest = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.DtPick_DtFinValidite = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
		Me.DtPick_DtDebValidite = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
		Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.Col_CodePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_TauxTVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.TypeSpecial = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_DtDebValidite = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_DtFinValidite = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.LibellePrestationForPrint = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colGroupe = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dBind_ModifCategorie = New System.Windows.Forms.BindingSource(Me.components)
		Me.dBind_Categorie = New System.Windows.Forms.BindingSource(Me.components)
		Me.dBind_ModifPrestation = New System.Windows.Forms.BindingSource(Me.components)
		Me.dBind_Prestation = New System.Windows.Forms.BindingSource(Me.components)
		CType(Me.dGrid_Prestation, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtTauxRemise, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel1.SuspendLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup1.Panel.SuspendLayout()
		Me.KryptonGroup1.SuspendLayout()
		CType(Me.ctlOrg_Organisme, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonSplitContainer1.Panel1.SuspendLayout()
		CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonSplitContainer1.Panel2.SuspendLayout()
		Me.KryptonSplitContainer1.SuspendLayout()
		CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup3.Panel.SuspendLayout()
		Me.KryptonGroup3.SuspendLayout()
		CType(Me.txtPrefixeCategorieBellemex, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picInfoFicher, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dGrid_CategorieArticle, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtIdCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtLibCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup2.Panel.SuspendLayout()
		Me.KryptonGroup2.SuspendLayout()
		CType(Me.cmbGroupe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmbTypeSpecial, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtLibelleForPrint, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DtPick_DtFinValidite, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DtPick_DtDebValidite, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_ModifCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_Categorie, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_ModifPrestation, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_Prestation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Annee
		'
		Me.Annee.HeaderText = "An."
		Me.Annee.Name = "Annee"
		Me.Annee.ReadOnly = True
		Me.Annee.Width = 40
		'
		'Type
		'
		Me.Type.HeaderText = "Type"
		Me.Type.Name = "Type"
		Me.Type.ReadOnly = True
		'
		'Montant
		'
		Me.Montant.HeaderText = "Mont."
		Me.Montant.Name = "Montant"
		Me.Montant.ReadOnly = True
		'
		'DataGridViewTextBoxColumn1
		'
		Me.DataGridViewTextBoxColumn1.DataPropertyName = "Parent"
		Me.DataGridViewTextBoxColumn1.HeaderText = "Parent"
		Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
		'
		'DataGridViewTextBoxColumn2
		'
		Me.DataGridViewTextBoxColumn2.DataPropertyName = "Parent"
		Me.DataGridViewTextBoxColumn2.HeaderText = "Parent"
		Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
		'
		'Btn_Fermer
		'
		Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Fermer.Location = New System.Drawing.Point(743, 21)
		Me.Btn_Fermer.Name = "Btn_Fermer"
		Me.Btn_Fermer.Size = New System.Drawing.Size(70, 30)
		Me.Btn_Fermer.TabIndex = 3
		Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
		Me.Btn_Fermer.Values.Text = "Fermer"
		'
		'dGrid_Prestation
		'
		Me.dGrid_Prestation.AllowUserToAddRows = False
		Me.dGrid_Prestation.AllowUserToDeleteRows = False
		Me.dGrid_Prestation.AllowUserToResizeColumns = False
		Me.dGrid_Prestation.AllowUserToResizeRows = False
		DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
		Me.dGrid_Prestation.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
		Me.dGrid_Prestation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dGrid_Prestation.AutoGenerateColumns = False
		Me.dGrid_Prestation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_CodePrestation, Me.Col_Libelle, Me.Col_TauxTVA, Me.TypeSpecial, Me.Col_DtDebValidite, Me.Col_DtFinValidite, Me.LibellePrestationForPrint, Me.colGroupe})
		Me.dGrid_Prestation.DataSource = Me.dBind_Prestation
		Me.dGrid_Prestation.DisableContextMenu = False
		Me.dGrid_Prestation.DisableTopLeftMenu = False
		Me.dGrid_Prestation.Location = New System.Drawing.Point(11, 31)
		Me.dGrid_Prestation.Name = "dGrid_Prestation"
		Me.dGrid_Prestation.ReadOnly = True
		Me.dGrid_Prestation.RowHeadersWidth = 20
		Me.dGrid_Prestation.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dGrid_Prestation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dGrid_Prestation.Size = New System.Drawing.Size(810, 116)
		Me.dGrid_Prestation.TabIndex = 1
		'
		'Btn_NewPrest
		'
		Me.Btn_NewPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_NewPrest.Location = New System.Drawing.Point(11, 228)
		Me.Btn_NewPrest.Name = "Btn_NewPrest"
		Me.Btn_NewPrest.Size = New System.Drawing.Size(83, 26)
		Me.Btn_NewPrest.TabIndex = 15
		Me.Btn_NewPrest.Values.Image = CType(resources.GetObject("Btn_NewPrest.Values.Image"), System.Drawing.Image)
		Me.Btn_NewPrest.Values.Text = "Nouveau"
		'
		'Btn_EffacerPrest
		'
		Me.Btn_EffacerPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_EffacerPrest.Enabled = False
		Me.Btn_EffacerPrest.Location = New System.Drawing.Point(100, 228)
		Me.Btn_EffacerPrest.Name = "Btn_EffacerPrest"
		Me.Btn_EffacerPrest.Size = New System.Drawing.Size(94, 26)
		Me.Btn_EffacerPrest.TabIndex = 14
		Me.Btn_EffacerPrest.Values.Image = CType(resources.GetObject("Btn_EffacerPrest.Values.Image"), System.Drawing.Image)
		Me.Btn_EffacerPrest.Values.Text = "Réinitialiser"
		'
		'Btn_ModifierPrest
		'
		Me.Btn_ModifierPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_ModifierPrest.Enabled = False
		Me.Btn_ModifierPrest.Location = New System.Drawing.Point(547, 228)
		Me.Btn_ModifierPrest.Name = "Btn_ModifierPrest"
		Me.Btn_ModifierPrest.Size = New System.Drawing.Size(134, 26)
		Me.Btn_ModifierPrest.TabIndex = 11
		Me.Btn_ModifierPrest.Values.Image = CType(resources.GetObject("Btn_ModifierPrest.Values.Image"), System.Drawing.Image)
		Me.Btn_ModifierPrest.Values.Text = "Modifier prestation"
		'
		'Btn_SupprimerPrest
		'
		Me.Btn_SupprimerPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_SupprimerPrest.Enabled = False
		Me.Btn_SupprimerPrest.Location = New System.Drawing.Point(687, 228)
		Me.Btn_SupprimerPrest.Name = "Btn_SupprimerPrest"
		Me.Btn_SupprimerPrest.Size = New System.Drawing.Size(134, 26)
		Me.Btn_SupprimerPrest.TabIndex = 13
		Me.Btn_SupprimerPrest.Values.Image = CType(resources.GetObject("Btn_SupprimerPrest.Values.Image"), System.Drawing.Image)
		Me.Btn_SupprimerPrest.Values.Text = "Supprimer prestation"
		'
		'Btn_AjouterPrest
		'
		Me.Btn_AjouterPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_AjouterPrest.Enabled = False
		Me.Btn_AjouterPrest.Location = New System.Drawing.Point(407, 228)
		Me.Btn_AjouterPrest.Name = "Btn_AjouterPrest"
		Me.Btn_AjouterPrest.Size = New System.Drawing.Size(134, 26)
		Me.Btn_AjouterPrest.TabIndex = 12
		Me.Btn_AjouterPrest.Values.Image = CType(resources.GetObject("Btn_AjouterPrest.Values.Image"), System.Drawing.Image)
		Me.Btn_AjouterPrest.Values.Text = "Ajouter prestation"
		'
		'txtTauxRemise
		'
		Me.txtTauxRemise.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtTauxRemise.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtTauxRemise.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifPrestation, "TauxRemisePrelAuto", True))
		Me.txtTauxRemise.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtTauxRemise.LabelText = "Taux Remise"
		Me.txtTauxRemise.Location = New System.Drawing.Point(641, 155)
		Me.txtTauxRemise.MaxLength = 32767
		Me.txtTauxRemise.Name = "txtTauxRemise"
		Me.txtTauxRemise.Size = New System.Drawing.Size(119, 19)
		Me.txtTauxRemise.TabIndex = 4
		Me.txtTauxRemise.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.txtTauxRemise.TextBackColor = System.Drawing.Color.Empty
		'
		'txtLibelle
		'
		Me.txtLibelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtLibelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtLibelle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifPrestation, "LibellePrestation", True))
		Me.txtLibelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLibelle.LabelText = "Libellé"
		Me.txtLibelle.Location = New System.Drawing.Point(154, 155)
		Me.txtLibelle.MaxLength = 100
		Me.txtLibelle.Name = "txtLibelle"
		Me.txtLibelle.Size = New System.Drawing.Size(481, 19)
		Me.txtLibelle.TabIndex = 3
		Me.txtLibelle.TextBackColor = System.Drawing.Color.Empty
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
		Me.TableLayoutPanel1.ColumnCount = 1
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TableLayoutPanel1.Controls.Add(Me.KryptonGroup1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.KryptonSplitContainer1, 0, 1)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 8)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.34906!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(844, 549)
		Me.TableLayoutPanel1.TabIndex = 0
		'
		'KryptonGroup1
		'
		Me.KryptonGroup1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.KryptonGroup1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonGroup1.Name = "KryptonGroup1"
		'
		'KryptonGroup1.Panel
		'
		Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrg_Organisme)
		Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
		Me.KryptonGroup1.Size = New System.Drawing.Size(838, 74)
		Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup1.StateCommon.Border.Rounding = 7
		Me.KryptonGroup1.TabIndex = 0
		'
		'ctlOrg_Organisme
		'
		Me.ctlOrg_Organisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.ctlOrg_Organisme.Comptabilite = Nothing
		Me.ctlOrg_Organisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
		Me.ctlOrg_Organisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlOrg_Organisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
		Me.ctlOrg_Organisme.Location = New System.Drawing.Point(9, 33)
		Me.ctlOrg_Organisme.Name = "ctlOrg_Organisme"
		Me.ctlOrg_Organisme.Organisme = Nothing
		Me.ctlOrg_Organisme.Size = New System.Drawing.Size(479, 18)
		Me.ctlOrg_Organisme.TabIndex = 1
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
		'KryptonSplitContainer1
		'
		Me.KryptonSplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
		Me.KryptonSplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.KryptonSplitContainer1.Location = New System.Drawing.Point(3, 83)
		Me.KryptonSplitContainer1.Name = "KryptonSplitContainer1"
		Me.KryptonSplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
		'
		'KryptonSplitContainer1.Panel1
		'
		Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.KryptonGroup3)
		'
		'KryptonSplitContainer1.Panel2
		'
		Me.KryptonSplitContainer1.Panel2.Controls.Add(Me.KryptonGroup2)
		Me.KryptonSplitContainer1.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
		Me.KryptonSplitContainer1.Size = New System.Drawing.Size(838, 463)
		Me.KryptonSplitContainer1.SplitterDistance = 191
		Me.KryptonSplitContainer1.TabIndex = 1
		'
		'KryptonGroup3
		'
		Me.KryptonGroup3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.KryptonGroup3.Location = New System.Drawing.Point(0, 0)
		Me.KryptonGroup3.Name = "KryptonGroup3"
		'
		'KryptonGroup3.Panel
		'
		Me.KryptonGroup3.Panel.Controls.Add(Me.txtPrefixeCategorieBellemex)
		Me.KryptonGroup3.Panel.Controls.Add(Me.ckEstTypeSpecial)
		Me.KryptonGroup3.Panel.Controls.Add(Me.picInfoFicher)
		Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_NewCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
		Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_EffacerCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.dGrid_CategorieArticle)
		Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_ModifierCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.txtIdCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_SupprimerCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.txtLibCategorie)
		Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_AjouterCategorie)
		Me.KryptonGroup3.Size = New System.Drawing.Size(838, 191)
		Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup3.StateCommon.Border.Rounding = 7
		Me.KryptonGroup3.TabIndex = 1
		'
		'txtPrefixeCategorieBellemex
		'
		Me.txtPrefixeCategorieBellemex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtPrefixeCategorieBellemex.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifCategorie, "PrefixeCategorieBellemex", True))
		Me.txtPrefixeCategorieBellemex.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPrefixeCategorieBellemex.Location = New System.Drawing.Point(726, 126)
		Me.txtPrefixeCategorieBellemex.MaxLength = 5
		Me.txtPrefixeCategorieBellemex.Name = "txtPrefixeCategorieBellemex"
		Me.txtPrefixeCategorieBellemex.ShowLabel = False
		Me.txtPrefixeCategorieBellemex.Size = New System.Drawing.Size(59, 19)
		Me.txtPrefixeCategorieBellemex.TabIndex = 16
		Me.txtPrefixeCategorieBellemex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.txtPrefixeCategorieBellemex.TextBackColor = System.Drawing.Color.Empty
		'
		'ckEstTypeSpecial
		'
		Me.ckEstTypeSpecial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ckEstTypeSpecial.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBind_ModifCategorie, "EstTypeSpecial", True))
		Me.ckEstTypeSpecial.Location = New System.Drawing.Point(641, 129)
		Me.ckEstTypeSpecial.Name = "ckEstTypeSpecial"
		Me.ckEstTypeSpecial.Size = New System.Drawing.Size(78, 16)
		Me.ckEstTypeSpecial.TabIndex = 4
		Me.ckEstTypeSpecial.Values.Text = "Est spécial"
		'
		'picInfoFicher
		'
		Me.picInfoFicher.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.picInfoFicher.BackColor = System.Drawing.Color.Transparent
		Me.picInfoFicher.Image = CType(resources.GetObject("picInfoFicher.Image"), System.Drawing.Image)
		Me.picInfoFicher.Location = New System.Drawing.Point(98, 129)
		Me.picInfoFicher.Name = "picInfoFicher"
		Me.picInfoFicher.Size = New System.Drawing.Size(16, 16)
		Me.picInfoFicher.TabIndex = 15
		Me.picInfoFicher.TabStop = False
		'
		'Btn_NewCategorie
		'
		Me.Btn_NewCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_NewCategorie.Location = New System.Drawing.Point(6, 123)
		Me.Btn_NewCategorie.Name = "Btn_NewCategorie"
		Me.Btn_NewCategorie.Size = New System.Drawing.Size(24, 26)
		Me.Btn_NewCategorie.TabIndex = 8
		Me.Btn_NewCategorie.Values.Image = CType(resources.GetObject("Btn_NewCategorie.Values.Image"), System.Drawing.Image)
		'
		'KryptonLabel3
		'
		Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel3.Location = New System.Drawing.Point(1, 3)
		Me.KryptonLabel3.Name = "KryptonLabel3"
		Me.KryptonLabel3.Size = New System.Drawing.Size(210, 24)
		Me.KryptonLabel3.TabIndex = 0
		Me.KryptonLabel3.Values.Text = "Catégorie de prestations"
		'
		'Btn_EffacerCategorie
		'
		Me.Btn_EffacerCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_EffacerCategorie.Enabled = False
		Me.Btn_EffacerCategorie.Location = New System.Drawing.Point(791, 123)
		Me.Btn_EffacerCategorie.Name = "Btn_EffacerCategorie"
		Me.Btn_EffacerCategorie.Size = New System.Drawing.Size(24, 26)
		Me.Btn_EffacerCategorie.TabIndex = 9
		Me.Btn_EffacerCategorie.Values.Image = CType(resources.GetObject("Btn_EffacerCategorie.Values.Image"), System.Drawing.Image)
		'
		'dGrid_CategorieArticle
		'
		Me.dGrid_CategorieArticle.AllowUserToAddRows = False
		Me.dGrid_CategorieArticle.AllowUserToDeleteRows = False
		Me.dGrid_CategorieArticle.AllowUserToResizeColumns = False
		Me.dGrid_CategorieArticle.AllowUserToResizeRows = False
		DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
		Me.dGrid_CategorieArticle.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
		Me.dGrid_CategorieArticle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dGrid_CategorieArticle.AutoGenerateColumns = False
		Me.dGrid_CategorieArticle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_IDCategorie, Me.Col_LibCategorie, Me.Col_EstTypeSpecial, Me.colPrefixeCategorieBellemex})
		Me.dGrid_CategorieArticle.DataSource = Me.dBind_Categorie
		Me.dGrid_CategorieArticle.DisableContextMenu = False
		Me.dGrid_CategorieArticle.DisableTopLeftMenu = False
		Me.dGrid_CategorieArticle.Location = New System.Drawing.Point(8, 33)
		Me.dGrid_CategorieArticle.MultiSelect = False
		Me.dGrid_CategorieArticle.Name = "dGrid_CategorieArticle"
		Me.dGrid_CategorieArticle.ReadOnly = True
		Me.dGrid_CategorieArticle.RowHeadersWidth = 20
		Me.dGrid_CategorieArticle.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dGrid_CategorieArticle.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dGrid_CategorieArticle.Size = New System.Drawing.Size(807, 86)
		Me.dGrid_CategorieArticle.TabIndex = 1
		'
		'Col_IDCategorie
		'
		Me.Col_IDCategorie.DataPropertyName = "IdCategorie"
		Me.Col_IDCategorie.FillWeight = 60.0!
		Me.Col_IDCategorie.HeaderText = "Code"
		Me.Col_IDCategorie.Name = "Col_IDCategorie"
		Me.Col_IDCategorie.ReadOnly = True
		Me.Col_IDCategorie.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_IDCategorie.Width = 60
		'
		'Col_LibCategorie
		'
		Me.Col_LibCategorie.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Col_LibCategorie.DataPropertyName = "LibelleCategorie"
		Me.Col_LibCategorie.HeaderText = "Libellé"
		Me.Col_LibCategorie.Name = "Col_LibCategorie"
		Me.Col_LibCategorie.ReadOnly = True
		Me.Col_LibCategorie.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		'
		'Col_EstTypeSpecial
		'
		Me.Col_EstTypeSpecial.DataPropertyName = "EstTypeSpecial"
		Me.Col_EstTypeSpecial.HeaderText = "Spécial"
		Me.Col_EstTypeSpecial.Name = "Col_EstTypeSpecial"
		Me.Col_EstTypeSpecial.ReadOnly = True
		Me.Col_EstTypeSpecial.Width = 80
		'
		'colPrefixeCategorieBellemex
		'
		Me.colPrefixeCategorieBellemex.DataPropertyName = "PrefixeCategorieBellemex"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.colPrefixeCategorieBellemex.DefaultCellStyle = DataGridViewCellStyle3
		Me.colPrefixeCategorieBellemex.HeaderText = "Préfixe Bellemex"
		Me.colPrefixeCategorieBellemex.Name = "colPrefixeCategorieBellemex"
		Me.colPrefixeCategorieBellemex.ReadOnly = True
		'
		'Btn_ModifierCategorie
		'
		Me.Btn_ModifierCategorie.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.Btn_ModifierCategorie.Enabled = False
		Me.Btn_ModifierCategorie.Location = New System.Drawing.Point(354, 154)
		Me.Btn_ModifierCategorie.Name = "Btn_ModifierCategorie"
		Me.Btn_ModifierCategorie.Size = New System.Drawing.Size(91, 26)
		Me.Btn_ModifierCategorie.TabIndex = 6
		Me.Btn_ModifierCategorie.Values.Image = CType(resources.GetObject("Btn_ModifierCategorie.Values.Image"), System.Drawing.Image)
		Me.Btn_ModifierCategorie.Values.Text = "Modifier cat."
		'
		'txtIdCategorie
		'
		Me.txtIdCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.txtIdCategorie.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtIdCategorie.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifCategorie, "IdCategorie", True))
		Me.txtIdCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIdCategorie.Location = New System.Drawing.Point(34, 126)
		Me.txtIdCategorie.MaxLength = 5
		Me.txtIdCategorie.Name = "txtIdCategorie"
		Me.txtIdCategorie.ShowLabel = False
		Me.txtIdCategorie.Size = New System.Drawing.Size(58, 19)
		Me.txtIdCategorie.TabIndex = 2
		Me.txtIdCategorie.TextBackColor = System.Drawing.Color.Empty
		'
		'Btn_SupprimerCategorie
		'
		Me.Btn_SupprimerCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_SupprimerCategorie.Enabled = False
		Me.Btn_SupprimerCategorie.Location = New System.Drawing.Point(710, 154)
		Me.Btn_SupprimerCategorie.Name = "Btn_SupprimerCategorie"
		Me.Btn_SupprimerCategorie.Size = New System.Drawing.Size(104, 26)
		Me.Btn_SupprimerCategorie.TabIndex = 7
		Me.Btn_SupprimerCategorie.Values.Image = CType(resources.GetObject("Btn_SupprimerCategorie.Values.Image"), System.Drawing.Image)
		Me.Btn_SupprimerCategorie.Values.Text = "Supprimer cat."
		'
		'txtLibCategorie
		'
		Me.txtLibCategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtLibCategorie.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifCategorie, "LibelleCategorie", True))
		Me.txtLibCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLibCategorie.Location = New System.Drawing.Point(120, 126)
		Me.txtLibCategorie.MaxLength = 30
		Me.txtLibCategorie.Name = "txtLibCategorie"
		Me.txtLibCategorie.ShowLabel = False
		Me.txtLibCategorie.Size = New System.Drawing.Size(515, 19)
		Me.txtLibCategorie.TabIndex = 3
		Me.txtLibCategorie.TextBackColor = System.Drawing.Color.Empty
		'
		'Btn_AjouterCategorie
		'
		Me.Btn_AjouterCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_AjouterCategorie.Enabled = False
		Me.Btn_AjouterCategorie.Location = New System.Drawing.Point(6, 154)
		Me.Btn_AjouterCategorie.Name = "Btn_AjouterCategorie"
		Me.Btn_AjouterCategorie.Size = New System.Drawing.Size(86, 26)
		Me.Btn_AjouterCategorie.TabIndex = 5
		Me.Btn_AjouterCategorie.Values.Image = CType(resources.GetObject("Btn_AjouterCategorie.Values.Image"), System.Drawing.Image)
		Me.Btn_AjouterCategorie.Values.Text = "Ajouter cat."
		'
		'KryptonGroup2
		'
		Me.KryptonGroup2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.KryptonGroup2.Location = New System.Drawing.Point(0, 0)
		Me.KryptonGroup2.Name = "KryptonGroup2"
		'
		'KryptonGroup2.Panel
		'
		Me.KryptonGroup2.Panel.Controls.Add(Me.cmbGroupe)
		Me.KryptonGroup2.Panel.Controls.Add(Me.cmbTypeSpecial)
		Me.KryptonGroup2.Panel.Controls.Add(Me.txtCode)
		Me.KryptonGroup2.Panel.Controls.Add(Me.txtLibelleForPrint)
		Me.KryptonGroup2.Panel.Controls.Add(Me.lblIdPrest)
		Me.KryptonGroup2.Panel.Controls.Add(Me.DtPick_DtFinValidite)
		Me.KryptonGroup2.Panel.Controls.Add(Me.DtPick_DtDebValidite)
		Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
		Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Prestation)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_NewPrest)
		Me.KryptonGroup2.Panel.Controls.Add(Me.txtLibelle)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_EffacerPrest)
		Me.KryptonGroup2.Panel.Controls.Add(Me.txtTauxRemise)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_ModifierPrest)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_SupprimerPrest)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_AjouterPrest)
		Me.KryptonGroup2.Size = New System.Drawing.Size(838, 267)
		Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup2.StateCommon.Border.Rounding = 7
		Me.KryptonGroup2.TabIndex = 0
		'
		'cmbGroupe
		'
		Me.cmbGroupe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmbGroupe.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.cmbGroupe.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifPrestation, "Groupe", True))
		Me.cmbGroupe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbGroupe.Location = New System.Drawing.Point(333, 204)
		Me.cmbGroupe.Name = "cmbGroupe"
		Me.cmbGroupe.Size = New System.Drawing.Size(302, 18)
		Me.cmbGroupe.TabIndex = 10
		Me.cmbGroupe.Titre = "Groupe"
		'
		'cmbTypeSpecial
		'
		Me.cmbTypeSpecial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmbTypeSpecial.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.cmbTypeSpecial.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifPrestation, "TypeSpecial", True))
		Me.cmbTypeSpecial.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbTypeSpecial.Location = New System.Drawing.Point(11, 204)
		Me.cmbTypeSpecial.Name = "cmbTypeSpecial"
		Me.cmbTypeSpecial.Size = New System.Drawing.Size(316, 18)
		Me.cmbTypeSpecial.TabIndex = 9
		Me.cmbTypeSpecial.Titre = "Type Spécial"
		'
		'txtCode
		'
		Me.txtCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.txtCode.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifPrestation, "CodePrestation", True))
		Me.txtCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCode.LabelText = "Code"
		Me.txtCode.Location = New System.Drawing.Point(11, 155)
		Me.txtCode.MaxLength = 10
		Me.txtCode.Name = "txtCode"
		Me.txtCode.Size = New System.Drawing.Size(137, 19)
		Me.txtCode.TabIndex = 2
		Me.txtCode.TextBackColor = System.Drawing.Color.Empty
		'
		'txtLibelleForPrint
		'
		Me.txtLibelleForPrint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtLibelleForPrint.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtLibelleForPrint.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifPrestation, "LibellePrestationForPrint", True))
		Me.txtLibelleForPrint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLibelleForPrint.LabelText = "Libellé (pour impression)"
		Me.txtLibelleForPrint.Location = New System.Drawing.Point(262, 180)
		Me.txtLibelleForPrint.MaxLength = 100
		Me.txtLibelleForPrint.Name = "txtLibelleForPrint"
		Me.txtLibelleForPrint.Size = New System.Drawing.Size(559, 19)
		Me.txtLibelleForPrint.TabIndex = 8
		Me.txtLibelleForPrint.TextBackColor = System.Drawing.Color.Empty
		'
		'lblIdPrest
		'
		Me.lblIdPrest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblIdPrest.Location = New System.Drawing.Point(766, 156)
		Me.lblIdPrest.Name = "lblIdPrest"
		Me.lblIdPrest.Size = New System.Drawing.Size(45, 16)
		Me.lblIdPrest.TabIndex = 5
		Me.lblIdPrest.Values.Text = "ID : {0}"
		'
		'DtPick_DtFinValidite
		'
		Me.DtPick_DtFinValidite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.DtPick_DtFinValidite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.DtPick_DtFinValidite.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_ModifPrestation, "DateFinValidite", True))
		Me.DtPick_DtFinValidite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DtPick_DtFinValidite.LabelText = "au"
		Me.DtPick_DtFinValidite.Location = New System.Drawing.Point(154, 180)
		Me.DtPick_DtFinValidite.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
		Me.DtPick_DtFinValidite.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
		Me.DtPick_DtFinValidite.Name = "DtPick_DtFinValidite"
		Me.DtPick_DtFinValidite.Size = New System.Drawing.Size(102, 18)
		Me.DtPick_DtFinValidite.TabIndex = 7
		'
		'DtPick_DtDebValidite
		'
		Me.DtPick_DtDebValidite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.DtPick_DtDebValidite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.DtPick_DtDebValidite.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_ModifPrestation, "DateDebutValidite", True))
		Me.DtPick_DtDebValidite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DtPick_DtDebValidite.LabelText = "Valide du"
		Me.DtPick_DtDebValidite.Location = New System.Drawing.Point(11, 180)
		Me.DtPick_DtDebValidite.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
		Me.DtPick_DtDebValidite.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
		Me.DtPick_DtDebValidite.Name = "DtPick_DtDebValidite"
		Me.DtPick_DtDebValidite.Size = New System.Drawing.Size(137, 18)
		Me.DtPick_DtDebValidite.TabIndex = 6
		'
		'KryptonLabel2
		'
		Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel2.Name = "KryptonLabel2"
		Me.KryptonLabel2.Size = New System.Drawing.Size(179, 24)
		Me.KryptonLabel2.TabIndex = 0
		Me.KryptonLabel2.Values.Text = "Liste des prestations"
		'
		'Col_CodePrestation
		'
		Me.Col_CodePrestation.DataPropertyName = "CodePrestation"
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle4.Format = "C2"
		Me.Col_CodePrestation.DefaultCellStyle = DataGridViewCellStyle4
		Me.Col_CodePrestation.HeaderText = "Code"
		Me.Col_CodePrestation.Name = "Col_CodePrestation"
		Me.Col_CodePrestation.ReadOnly = True
		Me.Col_CodePrestation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_CodePrestation.Width = 80
		'
		'Col_Libelle
		'
		Me.Col_Libelle.DataPropertyName = "LibellePrestation"
		Me.Col_Libelle.HeaderText = "Libellé"
		Me.Col_Libelle.Name = "Col_Libelle"
		Me.Col_Libelle.ReadOnly = True
		Me.Col_Libelle.Width = 250
		'
		'Col_TauxTVA
		'
		Me.Col_TauxTVA.DataPropertyName = "TauxRemisePrelAuto"
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle5.Format = "P2"
		Me.Col_TauxTVA.DefaultCellStyle = DataGridViewCellStyle5
		Me.Col_TauxTVA.HeaderText = "Tx. Rem."
		Me.Col_TauxTVA.Name = "Col_TauxTVA"
		Me.Col_TauxTVA.ReadOnly = True
		Me.Col_TauxTVA.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_TauxTVA.Width = 70
		'
		'TypeSpecial
		'
		Me.TypeSpecial.DataPropertyName = "TypeSpecial"
		Me.TypeSpecial.HeaderText = "Ty. spéc."
		Me.TypeSpecial.Name = "TypeSpecial"
		Me.TypeSpecial.ReadOnly = True
		Me.TypeSpecial.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.TypeSpecial.Width = 60
		'
		'Col_DtDebValidite
		'
		Me.Col_DtDebValidite.DataPropertyName = "DateDebutValidite"
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_DtDebValidite.DefaultCellStyle = DataGridViewCellStyle6
		Me.Col_DtDebValidite.HeaderText = "Valide du"
		Me.Col_DtDebValidite.Name = "Col_DtDebValidite"
		Me.Col_DtDebValidite.ReadOnly = True
		Me.Col_DtDebValidite.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_DtDebValidite.Width = 90
		'
		'Col_DtFinValidite
		'
		Me.Col_DtFinValidite.DataPropertyName = "DateFinValidite"
		DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_DtFinValidite.DefaultCellStyle = DataGridViewCellStyle7
		Me.Col_DtFinValidite.HeaderText = "jusqu'au"
		Me.Col_DtFinValidite.Name = "Col_DtFinValidite"
		Me.Col_DtFinValidite.ReadOnly = True
		Me.Col_DtFinValidite.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_DtFinValidite.Width = 90
		'
		'LibellePrestationForPrint
		'
		Me.LibellePrestationForPrint.DataPropertyName = "LibellePrestationForPrint"
		Me.LibellePrestationForPrint.HeaderText = "Libellé (pour impression)"
		Me.LibellePrestationForPrint.Name = "LibellePrestationForPrint"
		Me.LibellePrestationForPrint.ReadOnly = True
		Me.LibellePrestationForPrint.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.LibellePrestationForPrint.Width = 200
		'
		'colGroupe
		'
		Me.colGroupe.DataPropertyName = "Groupe"
		DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.colGroupe.DefaultCellStyle = DataGridViewCellStyle8
		Me.colGroupe.HeaderText = "Groupe"
		Me.colGroupe.Name = "colGroupe"
		Me.colGroupe.ReadOnly = True
		Me.colGroupe.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.colGroupe.Width = 60
		'
		'dBind_ModifCategorie
		'
		Me.dBind_ModifCategorie.DataSource = GetType(Lordaren.Facturation.Objets.CategoriePrestation)
		'
		'dBind_Categorie
		'
		Me.dBind_Categorie.AllowNew = False
		Me.dBind_Categorie.DataSource = GetType(Lordaren.Facturation.Objets.CategoriePrestation)
		'
		'dBind_ModifPrestation
		'
		Me.dBind_ModifPrestation.DataSource = GetType(Lordaren.Facturation.Objets.Prestation)
		'
		'dBind_Prestation
		'
		Me.dBind_Prestation.AllowNew = False
		Me.dBind_Prestation.DataSource = GetType(Lordaren.Facturation.Objets.Prestation)
		'
		'ParamPrestation
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(856, 587)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(768, 576)
		Me.Name = "ParamPrestation"
		Me.ShowStatusStrip = True
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.[Hide]
		Me.Text = "Facturation - Paramètres - Prestations"
		Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
		CType(Me.dGrid_Prestation, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtTauxRemise, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel1.ResumeLayout(False)
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.Panel.ResumeLayout(False)
		Me.KryptonGroup1.Panel.PerformLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.ResumeLayout(False)
		CType(Me.ctlOrg_Organisme, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonSplitContainer1.Panel1.ResumeLayout(False)
		CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonSplitContainer1.Panel2.ResumeLayout(False)
		CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonSplitContainer1.ResumeLayout(False)
		CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup3.Panel.ResumeLayout(False)
		Me.KryptonGroup3.Panel.PerformLayout()
		CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup3.ResumeLayout(False)
		CType(Me.txtPrefixeCategorieBellemex, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picInfoFicher, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dGrid_CategorieArticle, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtIdCategorie, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtLibCategorie, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.Panel.ResumeLayout(False)
		Me.KryptonGroup2.Panel.PerformLayout()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.ResumeLayout(False)
		CType(Me.cmbGroupe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmbTypeSpecial, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtLibelleForPrint, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DtPick_DtFinValidite, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DtPick_DtDebValidite, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_ModifCategorie, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_Categorie, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_ModifPrestation, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_Prestation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Private WithEvents dBind_Prestation As BindingSource
	Private WithEvents Annee As DataGridViewTextBoxColumn
	Private WithEvents Type As DataGridViewTextBoxColumn
	Private WithEvents Montant As DataGridViewTextBoxColumn
	Private WithEvents FactureHTDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents FactureTTCDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents FactureTVADataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
	Private WithEvents LibelleCourtStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents LibelleTypeFactureDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents LibelleLongStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
	Private WithEvents dBind_Categorie As BindingSource
	Private WithEvents IDTypeArticleDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents CodeReferenceDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents CategorieDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Private WithEvents dGrid_Prestation As GallaTor.Winforms.Krypton.Controls.DataGridView
	Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents txtLibelle As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents txtTauxRemise As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents Btn_NewPrest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_EffacerPrest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_ModifierPrest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_SupprimerPrest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_AjouterPrest As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents dBind_ModifCategorie As BindingSource
	Private WithEvents dBind_ModifPrestation As BindingSource
	Private WithEvents TableLayoutPanel1 As TableLayoutPanel
	Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
	Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
	Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Private WithEvents ctlOrg_Organisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
	Private WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
	Private WithEvents DtPick_DtDebValidite As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
	Private WithEvents DtPick_DtFinValidite As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
	Private WithEvents lblIdPrest As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
	Private WithEvents Btn_NewCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Private WithEvents Btn_EffacerCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents dGrid_CategorieArticle As GallaTor.Winforms.Krypton.Controls.DataGridView
	Private WithEvents Btn_ModifierCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents txtIdCategorie As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents Btn_SupprimerCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents txtLibCategorie As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents Btn_AjouterCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents txtLibelleForPrint As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents txtCode As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents cmbTypeSpecial As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Private WithEvents picInfoFicher As PictureBox
	Private WithEvents ckEstTypeSpecial As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
	Private WithEvents txtPrefixeCategorieBellemex As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Friend WithEvents Col_IDCategorie As DataGridViewTextBoxColumn
	Friend WithEvents Col_LibCategorie As DataGridViewTextBoxColumn
	Friend WithEvents Col_EstTypeSpecial As DataGridViewCheckBoxColumn
	Friend WithEvents colPrefixeCategorieBellemex As DataGridViewTextBoxColumn
	Private WithEvents cmbGroupe As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Friend WithEvents Col_CodePrestation As DataGridViewTextBoxColumn
	Friend WithEvents Col_Libelle As DataGridViewTextBoxColumn
	Friend WithEvents Col_TauxTVA As DataGridViewTextBoxColumn
	Friend WithEvents TypeSpecial As DataGridViewTextBoxColumn
	Friend WithEvents Col_DtDebValidite As DataGridViewTextBoxColumn
	Friend WithEvents Col_DtFinValidite As DataGridViewTextBoxColumn
	Friend WithEvents LibellePrestationForPrint As DataGridViewTextBoxColumn
	Friend WithEvents colGroupe As DataGridViewTextBoxColumn
End Class
End Namespace
