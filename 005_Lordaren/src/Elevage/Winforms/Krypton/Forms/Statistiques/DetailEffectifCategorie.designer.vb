Namespace Elevage.Winforms.Krypton.Forms.Statistiques
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailEffectifCategorie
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
        components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ComponentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailEffectifCategorie))
        Me.dBind_Bovins = New System.Windows.Forms.BindingSource(Me.components)
        Me.dBind_Categories = New System.Windows.Forms.BindingSource(Me.components)
        Me.dBind_Effectif = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridView1 = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.col_Categorie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_NombreBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridView2 = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.col_NumBovinFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_BovinSexe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_BovinDateNaissance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_BovinTypeRacialPere = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_BovinTypeRacialMere = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_BovinTypeRacialSujet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_CauseEntree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmbFiltre = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Txt_NbBov = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_DtExtraction = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonHeaderGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        CType(Me.dBind_Bovins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Categories, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Effectif, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFiltre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NbBov, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_DtExtraction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup2.Panel.SuspendLayout()
        Me.KryptonHeaderGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dBind_Bovins
        '
        Me.dBind_Bovins.DataMember = "Bovins"
        Me.dBind_Bovins.DataSource = Me.dBind_Categories
        '
        'dBind_Categories
        '
        Me.dBind_Categories.DataMember = "DecompteTout"
        Me.dBind_Categories.DataSource = Me.dBind_Effectif
        '
        'dBind_Effectif
        '
        Me.dBind_Effectif.DataSource = GetType(Lordaren.Elevage.Objets.Statistiques.Effectif)
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle24.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle24
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_Categorie, Me.col_NombreBovins})
        Me.DataGridView1.DataSource = Me.dBind_Categories
        Me.DataGridView1.DisableContextMenu = False
        Me.DataGridView1.DisableTopLeftMenu = False
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.HideOuterBorders = True
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(351, 99)
        Me.DataGridView1.TabIndex = 2
        '
        'col_Categorie
        '
        Me.col_Categorie.DataPropertyName = "CategorieNomLong"
        Me.col_Categorie.FillWeight = 250.0!
        Me.col_Categorie.HeaderText = "Catégorie"
        Me.col_Categorie.Name = "col_Categorie"
        Me.col_Categorie.ReadOnly = True
        Me.col_Categorie.Width = 250
        '
        'col_NombreBovins
        '
        Me.col_NombreBovins.DataPropertyName = "NombreBovins"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.col_NombreBovins.DefaultCellStyle = DataGridViewCellStyle25
        Me.col_NombreBovins.FillWeight = 80.0!
        Me.col_NombreBovins.HeaderText = "Nb. Bov."
        Me.col_NombreBovins.Name = "col_NombreBovins"
        Me.col_NombreBovins.ReadOnly = True
        Me.col_NombreBovins.Width = 80
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToResizeRows = False
        DataGridViewCellStyle26.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle26
        Me.DataGridView2.AutoGenerateColumns = False
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_NumBovinFormatted, Me.col_BovinSexe, Me.col_BovinDateNaissance, Me.col_BovinTypeRacialPere, Me.col_BovinTypeRacialMere, Me.col_BovinTypeRacialSujet, Me.col_CauseEntree})
        Me.DataGridView2.DataSource = Me.dBind_Bovins
        Me.DataGridView2.DisableContextMenu = False
        Me.DataGridView2.DisableTopLeftMenu = False
        Me.DataGridView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView2.HideOuterBorders = True
        Me.DataGridView2.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView2.Size = New System.Drawing.Size(537, 178)
        Me.DataGridView2.TabIndex = 3
        '
        'col_NumBovinFormatted
        '
        Me.col_NumBovinFormatted.DataPropertyName = "NumBovinFormatted"
        Me.col_NumBovinFormatted.HeaderText = "Bovin"
        Me.col_NumBovinFormatted.Name = "col_NumBovinFormatted"
        Me.col_NumBovinFormatted.ReadOnly = True
        '
        'col_BovinSexe
        '
        Me.col_BovinSexe.DataPropertyName = "BovinSexe"
        Me.col_BovinSexe.FillWeight = 50.0!
        Me.col_BovinSexe.HeaderText = "Sexe"
        Me.col_BovinSexe.Name = "col_BovinSexe"
        Me.col_BovinSexe.ReadOnly = True
        Me.col_BovinSexe.Width = 50
        '
        'col_BovinDateNaissance
        '
        Me.col_BovinDateNaissance.DataPropertyName = "BovinDateNaissance"
        Me.col_BovinDateNaissance.FillWeight = 80.0!
        Me.col_BovinDateNaissance.HeaderText = "Dt Nais."
        Me.col_BovinDateNaissance.Name = "col_BovinDateNaissance"
        Me.col_BovinDateNaissance.ReadOnly = True
        Me.col_BovinDateNaissance.Width = 80
        '
        'col_BovinTypeRacialPere
        '
        Me.col_BovinTypeRacialPere.DataPropertyName = "BovinTypeRacialPere"
        Me.col_BovinTypeRacialPere.FillWeight = 30.0!
        Me.col_BovinTypeRacialPere.HeaderText = "P"
        Me.col_BovinTypeRacialPere.Name = "col_BovinTypeRacialPere"
        Me.col_BovinTypeRacialPere.ReadOnly = True
        Me.col_BovinTypeRacialPere.Width = 30
        '
        'col_BovinTypeRacialMere
        '
        Me.col_BovinTypeRacialMere.DataPropertyName = "BovinTypeRacialMere"
        Me.col_BovinTypeRacialMere.FillWeight = 30.0!
        Me.col_BovinTypeRacialMere.HeaderText = "M"
        Me.col_BovinTypeRacialMere.Name = "col_BovinTypeRacialMere"
        Me.col_BovinTypeRacialMere.ReadOnly = True
        Me.col_BovinTypeRacialMere.Width = 30
        '
        'col_BovinTypeRacialSujet
        '
        Me.col_BovinTypeRacialSujet.DataPropertyName = "BovinTypeRacialSujet"
        Me.col_BovinTypeRacialSujet.FillWeight = 30.0!
        Me.col_BovinTypeRacialSujet.HeaderText = "S"
        Me.col_BovinTypeRacialSujet.Name = "col_BovinTypeRacialSujet"
        Me.col_BovinTypeRacialSujet.ReadOnly = True
        Me.col_BovinTypeRacialSujet.Width = 30
        '
        'col_CauseEntree
        '
        Me.col_CauseEntree.DataPropertyName = "CauseEntree"
        Me.col_CauseEntree.FillWeight = 80.0!
        Me.col_CauseEntree.HeaderText = "C. Entr."
        Me.col_CauseEntree.Name = "col_CauseEntree"
        Me.col_CauseEntree.ReadOnly = True
        Me.col_CauseEntree.Width = 80
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(471, 427)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 30)
        Me.Btn_Fermer.TabIndex = 7
        Me.Btn_Fermer.Values.Image = CType(ComponentResourceManager.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'cmbFiltre
        '
        Me.cmbFiltre.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbFiltre.Location = New System.Drawing.Point(3, 87)
        Me.cmbFiltre.Name = "cmbFiltre"
        Me.cmbFiltre.Size = New System.Drawing.Size(179, 18)
        Me.cmbFiltre.TabIndex = 8
        Me.cmbFiltre.Titre = "Voir"
        '
        'Txt_NbBov
        '
        Me.Txt_NbBov.TextEnabled = False
        Me.Txt_NbBov.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Txt_NbBov.LabelText = "Total"
        Me.Txt_NbBov.Location = New System.Drawing.Point(3, 112)
        Me.Txt_NbBov.MaxLength = 32767
        Me.Txt_NbBov.Name = "Txt_NbBov"
        Me.Txt_NbBov.ReadOnly = True
        Me.Txt_NbBov.Size = New System.Drawing.Size(118, 19)
        Me.Txt_NbBov.TabIndex = 10
        Me.Txt_NbBov.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NbBov.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_DtExtraction
        '
        Me.Txt_DtExtraction.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Effectif, "LibelleDateExtraction", True))
        Me.Txt_DtExtraction.TextEnabled = False
        Me.Txt_DtExtraction.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Txt_DtExtraction.LabelText = "Dt. calcul"
        Me.Txt_DtExtraction.Location = New System.Drawing.Point(3, 138)
        Me.Txt_DtExtraction.MaxLength = 32767
        Me.Txt_DtExtraction.Name = "Txt_DtExtraction"
        Me.Txt_DtExtraction.ReadOnly = True
        Me.Txt_DtExtraction.Size = New System.Drawing.Size(179, 19)
        Me.Txt_DtExtraction.TabIndex = 12
        Me.Txt_DtExtraction.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_DtExtraction.TextBackColor = System.Drawing.Color.Empty
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(188, 84)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.DataGridView1)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(353, 126)
        Me.KryptonHeaderGroup1.TabIndex = 14
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Catégories de bovins comptabilisées"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = CType(ComponentResourceManager.GetObject("KryptonHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'KryptonHeaderGroup2
        '
        Me.KryptonHeaderGroup2.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup2.Location = New System.Drawing.Point(2, 216)
        Me.KryptonHeaderGroup2.Name = "KryptonHeaderGroup2"
        '
        'KryptonHeaderGroup2.Panel
        '
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.DataGridView2)
        Me.KryptonHeaderGroup2.Size = New System.Drawing.Size(539, 205)
        Me.KryptonHeaderGroup2.TabIndex = 15
        Me.KryptonHeaderGroup2.ValuesPrimary.Heading = "Liste des bovins de la catégorie sélectionnée"
        Me.KryptonHeaderGroup2.ValuesPrimary.Image = CType(ComponentResourceManager.GetObject("KryptonHeaderGroup2.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'DetailEffectifCategorie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(ComponentResourceManager.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "% texte %"
        Me.BanniereTitre = "% titre %"
        Me.ClientSize = New System.Drawing.Size(545, 482)
        Me.Controls.Add(Me.KryptonHeaderGroup2)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Controls.Add(Me.Txt_DtExtraction)
        Me.Controls.Add(Me.Txt_NbBov)
        Me.Controls.Add(Me.cmbFiltre)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(ComponentResourceManager.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DetailEffectifCategorie"
        Me.ShowBanniere = True
        Me.ShowStatusStrip = True
        Me.Text = "Visualisation d'un effectif calculé"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.cmbFiltre, 0)
        Me.Controls.SetChildIndex(Me.Txt_NbBov, 0)
        Me.Controls.SetChildIndex(Me.Txt_DtExtraction, 0)
        Me.Controls.SetChildIndex(Me.KryptonHeaderGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonHeaderGroup2, 0)
        CType(Me.dBind_Bovins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Categories, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Effectif, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFiltre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NbBov, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_DtExtraction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup2.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents dBind_Bovins As System.Windows.Forms.BindingSource
    Private WithEvents dBind_Effectif As System.Windows.Forms.BindingSource
    Private WithEvents DataGridView1 As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBind_Categories As System.Windows.Forms.BindingSource
    Private WithEvents DataGridView2 As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents col_NumBovinFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_BovinSexe As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_BovinDateNaissance As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_BovinTypeRacialPere As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_BovinTypeRacialMere As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_BovinTypeRacialSujet As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_CauseEntree As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents cmbFiltre As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Txt_NbBov As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_DtExtraction As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents col_Categorie As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents col_NombreBovins As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
