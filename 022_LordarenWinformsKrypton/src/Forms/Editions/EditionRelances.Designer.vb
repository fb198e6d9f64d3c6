Namespace Forms.Editions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class EditionRelances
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditionRelances))
        Me.Combo_Document = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.dBind_Courrier = New System.Windows.Forms.BindingSource(Me.components)
        Me.Lbl_Document = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Txt_NbJours = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.Lbl_NbJours = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Txt_MaxElev = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.Lbl_MaxElev = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Grid_Eleveur = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.Col_Select = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBind_Elements = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector
        Me.CtlOrganisme_Organisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton
        CType(Me.Combo_Document, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Courrier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid_Eleveur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Elements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CtlOrganisme_Organisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Combo_Document
        '
        Me.Combo_Document.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Document.BackColor = System.Drawing.Color.White
        Me.Combo_Document.DataSource = Me.dBind_Courrier
        Me.Combo_Document.DisplayMember = "Titre"
        Me.Combo_Document.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Document.DropDownWidth = 386
        Me.Combo_Document.Location = New System.Drawing.Point(57, 46)
        Me.Combo_Document.Name = "Combo_Document"
        Me.Combo_Document.Size = New System.Drawing.Size(386, 18)
        Me.Combo_Document.TabIndex = 9
        Me.Combo_Document.ValueMember = "IdEdition"
        '
        'dBind_Courrier
        '
        Me.dBind_Courrier.DataSource = GetType(GallaTor.Objets.Editions.BaseModeleEdition)
        '
        'Lbl_Document
        '
        Me.Lbl_Document.Location = New System.Drawing.Point(5, 48)
        Me.Lbl_Document.Name = "Lbl_Document"
        Me.Lbl_Document.Size = New System.Drawing.Size(51, 16)
        Me.Lbl_Document.TabIndex = 8
        Me.Lbl_Document.Values.Text = "Courrier"
        '
        'Txt_NbJours
        '
        Me.Txt_NbJours.Location = New System.Drawing.Point(516, 14)
        Me.Txt_NbJours.MaxLength = 4
        Me.Txt_NbJours.Name = "Txt_NbJours"
        Me.Txt_NbJours.Size = New System.Drawing.Size(28, 17)
        Me.Txt_NbJours.TabIndex = 7
        Me.Txt_NbJours.Text = "30"
        Me.Txt_NbJours.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_NbJours
        '
        Me.Lbl_NbJours.Location = New System.Drawing.Point(414, 16)
        Me.Lbl_NbJours.Name = "Lbl_NbJours"
        Me.Lbl_NbJours.Size = New System.Drawing.Size(93, 16)
        Me.Lbl_NbJours.TabIndex = 6
        Me.Lbl_NbJours.Values.Text = "Nb jours relance"
        '
        'Txt_MaxElev
        '
        Me.Txt_MaxElev.Location = New System.Drawing.Point(369, 14)
        Me.Txt_MaxElev.MaxLength = 4
        Me.Txt_MaxElev.Name = "Txt_MaxElev"
        Me.Txt_MaxElev.Size = New System.Drawing.Size(39, 17)
        Me.Txt_MaxElev.TabIndex = 5
        Me.Txt_MaxElev.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_MaxElev
        '
        Me.Lbl_MaxElev.Location = New System.Drawing.Point(265, 16)
        Me.Lbl_MaxElev.Name = "Lbl_MaxElev"
        Me.Lbl_MaxElev.Size = New System.Drawing.Size(98, 16)
        Me.Lbl_MaxElev.TabIndex = 4
        Me.Lbl_MaxElev.Values.Text = "Nb max. éleveurs"
        '
        'Grid_Eleveur
        '
        Me.Grid_Eleveur.AllowUserToAddRows = False
        Me.Grid_Eleveur.AllowUserToDeleteRows = False
        Me.Grid_Eleveur.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.Grid_Eleveur.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid_Eleveur.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid_Eleveur.AutoGenerateColumns = False
        Me.Grid_Eleveur.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid_Eleveur.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Select, Me.Col_NumTiers, Me.Col_Nom, Me.Col_Commune})
        Me.Grid_Eleveur.DataSource = Me.dBind_Elements
        Me.Grid_Eleveur.DisableContextMenu = False
        Me.Grid_Eleveur.DisableTopLeftMenu = False
        Me.Grid_Eleveur.Location = New System.Drawing.Point(7, 33)
        Me.Grid_Eleveur.MultiSelect = False
        Me.Grid_Eleveur.Name = "Grid_Eleveur"
        Me.Grid_Eleveur.RowHeadersVisible = False
        Me.Grid_Eleveur.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid_Eleveur.Size = New System.Drawing.Size(537, 235)
        Me.Grid_Eleveur.TabIndex = 1
        '
        'Col_Select
        '
        Me.Col_Select.DataPropertyName = "Selected"
        Me.Col_Select.FillWeight = 20.0!
        Me.Col_Select.HeaderText = "*"
        Me.Col_Select.Name = "Col_Select"
        Me.Col_Select.Width = 20
        '
        'Col_NumTiers
        '
        Me.Col_NumTiers.DataPropertyName = "IdentifiantTiers"
        Me.Col_NumTiers.HeaderText = "N° tiers"
        Me.Col_NumTiers.Name = "Col_NumTiers"
        Me.Col_NumTiers.ReadOnly = True
        '
        'Col_Nom
        '
        Me.Col_Nom.DataPropertyName = "DenominationTiers"
        Me.Col_Nom.FillWeight = 220.0!
        Me.Col_Nom.HeaderText = "Nom"
        Me.Col_Nom.Name = "Col_Nom"
        Me.Col_Nom.ReadOnly = True
        Me.Col_Nom.Width = 220
        '
        'Col_Commune
        '
        Me.Col_Commune.DataPropertyName = "CommuneTiers"
        Me.Col_Commune.FillWeight = 180.0!
        Me.Col_Commune.HeaderText = "Commune"
        Me.Col_Commune.Name = "Col_Commune"
        Me.Col_Commune.ReadOnly = True
        Me.Col_Commune.Width = 180
        '
        'dBind_Elements
        '
        Me.dBind_Elements.AllowNew = False
        Me.dBind_Elements.DataSource = GetType(GallaTor.UI.Core.ITiersInformation)
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(12, 2)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.CtlOrganisme_Organisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_MaxElev)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Combo_Document)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Txt_MaxElev)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_NbJours)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_Document)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Txt_NbJours)
        Me.KryptonGroup1.Size = New System.Drawing.Size(562, 84)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(160, 14)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(100, 20)
        Me.ctlAnnee.TabIndex = 12
        '
        'CtlOrganisme_Organisme
        '
        Me.CtlOrganisme_Organisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.CtlOrganisme_Organisme.Comptabilite = Nothing
        Me.CtlOrganisme_Organisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlOrganisme_Organisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.CtlOrganisme_Organisme.Location = New System.Drawing.Point(7, 14)
        Me.CtlOrganisme_Organisme.MinimumSize = New System.Drawing.Size(103, 20)
        Me.CtlOrganisme_Organisme.Name = "CtlOrganisme_Organisme"
        Me.CtlOrganisme_Organisme.Organisme = Nothing
        Me.CtlOrganisme_Organisme.Size = New System.Drawing.Size(147, 21)
        Me.CtlOrganisme_Organisme.TabIndex = 11
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Rechercher.Location = New System.Drawing.Point(452, 44)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(92, 25)
        Me.Btn_Rechercher.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Rechercher.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Rechercher.TabIndex = 10
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(12, 92)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Grid_Eleveur)
        Me.KryptonGroup2.Panel.Controls.Add(Me.MultiSel_Liste)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Print)
        Me.KryptonGroup2.Size = New System.Drawing.Size(562, 316)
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
        Me.KryptonLabel1.Size = New System.Drawing.Size(249, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Liste des éléments à relancer"
        '
        'MultiSel_Liste
        '
        Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiSel_Liste.Location = New System.Drawing.Point(7, 274)
        Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.Name = "MultiSel_Liste"
        Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.TabIndex = 2
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(468, 276)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(76, 25)
        Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Fermer.TabIndex = 4
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_Print
        '
        Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Print.Location = New System.Drawing.Point(354, 276)
        Me.Btn_Print.Name = "Btn_Print"
        Me.Btn_Print.Size = New System.Drawing.Size(108, 25)
        Me.Btn_Print.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Print.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Print.TabIndex = 3
        Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
        Me.Btn_Print.Values.Text = "Lancer l'édition"
        '
        'EditionRelances
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(580, 435)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditionRelances"
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Editions IPG - Edition des relances"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.Combo_Document, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Courrier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid_Eleveur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Elements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CtlOrganisme_Organisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Txt_MaxElev As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Lbl_MaxElev As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Txt_NbJours As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Lbl_NbJours As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Grid_Eleveur As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents dBind_Courrier As System.Windows.Forms.BindingSource
    Friend WithEvents Combo_Document As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents Lbl_Document As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents dBind_Elements As System.Windows.Forms.BindingSource
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents CtlOrganisme_Organisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents Col_Select As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Commune As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
