Namespace Facturation.Winforms.Krypton.Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsGenerator", "1.0.0.0")> _
Partial Public NotInheritable Class DetailBodereauTransDetteAtm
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailBodereauTransDetteAtm))
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.dBindBordereauATM = New System.Windows.Forms.BindingSource(Me.components)
    Me.Txt_NumLot = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.Btn_AjouterLot = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGrid_ElementsDispo = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.dBindElementsDispo = New System.Windows.Forms.BindingSource(Me.components)
    Me.Btn_RetirerLot = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGrid_ElementsRattachees = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.dBindElementsRattaches = New System.Windows.Forms.BindingSource(Me.components)
    Me.KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbAvecTitre = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.btnAjouterTout = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.cmbCampagne = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
    Me.lblElementDispo = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.btnRetirerTout = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.lblElementRattaches = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Enregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    CType(Me.dBindBordereauATM, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Txt_NumLot, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dGrid_ElementsDispo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindElementsDispo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dGrid_ElementsRattachees, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindElementsRattaches, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonSplitContainer1.Panel1.SuspendLayout()
    CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonSplitContainer1.Panel2.SuspendLayout()
    Me.KryptonSplitContainer1.SuspendLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbAvecTitre, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbCampagne, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup2.Panel.SuspendLayout()
    Me.KryptonGroup2.SuspendLayout()
    CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup3.Panel.SuspendLayout()
    Me.KryptonGroup3.SuspendLayout()
    Me.SuspendLayout()
    '
    'dBindBordereauATM
    '
    Me.dBindBordereauATM.DataSource = GetType(Lordaren.Facturation.Objets.BordereauTransDetteAtm)
    '
    'Txt_NumLot
    '
    Me.Txt_NumLot.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.Txt_NumLot.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "LibelleNumeroBordereauTransDetteATMComplet", True))
    Me.Txt_NumLot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Txt_NumLot.LabelText = "N° bordereau transfert dette A.T.M"
    Me.Txt_NumLot.Location = New System.Drawing.Point(8, 33)
    Me.Txt_NumLot.MaxLength = 32767
    Me.Txt_NumLot.Name = "Txt_NumLot"
    Me.Txt_NumLot.ReadOnly = True
    Me.Txt_NumLot.Size = New System.Drawing.Size(381, 19)
    Me.Txt_NumLot.TabIndex = 1
    Me.Txt_NumLot.TabStop = False
    Me.Txt_NumLot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.Txt_NumLot.TextBackColor = System.Drawing.Color.Empty
    '
    'Btn_AjouterLot
    '
    Me.Btn_AjouterLot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Btn_AjouterLot.Location = New System.Drawing.Point(8, 189)
    Me.Btn_AjouterLot.Name = "Btn_AjouterLot"
    Me.Btn_AjouterLot.Size = New System.Drawing.Size(247, 26)
    Me.Btn_AjouterLot.TabIndex = 3
    Me.Btn_AjouterLot.Values.Image = CType(resources.GetObject("Btn_AjouterLot.Values.Image"), System.Drawing.Image)
    Me.Btn_AjouterLot.Values.Text = "Transférer la dette CVO de cette cotisation"
    '
    'dGrid_ElementsDispo
    '
    Me.dGrid_ElementsDispo.AllowUserToAddRows = False
    Me.dGrid_ElementsDispo.AllowUserToDeleteRows = False
    Me.dGrid_ElementsDispo.AllowUserToResizeRows = False
    DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
    Me.dGrid_ElementsDispo.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
    Me.dGrid_ElementsDispo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGrid_ElementsDispo.AutoGenerateColumns = False
    Me.dGrid_ElementsDispo.DataSource = Me.dBindElementsDispo
    Me.dGrid_ElementsDispo.DisableContextMenu = False
    Me.dGrid_ElementsDispo.DisableTopLeftMenu = False
    Me.dGrid_ElementsDispo.Location = New System.Drawing.Point(8, 60)
    Me.dGrid_ElementsDispo.MultiSelect = False
    Me.dGrid_ElementsDispo.Name = "dGrid_ElementsDispo"
    Me.dGrid_ElementsDispo.ReadOnly = True
    Me.dGrid_ElementsDispo.RowHeadersWidth = 20
    Me.dGrid_ElementsDispo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGrid_ElementsDispo.Size = New System.Drawing.Size(726, 126)
    Me.dGrid_ElementsDispo.TabIndex = 2
    '
    'dBindElementsDispo
    '
    Me.dBindElementsDispo.DataSource = GetType(Lordaren.Facturation.Objets.Cotisation)
    '
    'Btn_RetirerLot
    '
    Me.Btn_RetirerLot.Location = New System.Drawing.Point(8, 29)
    Me.Btn_RetirerLot.Name = "Btn_RetirerLot"
    Me.Btn_RetirerLot.Size = New System.Drawing.Size(247, 26)
    Me.Btn_RetirerLot.TabIndex = 1
    Me.Btn_RetirerLot.Values.Image = CType(resources.GetObject("Btn_RetirerLot.Values.Image"), System.Drawing.Image)
    Me.Btn_RetirerLot.Values.Text = "Réintégrer la dette CVO de cette cotisation"
    '
    'dGrid_ElementsRattachees
    '
    Me.dGrid_ElementsRattachees.AllowUserToAddRows = False
    Me.dGrid_ElementsRattachees.AllowUserToDeleteRows = False
    Me.dGrid_ElementsRattachees.AllowUserToResizeRows = False
    DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
    Me.dGrid_ElementsRattachees.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
    Me.dGrid_ElementsRattachees.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGrid_ElementsRattachees.AutoGenerateColumns = False
    Me.dGrid_ElementsRattachees.DataSource = Me.dBindElementsRattaches
    Me.dGrid_ElementsRattachees.DisableContextMenu = False
    Me.dGrid_ElementsRattachees.DisableTopLeftMenu = False
    Me.dGrid_ElementsRattachees.Location = New System.Drawing.Point(8, 70)
    Me.dGrid_ElementsRattachees.MultiSelect = False
    Me.dGrid_ElementsRattachees.Name = "dGrid_ElementsRattachees"
    Me.dGrid_ElementsRattachees.ReadOnly = True
    Me.dGrid_ElementsRattachees.RowHeadersWidth = 20
    Me.dGrid_ElementsRattachees.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGrid_ElementsRattachees.Size = New System.Drawing.Size(726, 137)
    Me.dGrid_ElementsRattachees.TabIndex = 3
    '
    'dBindElementsRattaches
    '
    Me.dBindElementsRattaches.DataSource = GetType(Lordaren.Facturation.Objets.Cotisation)
    '
    'KryptonSplitContainer1
    '
    Me.KryptonSplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonSplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
    Me.KryptonSplitContainer1.Location = New System.Drawing.Point(3, 73)
    Me.KryptonSplitContainer1.Name = "KryptonSplitContainer1"
    Me.KryptonSplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'KryptonSplitContainer1.Panel1
    '
    Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.KryptonGroup1)
    '
    'KryptonSplitContainer1.Panel2
    '
    Me.KryptonSplitContainer1.Panel2.Controls.Add(Me.KryptonGroup2)
    Me.KryptonSplitContainer1.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
    Me.KryptonSplitContainer1.Size = New System.Drawing.Size(747, 453)
    Me.KryptonSplitContainer1.SplitterDistance = 227
    Me.KryptonSplitContainer1.TabIndex = 1
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(0, 0)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbAvecTitre)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
    Me.KryptonGroup1.Panel.Controls.Add(Me.btnAjouterTout)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbCampagne)
    Me.KryptonGroup1.Panel.Controls.Add(Me.lblElementDispo)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_AjouterLot)
    Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_ElementsDispo)
    Me.KryptonGroup1.Size = New System.Drawing.Size(747, 224)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 0
    '
    'cmbEspece
    '
    Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbEspece.Location = New System.Drawing.Point(138, 33)
    Me.cmbEspece.Name = "cmbEspece"
    Me.cmbEspece.Size = New System.Drawing.Size(118, 18)
    Me.cmbEspece.TabIndex = 10
    Me.cmbEspece.Titre = "Espèce"
    '
    'cmbAvecTitre
    '
    Me.cmbAvecTitre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbAvecTitre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbAvecTitre.Location = New System.Drawing.Point(522, 6)
    Me.cmbAvecTitre.Name = "cmbAvecTitre"
    Me.cmbAvecTitre.Size = New System.Drawing.Size(213, 18)
    Me.cmbAvecTitre.TabIndex = 6
    Me.cmbAvecTitre.Titre = "Cotisation faites en titre"
    '
    'cmbTypeCotisation
    '
    Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbTypeCotisation.Location = New System.Drawing.Point(261, 33)
    Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
    Me.cmbTypeCotisation.Size = New System.Drawing.Size(474, 18)
    Me.cmbTypeCotisation.TabIndex = 5
    Me.cmbTypeCotisation.Titre = "Type de cotisation"
    '
    'btnAjouterTout
    '
    Me.btnAjouterTout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnAjouterTout.Location = New System.Drawing.Point(261, 189)
    Me.btnAjouterTout.Name = "btnAjouterTout"
    Me.btnAjouterTout.Size = New System.Drawing.Size(295, 26)
    Me.btnAjouterTout.TabIndex = 4
    Me.btnAjouterTout.Values.Image = CType(resources.GetObject("btnAjouterTout.Values.Image"), System.Drawing.Image)
    Me.btnAjouterTout.Values.Text = "Transférer la dette CVO de toutes ces cotisations"
    '
    'cmbCampagne
    '
    Me.cmbCampagne.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbCampagne.DataBindings.Add(New System.Windows.Forms.Binding("Annee", Me.dBindBordereauATM, "Campagne", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.cmbCampagne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbCampagne.ListeEnabled = False
    Me.cmbCampagne.Location = New System.Drawing.Point(8, 33)
    Me.cmbCampagne.Name = "cmbCampagne"
    Me.cmbCampagne.Size = New System.Drawing.Size(120, 18)
    Me.cmbCampagne.TabIndex = 1
    Me.cmbCampagne.Titre = "Campagne"
    '
    'lblElementDispo
    '
    Me.lblElementDispo.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.lblElementDispo.Location = New System.Drawing.Point(3, 3)
    Me.lblElementDispo.Name = "lblElementDispo"
    Me.lblElementDispo.Size = New System.Drawing.Size(472, 24)
    Me.lblElementDispo.TabIndex = 0
    Me.lblElementDispo.Values.Text = "Liste des cotisations avec dette CVO à transférer à l'ATM"
    '
    'KryptonGroup2
    '
    Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup2.Location = New System.Drawing.Point(0, 3)
    Me.KryptonGroup2.Name = "KryptonGroup2"
    '
    'KryptonGroup2.Panel
    '
    Me.KryptonGroup2.Panel.Controls.Add(Me.btnRetirerTout)
    Me.KryptonGroup2.Panel.Controls.Add(Me.lblElementRattaches)
    Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_ElementsRattachees)
    Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_RetirerLot)
    Me.KryptonGroup2.Size = New System.Drawing.Size(747, 218)
    Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup2.StateCommon.Border.Rounding = 7
    Me.KryptonGroup2.TabIndex = 0
    '
    'btnRetirerTout
    '
    Me.btnRetirerTout.Location = New System.Drawing.Point(261, 29)
    Me.btnRetirerTout.Name = "btnRetirerTout"
    Me.btnRetirerTout.Size = New System.Drawing.Size(295, 26)
    Me.btnRetirerTout.TabIndex = 2
    Me.btnRetirerTout.Values.Image = CType(resources.GetObject("btnRetirerTout.Values.Image"), System.Drawing.Image)
    Me.btnRetirerTout.Values.Text = "Réintégrer la dette CVO de toutes ces cotisations"
    '
    'lblElementRattaches
    '
    Me.lblElementRattaches.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.lblElementRattaches.Location = New System.Drawing.Point(3, 3)
    Me.lblElementRattaches.Name = "lblElementRattaches"
    Me.lblElementRattaches.Size = New System.Drawing.Size(603, 24)
    Me.lblElementRattaches.TabIndex = 0
    Me.lblElementRattaches.Values.Text = "Liste des cotisations avec dette CVO transférée à l'ATM par ce bordereau"
    '
    'KryptonGroup3
    '
    Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup3.Location = New System.Drawing.Point(3, 6)
    Me.KryptonGroup3.Name = "KryptonGroup3"
    '
    'KryptonGroup3.Panel
    '
    Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_Annuler)
    Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_Enregistrer)
    Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
    Me.KryptonGroup3.Panel.Controls.Add(Me.Txt_NumLot)
    Me.KryptonGroup3.Size = New System.Drawing.Size(747, 64)
    Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup3.StateCommon.Border.Rounding = 7
    Me.KryptonGroup3.TabIndex = 0
    '
    'Btn_Annuler
    '
    Me.Btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Annuler.Location = New System.Drawing.Point(405, 30)
    Me.Btn_Annuler.Name = "Btn_Annuler"
    Me.Btn_Annuler.Size = New System.Drawing.Size(158, 25)
    Me.Btn_Annuler.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.Btn_Annuler.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.Btn_Annuler.TabIndex = 4
    Me.Btn_Annuler.Values.Image = CType(resources.GetObject("Btn_Annuler.Values.Image"), System.Drawing.Image)
    Me.Btn_Annuler.Values.Text = "Annuler les modifications"
    '
    'Btn_Enregistrer
    '
    Me.Btn_Enregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Enregistrer.Location = New System.Drawing.Point(568, 30)
    Me.Btn_Enregistrer.Name = "Btn_Enregistrer"
    Me.Btn_Enregistrer.Size = New System.Drawing.Size(170, 25)
    Me.Btn_Enregistrer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.Btn_Enregistrer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.Btn_Enregistrer.TabIndex = 3
    Me.Btn_Enregistrer.Values.Image = CType(resources.GetObject("Btn_Enregistrer.Values.Image"), System.Drawing.Image)
    Me.Btn_Enregistrer.Values.Text = "Enregistrer les modifications"
    '
    'KryptonLabel3
    '
    Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel3.Name = "KryptonLabel3"
    Me.KryptonLabel3.Size = New System.Drawing.Size(563, 24)
    Me.KryptonLabel3.TabIndex = 0
    Me.KryptonLabel3.Values.Text = "Caractéristiques du bordereau de transfert de dette à l'ATM en cours"
    '
    'DetailBodereauTransDetteAtm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(753, 551)
    Me.Controls.Add(Me.KryptonGroup3)
    Me.Controls.Add(Me.KryptonSplitContainer1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(761, 585)
    Me.Name = "DetailBodereauTransDetteAtm"
    Me.ShowStatusStrip = True
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Bordereau transfert dette ATM - Mise à jour des cotisations rattachées"
    Me.Controls.SetChildIndex(Me.KryptonSplitContainer1, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
    CType(Me.dBindBordereauATM, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Txt_NumLot, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dGrid_ElementsDispo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindElementsDispo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dGrid_ElementsRattachees, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindElementsRattaches, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonSplitContainer1.Panel1.ResumeLayout(False)
    CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonSplitContainer1.Panel2.ResumeLayout(False)
    CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonSplitContainer1.ResumeLayout(False)
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbAvecTitre, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbCampagne, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.Panel.ResumeLayout(False)
    Me.KryptonGroup2.Panel.PerformLayout()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.ResumeLayout(False)
    CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup3.Panel.ResumeLayout(False)
    Me.KryptonGroup3.Panel.PerformLayout()
    CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup3.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
    Private WithEvents dBindElementsDispo As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_ElementsDispo As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_AjouterLot As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_ElementsRattachees As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindElementsRattaches As System.Windows.Forms.BindingSource
    Private WithEvents dBindBordereauATM As System.Windows.Forms.BindingSource
    Private WithEvents Txt_NumLot As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_RetirerLot As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents lblElementDispo As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblElementRattaches As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbCampagne As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnAjouterTout As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnRetirerTout As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbAvecTitre As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
End Class
End Namespace
