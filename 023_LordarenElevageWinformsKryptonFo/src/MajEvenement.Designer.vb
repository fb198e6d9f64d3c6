<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MajEvenement
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(MajEvenement))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        btnNewManif = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnEffacerManif = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnSupprManif = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnModifManif = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnAddManif = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        txtNomManifestation = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        dBindMajManifestation = New BindingSource(components)
        dGridManifestations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        colDate = New DataGridViewTextBoxColumn()
        colNom = New DataGridViewTextBoxColumn()
        NombreCriteres = New DataGridViewTextBoxColumn()
        colBtnCriteres = New GallaTor.Winforms.Krypton.Controls.DataGridViewEnhancedButtonColumn()
        dBindListeManifestations = New BindingSource(components)
        KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        txtDtManifestation = New GallaTor.Winforms.Krypton.Controls.DateSelector()
        KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(ctlAnnee, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindMajManifestation, ComponentModel.ISupportInitialize).BeginInit()
        CType(dGridManifestations, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindListeManifestations, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup1.Panel.SuspendLayout()
        KryptonGroup1.SuspendLayout()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup2.Panel.SuspendLayout()
        KryptonGroup2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(561, 22)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(69, 26)
        Btn_Fermer.TabIndex = 6
        Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Image)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' ctlAnnee
        ' 
        ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ToolbarButtons
        ctlAnnee.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlAnnee.Location = New Point(4, 33)
        ctlAnnee.Name = "ctlAnnee"
        ctlAnnee.Size = New Size(100, 20)
        ctlAnnee.TabIndex = 7
        ' 
        ' btnNewManif
        ' 
        btnNewManif.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnNewManif.Location = New Point(6, 205)
        btnNewManif.Name = "btnNewManif"
        btnNewManif.Size = New Size(24, 26)
        btnNewManif.TabIndex = 1
        btnNewManif.Values.Image = CType(resources.GetObject("btnNewManif.Values.Image"), Image)
        ' 
        ' btnEffacerManif
        ' 
        btnEffacerManif.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnEffacerManif.Enabled = False
        btnEffacerManif.Location = New Point(602, 205)
        btnEffacerManif.Name = "btnEffacerManif"
        btnEffacerManif.Size = New Size(24, 26)
        btnEffacerManif.TabIndex = 7
        btnEffacerManif.Values.Image = CType(resources.GetObject("btnEffacerManif.Values.Image"), Image)
        ' 
        ' btnSupprManif
        ' 
        btnSupprManif.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSupprManif.Enabled = False
        btnSupprManif.Location = New Point(571, 205)
        btnSupprManif.Name = "btnSupprManif"
        btnSupprManif.Size = New Size(24, 26)
        btnSupprManif.TabIndex = 6
        btnSupprManif.Values.Image = CType(resources.GetObject("btnSupprManif.Values.Image"), Image)
        ' 
        ' btnModifManif
        ' 
        btnModifManif.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnModifManif.Enabled = False
        btnModifManif.Location = New Point(540, 205)
        btnModifManif.Name = "btnModifManif"
        btnModifManif.Size = New Size(24, 26)
        btnModifManif.TabIndex = 5
        btnModifManif.Values.Image = CType(resources.GetObject("btnModifManif.Values.Image"), Image)
        ' 
        ' btnAddManif
        ' 
        btnAddManif.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAddManif.Enabled = False
        btnAddManif.Location = New Point(509, 205)
        btnAddManif.Name = "btnAddManif"
        btnAddManif.Size = New Size(24, 26)
        btnAddManif.TabIndex = 4
        btnAddManif.Values.Image = CType(resources.GetObject("btnAddManif.Values.Image"), Image)
        ' 
        ' txtNomManifestation
        ' 
        txtNomManifestation.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtNomManifestation.DataBindings.Add(New Binding("Text", dBindMajManifestation, "Titre", True))
        txtNomManifestation.Location = New Point(127, 208)
        txtNomManifestation.MaxLength = 60
        txtNomManifestation.Name = "txtNomManifestation"
        txtNomManifestation.Size = New Size(375, 17)
        txtNomManifestation.TabIndex = 3
        ' 
        ' dBindMajManifestation
        ' 
        dBindMajManifestation.DataSource = GetType(Objets.ManifElevage.Evenement)
        ' 
        ' dGridManifestations
        ' 
        dGridManifestations.AllowUserToAddRows = False
        dGridManifestations.AllowUserToDeleteRows = False
        dGridManifestations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = Color.White
        DataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = Color.White
        dGridManifestations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        dGridManifestations.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGridManifestations.AutoGenerateColumns = False
        dGridManifestations.Columns.AddRange(New DataGridViewColumn() {colDate, colNom, NombreCriteres, colBtnCriteres})
        dGridManifestations.DataSource = dBindListeManifestations
        dGridManifestations.DisableContextMenu = False
        dGridManifestations.DisableTopLeftMenu = False
        dGridManifestations.Location = New Point(6, 33)
        dGridManifestations.Name = "dGridManifestations"
        dGridManifestations.ReadOnly = True
        dGridManifestations.RowHeadersWidth = 20
        dGridManifestations.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGridManifestations.Size = New Size(620, 167)
        dGridManifestations.TabIndex = 0
        ' 
        ' colDate
        ' 
        colDate.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colDate.DataPropertyName = "DateManifestation"
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        colDate.DefaultCellStyle = DataGridViewCellStyle2
        colDate.HeaderText = "Date"
        colDate.Name = "colDate"
        colDate.ReadOnly = True
        colDate.Width = 59
        ' 
        ' colNom
        ' 
        colNom.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colNom.DataPropertyName = "Titre"
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft
        colNom.DefaultCellStyle = DataGridViewCellStyle3
        colNom.HeaderText = "Titre de la manifestation"
        colNom.Name = "colNom"
        colNom.ReadOnly = True
        ' 
        ' NombreCriteres
        ' 
        NombreCriteres.DataPropertyName = "NombreCriteres"
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter
        NombreCriteres.DefaultCellStyle = DataGridViewCellStyle4
        NombreCriteres.HeaderText = "Nb. critères"
        NombreCriteres.Name = "NombreCriteres"
        NombreCriteres.ReadOnly = True
        ' 
        ' colBtnCriteres
        ' 
        colBtnCriteres.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.Alternate
        DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Padding = New Padding(20, 2, 20, 2)
        colBtnCriteres.DefaultCellStyle = DataGridViewCellStyle5
        colBtnCriteres.HeaderText = "Maj. critères"
        colBtnCriteres.Name = "colBtnCriteres"
        colBtnCriteres.ReadOnly = True
        colBtnCriteres.Resizable = DataGridViewTriState.[False]
        colBtnCriteres.Text = "Voir"
        colBtnCriteres.Width = 80
        ' 
        ' dBindListeManifestations
        ' 
        dBindListeManifestations.DataSource = GetType(Objets.ManifElevage.Evenement)
        ' 
        ' KryptonGroup1
        ' 
        KryptonGroup1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup1.Location = New Point(1, 9)
        KryptonGroup1.Name = "KryptonGroup1"
        ' 
        ' KryptonGroup1.Panel
        ' 
        KryptonGroup1.Panel.Controls.Add(KryptonLabel1)
        KryptonGroup1.Panel.Controls.Add(ctlAnnee)
        KryptonGroup1.Panel.Controls.Add(Btn_Fermer)
        KryptonGroup1.Size = New Size(643, 62)
        KryptonGroup1.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        KryptonGroup1.StateCommon.Border.Rounding = 7
        KryptonGroup1.TabIndex = 3
        ' 
        ' KryptonLabel1
        ' 
        KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        KryptonLabel1.Location = New Point(3, 3)
        KryptonLabel1.Name = "KryptonLabel1"
        KryptonLabel1.Size = New Size(175, 24)
        KryptonLabel1.TabIndex = 8
        KryptonLabel1.Values.Text = "Sélection de l'année"
        ' 
        ' KryptonGroup2
        ' 
        KryptonGroup2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup2.Location = New Point(1, 78)
        KryptonGroup2.Name = "KryptonGroup2"
        ' 
        ' KryptonGroup2.Panel
        ' 
        KryptonGroup2.Panel.Controls.Add(txtDtManifestation)
        KryptonGroup2.Panel.Controls.Add(btnNewManif)
        KryptonGroup2.Panel.Controls.Add(KryptonLabel2)
        KryptonGroup2.Panel.Controls.Add(btnEffacerManif)
        KryptonGroup2.Panel.Controls.Add(dGridManifestations)
        KryptonGroup2.Panel.Controls.Add(btnSupprManif)
        KryptonGroup2.Panel.Controls.Add(txtNomManifestation)
        KryptonGroup2.Panel.Controls.Add(btnModifManif)
        KryptonGroup2.Panel.Controls.Add(btnAddManif)
        KryptonGroup2.Size = New Size(643, 242)
        KryptonGroup2.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        KryptonGroup2.StateCommon.Border.Rounding = 7
        KryptonGroup2.TabIndex = 4
        ' 
        ' txtDtManifestation
        ' 
        txtDtManifestation.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        txtDtManifestation.Checked = False
        txtDtManifestation.DataBindings.Add(New Binding("Value", dBindMajManifestation, "DateManifestation", True))
        txtDtManifestation.Format = DateTimePickerFormat.[Short]
        txtDtManifestation.Location = New Point(36, 208)
        txtDtManifestation.Name = "txtDtManifestation"
        txtDtManifestation.Size = New Size(85, 18)
        txtDtManifestation.TabIndex = 10
        ' 
        ' KryptonLabel2
        ' 
        KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        KryptonLabel2.Location = New Point(3, 3)
        KryptonLabel2.Name = "KryptonLabel2"
        KryptonLabel2.Size = New Size(208, 24)
        KryptonLabel2.TabIndex = 9
        KryptonLabel2.Values.Text = "Liste des manifestations"
        ' 
        ' MajEvenement
        ' 
        AutoScaleDimensions = New SizeF(6.0F, 14.0F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(646, 348)
        Controls.Add(KryptonGroup2)
        Controls.Add(KryptonGroup1)
        Cursor = Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "MajEvenement"
        ShowStatusStrip = True
        SizeGripStyle = SizeGripStyle.Hide
        StartPosition = FormStartPosition.CenterParent
        Text = "Concours - Gestion des manifestations"
        Controls.SetChildIndex(KryptonGroup1, 0)
        Controls.SetChildIndex(KryptonGroup2, 0)
        CType(ctlAnnee, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindMajManifestation, ComponentModel.ISupportInitialize).EndInit()
        CType(dGridManifestations, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindListeManifestations, ComponentModel.ISupportInitialize).EndInit()
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.Panel.ResumeLayout(False)
        KryptonGroup1.Panel.PerformLayout()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.ResumeLayout(False)
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.Panel.ResumeLayout(False)
        KryptonGroup2.Panel.PerformLayout()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents dBindMajManifestation As System.Windows.Forms.BindingSource
    Friend WithEvents dBindListeManifestations As System.Windows.Forms.BindingSource
    Friend WithEvents dGridManifestations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents txtNomManifestation As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnNewManif As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnEffacerManif As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSupprManif As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnModifManif As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnAddManif As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtDtManifestation As GallaTor.Winforms.Krypton.Controls.DateSelector
    Friend WithEvents colDate As DataGridViewTextBoxColumn
    Friend WithEvents colNom As DataGridViewTextBoxColumn
    Friend WithEvents NombreCriteres As DataGridViewTextBoxColumn
    Friend WithEvents colBtnCriteres As GallaTor.Winforms.Krypton.Controls.DataGridViewEnhancedButtonColumn
End Class
