Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsDesigner", "1.0.0.0")> _
Partial Public NotInheritable Class DetailLotPaiements
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailLotPaiements))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Txt_DtCreation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.dBind_Lot = New System.Windows.Forms.BindingSource(Me.components)
        Me.Txt_NumLot = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_SupprimerCde = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_AjouterLot = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmbNewCde = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Btn_New = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_FacturesEnCours = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Col_NumCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibelleAnnee = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibelleNumeroCommande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibelleTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBindFacturesEnCours = New System.Windows.Forms.BindingSource(Me.components)
        Me.Txt_NbPaiements = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TotalTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_Down = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Up = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_RetirerLot = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_RecusRattachees = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBind_RecusRattachees = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.btnViewCommande = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlCampagne = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.cmbCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.Txt_DtCreation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Lot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NumLot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbNewCde, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_FacturesEnCours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindFacturesEnCours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NbPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TotalTTC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_RecusRattachees, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_RecusRattachees, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'Txt_DtCreation
        '
        Me.Txt_DtCreation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.Txt_DtCreation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_Lot, "DateCreation", True))
        Me.Txt_DtCreation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_DtCreation.LabelText = "Dt. création"
        Me.Txt_DtCreation.Location = New System.Drawing.Point(136, 33)
        Me.Txt_DtCreation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.Txt_DtCreation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.Txt_DtCreation.Name = "Txt_DtCreation"
        Me.Txt_DtCreation.ReadOnly = True
        Me.Txt_DtCreation.Size = New System.Drawing.Size(150, 18)
        Me.Txt_DtCreation.TabIndex = 13
        Me.Txt_DtCreation.TabStop = False
        '
        'dBind_Lot
        '
        Me.dBind_Lot.DataSource = GetType(Lordaren.Facturation.Objets.LotPaiements)
        '
        'Txt_NumLot
        '
        Me.Txt_NumLot.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.Txt_NumLot.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Lot, "LibelleNumeroLotComplet", True))
        Me.Txt_NumLot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NumLot.LabelText = "N° lot"
        Me.Txt_NumLot.Location = New System.Drawing.Point(8, 33)
        Me.Txt_NumLot.MaxLength = 32767
        Me.Txt_NumLot.Name = "Txt_NumLot"
        Me.Txt_NumLot.ReadOnly = True
        Me.Txt_NumLot.Size = New System.Drawing.Size(122, 19)
        Me.Txt_NumLot.TabIndex = 11
        Me.Txt_NumLot.TabStop = False
        Me.Txt_NumLot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NumLot.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(664, 16)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 5
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_SupprimerCde
        '
        Me.Btn_SupprimerCde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerCde.Location = New System.Drawing.Point(575, 190)
        Me.Btn_SupprimerCde.Name = "Btn_SupprimerCde"
        Me.Btn_SupprimerCde.Size = New System.Drawing.Size(159, 26)
        Me.Btn_SupprimerCde.TabIndex = 18
        Me.Btn_SupprimerCde.Values.Image = CType(resources.GetObject("Btn_SupprimerCde.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerCde.Values.Text = "Suppr. cette commande"
        '
        'Btn_AjouterLot
        '
        Me.Btn_AjouterLot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_AjouterLot.Location = New System.Drawing.Point(8, 189)
        Me.Btn_AjouterLot.Name = "Btn_AjouterLot"
        Me.Btn_AjouterLot.Size = New System.Drawing.Size(96, 26)
        Me.Btn_AjouterLot.TabIndex = 17
        Me.Btn_AjouterLot.Values.Image = CType(resources.GetObject("Btn_AjouterLot.Values.Image"), System.Drawing.Image)
        Me.Btn_AjouterLot.Values.Text = "Ajouter au lot"
        '
        'cmbNewCde
        '
        Me.cmbNewCde.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbNewCde.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.cmbNewCde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNewCde.Location = New System.Drawing.Point(110, 192)
        Me.cmbNewCde.Name = "cmbNewCde"
        Me.cmbNewCde.Size = New System.Drawing.Size(393, 18)
        Me.cmbNewCde.TabIndex = 15
        Me.cmbNewCde.Titre = "Nouvelle commande"
        '
        'Btn_New
        '
        Me.Btn_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_New.Location = New System.Drawing.Point(509, 189)
        Me.Btn_New.Name = "Btn_New"
        Me.Btn_New.Size = New System.Drawing.Size(60, 26)
        Me.Btn_New.TabIndex = 16
        Me.Btn_New.Values.Image = CType(resources.GetObject("Btn_New.Values.Image"), System.Drawing.Image)
        Me.Btn_New.Values.Text = "Créer"
        '
        'dGrid_FacturesEnCours
        '
        Me.dGrid_FacturesEnCours.AllowUserToAddRows = False
        Me.dGrid_FacturesEnCours.AllowUserToDeleteRows = False
        Me.dGrid_FacturesEnCours.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_FacturesEnCours.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_FacturesEnCours.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_FacturesEnCours.AutoGenerateColumns = False
        Me.dGrid_FacturesEnCours.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NumCheptel, Me.Col_TotalTtc, Me.Col_Nom, Me.Col_Commune, Me.Col_LibelleAnnee, Me.Col_LibelleNumeroCommande, Me.Col_LibelleTypePrestation})
        Me.dGrid_FacturesEnCours.DataSource = Me.dBindFacturesEnCours
        Me.dGrid_FacturesEnCours.DisableContextMenu = False
        Me.dGrid_FacturesEnCours.DisableTopLeftMenu = False
        Me.dGrid_FacturesEnCours.Location = New System.Drawing.Point(8, 60)
        Me.dGrid_FacturesEnCours.MultiSelect = False
        Me.dGrid_FacturesEnCours.Name = "dGrid_FacturesEnCours"
        Me.dGrid_FacturesEnCours.ReadOnly = True
        Me.dGrid_FacturesEnCours.RowHeadersWidth = 20
        Me.dGrid_FacturesEnCours.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_FacturesEnCours.Size = New System.Drawing.Size(726, 126)
        Me.dGrid_FacturesEnCours.TabIndex = 1
        '
        'Col_NumCheptel
        '
        Me.Col_NumCheptel.DataPropertyName = "IdentifiantTiers"
        Me.Col_NumCheptel.FillWeight = 60.0!
        Me.Col_NumCheptel.Frozen = True
        Me.Col_NumCheptel.HeaderText = "Tiers"
        Me.Col_NumCheptel.Name = "Col_NumCheptel"
        Me.Col_NumCheptel.ReadOnly = True
        Me.Col_NumCheptel.Width = 60
        '
        'Col_TotalTtc
        '
        Me.Col_TotalTtc.DataPropertyName = "LibelleTotalTtc"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_TotalTtc.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_TotalTtc.FillWeight = 80.0!
        Me.Col_TotalTtc.HeaderText = "Tot. TTC"
        Me.Col_TotalTtc.Name = "Col_TotalTtc"
        Me.Col_TotalTtc.ReadOnly = True
        Me.Col_TotalTtc.Width = 80
        '
        'Col_Nom
        '
        Me.Col_Nom.DataPropertyName = "DenominationTiers"
        Me.Col_Nom.FillWeight = 190.0!
        Me.Col_Nom.HeaderText = "Nom"
        Me.Col_Nom.Name = "Col_Nom"
        Me.Col_Nom.ReadOnly = True
        Me.Col_Nom.Width = 190
        '
        'Col_Commune
        '
        Me.Col_Commune.DataPropertyName = "CommuneTiers"
        Me.Col_Commune.HeaderText = "Commune"
        Me.Col_Commune.Name = "Col_Commune"
        Me.Col_Commune.ReadOnly = True
        '
        'Col_LibelleAnnee
        '
        Me.Col_LibelleAnnee.DataPropertyName = "LibelleAnnee"
        Me.Col_LibelleAnnee.FillWeight = 40.0!
        Me.Col_LibelleAnnee.HeaderText = "An."
        Me.Col_LibelleAnnee.Name = "Col_LibelleAnnee"
        Me.Col_LibelleAnnee.ReadOnly = True
        Me.Col_LibelleAnnee.Width = 40
        '
        'Col_LibelleNumeroCommande
        '
        Me.Col_LibelleNumeroCommande.DataPropertyName = "LibelleNumCommandeComplet"
        Me.Col_LibelleNumeroCommande.FillWeight = 50.0!
        Me.Col_LibelleNumeroCommande.HeaderText = "N°"
        Me.Col_LibelleNumeroCommande.Name = "Col_LibelleNumeroCommande"
        Me.Col_LibelleNumeroCommande.ReadOnly = True
        Me.Col_LibelleNumeroCommande.Width = 50
        '
        'Col_LibelleTypePrestation
        '
        Me.Col_LibelleTypePrestation.DataPropertyName = "LibelleTypePrestation"
        Me.Col_LibelleTypePrestation.FillWeight = 170.0!
        Me.Col_LibelleTypePrestation.HeaderText = "Type de prestation"
        Me.Col_LibelleTypePrestation.Name = "Col_LibelleTypePrestation"
        Me.Col_LibelleTypePrestation.ReadOnly = True
        Me.Col_LibelleTypePrestation.Width = 170
        '
        'dBindFacturesEnCours
        '
        Me.dBindFacturesEnCours.DataSource = GetType(Lordaren.Facturation.Objets.Facture)
        '
        'Txt_NbPaiements
        '
        Me.Txt_NbPaiements.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.Txt_NbPaiements.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Lot, "NombrePaiements", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Txt_NbPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NbPaiements.LabelText = "Nb. paiements"
        Me.Txt_NbPaiements.Location = New System.Drawing.Point(279, 33)
        Me.Txt_NbPaiements.MaxLength = 32767
        Me.Txt_NbPaiements.Name = "Txt_NbPaiements"
        Me.Txt_NbPaiements.ReadOnly = True
        Me.Txt_NbPaiements.Size = New System.Drawing.Size(132, 19)
        Me.Txt_NbPaiements.TabIndex = 23
        Me.Txt_NbPaiements.TabStop = False
        Me.Txt_NbPaiements.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NbPaiements.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TotalTTC
        '
        Me.Txt_TotalTTC.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.Txt_TotalTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Lot, "TotalTTC", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
        Me.Txt_TotalTTC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TotalTTC.LabelText = "Total TTC"
        Me.Txt_TotalTTC.Location = New System.Drawing.Point(110, 33)
        Me.Txt_TotalTTC.MaxLength = 32767
        Me.Txt_TotalTTC.Name = "Txt_TotalTTC"
        Me.Txt_TotalTTC.ReadOnly = True
        Me.Txt_TotalTTC.Size = New System.Drawing.Size(163, 19)
        Me.Txt_TotalTTC.TabIndex = 21
        Me.Txt_TotalTTC.TabStop = False
        Me.Txt_TotalTTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_TotalTTC.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_Down
        '
        Me.Btn_Down.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Down.Location = New System.Drawing.Point(709, 130)
        Me.Btn_Down.Name = "Btn_Down"
        Me.Btn_Down.Size = New System.Drawing.Size(25, 29)
        Me.Btn_Down.TabIndex = 20
        Me.Btn_Down.Values.Image = CType(resources.GetObject("Btn_Down.Values.Image"), System.Drawing.Image)
        Me.Btn_Down.Values.Text = ""
        '
        'Btn_Up
        '
        Me.Btn_Up.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Up.Location = New System.Drawing.Point(709, 94)
        Me.Btn_Up.Name = "Btn_Up"
        Me.Btn_Up.Size = New System.Drawing.Size(25, 29)
        Me.Btn_Up.TabIndex = 19
        Me.Btn_Up.Values.Image = CType(resources.GetObject("Btn_Up.Values.Image"), System.Drawing.Image)
        Me.Btn_Up.Values.Text = ""
        '
        'Btn_RetirerLot
        '
        Me.Btn_RetirerLot.Location = New System.Drawing.Point(8, 29)
        Me.Btn_RetirerLot.Name = "Btn_RetirerLot"
        Me.Btn_RetirerLot.Size = New System.Drawing.Size(96, 26)
        Me.Btn_RetirerLot.TabIndex = 18
        Me.Btn_RetirerLot.Values.Image = CType(resources.GetObject("Btn_RetirerLot.Values.Image"), System.Drawing.Image)
        Me.Btn_RetirerLot.Values.Text = "Retirer du lot"
        '
        'dGrid_RecusRattachees
        '
        Me.dGrid_RecusRattachees.AllowUserToAddRows = False
        Me.dGrid_RecusRattachees.AllowUserToDeleteRows = False
        Me.dGrid_RecusRattachees.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_RecusRattachees.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dGrid_RecusRattachees.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_RecusRattachees.AutoGenerateColumns = False
        Me.dGrid_RecusRattachees.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn7})
        Me.dGrid_RecusRattachees.DataSource = Me.dBind_RecusRattachees
        Me.dGrid_RecusRattachees.DisableContextMenu = False
        Me.dGrid_RecusRattachees.DisableTopLeftMenu = False
        Me.dGrid_RecusRattachees.Location = New System.Drawing.Point(8, 70)
        Me.dGrid_RecusRattachees.MultiSelect = False
        Me.dGrid_RecusRattachees.Name = "dGrid_RecusRattachees"
        Me.dGrid_RecusRattachees.ReadOnly = True
        Me.dGrid_RecusRattachees.RowHeadersWidth = 20
        Me.dGrid_RecusRattachees.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_RecusRattachees.Size = New System.Drawing.Size(695, 137)
        Me.dGrid_RecusRattachees.TabIndex = 1
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "OrdreLotPaiements"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn6.FillWeight = 30.0!
        Me.DataGridViewTextBoxColumn6.Frozen = True
        Me.DataGridViewTextBoxColumn6.HeaderText = "N°"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 30
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "IdentifiantTiers"
        Me.DataGridViewTextBoxColumn1.FillWeight = 60.0!
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "Tiers"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "LibelleTotalTtc"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn8.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn8.HeaderText = "Tot. TTC"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 80
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "DenominationTiers"
        Me.DataGridViewTextBoxColumn3.FillWeight = 190.0!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Nom"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 190
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "CommuneTiers"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Commune"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "LibelleAnnee"
        Me.DataGridViewTextBoxColumn5.FillWeight = 40.0!
        Me.DataGridViewTextBoxColumn5.HeaderText = "An."
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 40
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "LibelleTypePrestation"
        Me.DataGridViewTextBoxColumn7.FillWeight = 170.0!
        Me.DataGridViewTextBoxColumn7.HeaderText = "Type de prestation"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 170
        '
        'dBind_RecusRattachees
        '
        Me.dBind_RecusRattachees.DataMember = "Factures"
        Me.dBind_RecusRattachees.DataSource = Me.dBind_Lot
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
        Me.KryptonSplitContainer1.TabIndex = 6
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
        Me.KryptonGroup1.Panel.Controls.Add(Me.btnViewCommande)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlCampagne)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbCategorie)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_SupprimerCde)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_AjouterLot)
        Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_FacturesEnCours)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbNewCde)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_New)
        Me.KryptonGroup1.Size = New System.Drawing.Size(747, 224)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'btnViewCommande
        '
        Me.btnViewCommande.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewCommande.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewCommande.Location = New System.Drawing.Point(609, 29)
        Me.btnViewCommande.Name = "btnViewCommande"
        Me.btnViewCommande.Size = New System.Drawing.Size(125, 26)
        Me.btnViewCommande.TabIndex = 19
        Me.btnViewCommande.Values.Image = CType(resources.GetObject("btnViewCommande.Values.Image"), System.Drawing.Image)
        Me.btnViewCommande.Values.Text = "Détail commande"
        '
        'ctlCampagne
        '
        Me.ctlCampagne.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.ctlCampagne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlCampagne.Location = New System.Drawing.Point(8, 33)
        Me.ctlCampagne.Name = "ctlCampagne"
        Me.ctlCampagne.Size = New System.Drawing.Size(120, 18)
        Me.ctlCampagne.TabIndex = 16
        Me.ctlCampagne.Titre = "Campagne"
        '
        'cmbCategorie
        '
        Me.cmbCategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCategorie.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Uniform
        Me.cmbCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCategorie.Location = New System.Drawing.Point(131, 33)
        Me.cmbCategorie.Name = "cmbCategorie"
        Me.cmbCategorie.Size = New System.Drawing.Size(372, 18)
        Me.cmbCategorie.TabIndex = 16
        Me.cmbCategorie.Titre = "Type de prestation"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(355, 24)
        Me.KryptonLabel2.TabIndex = 1
        Me.KryptonLabel2.Values.Text = "Liste des commandes rattachables à ce lot"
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
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Txt_NbPaiements)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_RecusRattachees)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_RetirerLot)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Txt_TotalTTC)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Up)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Down)
        Me.KryptonGroup2.Size = New System.Drawing.Size(747, 218)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(287, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Liste des reçus rattachées à ce lot"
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
        Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Txt_DtCreation)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Txt_NumLot)
        Me.KryptonGroup3.Size = New System.Drawing.Size(747, 64)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 7
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(372, 24)
        Me.KryptonLabel3.TabIndex = 15
        Me.KryptonLabel3.Values.Text = "Caratéristiques du lot de paiements en cours"
        '
        'DetailLotPaiements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(753, 551)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonSplitContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(761, 585)
        Me.Name = "DetailLotPaiements"
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lot de paiements - Mise à jour des commandes rattachées"
        Me.Controls.SetChildIndex(Me.KryptonSplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.Txt_DtCreation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Lot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NumLot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbNewCde, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_FacturesEnCours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindFacturesEnCours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NbPaiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TotalTTC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_RecusRattachees, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_RecusRattachees, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCategorie, System.ComponentModel.ISupportInitialize).EndInit()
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
    Private WithEvents dBindFacturesEnCours As System.Windows.Forms.BindingSource
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_FacturesEnCours As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents cmbNewCde As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Btn_New As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_AjouterLot As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_RecusRattachees As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBind_RecusRattachees As System.Windows.Forms.BindingSource
    Private WithEvents dBind_Lot As System.Windows.Forms.BindingSource
    Private WithEvents Txt_DtCreation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Txt_NumLot As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_RetirerLot As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Up As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Down As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Txt_NbPaiements As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TotalTTC As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_SupprimerCde As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbCategorie As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents ctlCampagne As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents btnViewCommande As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Col_NumCheptel As DataGridViewTextBoxColumn
    Private WithEvents Col_TotalTtc As DataGridViewTextBoxColumn
    Private WithEvents Col_Nom As DataGridViewTextBoxColumn
    Private WithEvents Col_Commune As DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleAnnee As DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleNumeroCommande As DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleTypePrestation As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
End Class
End Namespace
