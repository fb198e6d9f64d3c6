Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class RechNumCompta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RechNumCompta))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.rdoCodeCompta = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.txtCodeCompta = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.rdoNumDetenteur = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.txtNumDetenteur = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.dtRech = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.rdoNumTiers = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.ctlTiers = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.rdoNomCommune = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.txtNom = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtCommune = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dGridTiers = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.colNumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCommune = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumDetenteur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodeCompta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDtDebut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDtFin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBindTiers = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.dGridTiers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.rdoCodeCompta)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtCodeCompta)
        Me.KryptonGroup1.Panel.Controls.Add(Me.rdoNumDetenteur)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtNumDetenteur)
        Me.KryptonGroup1.Panel.Controls.Add(Me.dtRech)
        Me.KryptonGroup1.Panel.Controls.Add(Me.rdoNumTiers)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlTiers)
        Me.KryptonGroup1.Panel.Controls.Add(Me.rdoNomCommune)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtNom)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtCommune)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Size = New System.Drawing.Size(747, 142)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
            Or System.Windows.Forms.Border3DSide.Right) _
            Or System.Windows.Forms.Border3DSide.Bottom), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Critères de recherche"
        '
        'rdoCodeCompta
        '
        Me.rdoCodeCompta.Checked = True
        Me.rdoCodeCompta.Location = New System.Drawing.Point(8, 35)
        Me.rdoCodeCompta.Name = "rdoCodeCompta"
        Me.rdoCodeCompta.Size = New System.Drawing.Size(80, 16)
        Me.rdoCodeCompta.TabIndex = 1
        Me.rdoCodeCompta.Values.Text = "N° compta."
        '
        'txtCodeCompta
        '
        Me.txtCodeCompta.Location = New System.Drawing.Point(110, 33)
        Me.txtCodeCompta.Name = "txtCodeCompta"
        Me.txtCodeCompta.Size = New System.Drawing.Size(120, 20)
        Me.txtCodeCompta.TabIndex = 2
        '
        'rdoNumDetenteur
        '
        Me.rdoNumDetenteur.Location = New System.Drawing.Point(8, 61)
        Me.rdoNumDetenteur.Name = "rdoNumDetenteur"
        Me.rdoNumDetenteur.Size = New System.Drawing.Size(90, 16)
        Me.rdoNumDetenteur.TabIndex = 3
        Me.rdoNumDetenteur.Values.Text = "N° détenteur"
        '
        'txtNumDetenteur
        '
        Me.txtNumDetenteur.Location = New System.Drawing.Point(110, 59)
        Me.txtNumDetenteur.Name = "txtNumDetenteur"
        Me.txtNumDetenteur.Size = New System.Drawing.Size(120, 20)
        Me.txtNumDetenteur.TabIndex = 4
        '
        'dtRech
        '
        Me.dtRech.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.dtRech.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtRech.LabelText = "à la date du"
        Me.dtRech.Location = New System.Drawing.Point(240, 60)
        Me.dtRech.Name = "dtRech"
        Me.dtRech.Size = New System.Drawing.Size(190, 18)
        Me.dtRech.TabIndex = 5
        '
        'rdoNumTiers
        '
        Me.rdoNumTiers.Location = New System.Drawing.Point(8, 87)
        Me.rdoNumTiers.Name = "rdoNumTiers"
        Me.rdoNumTiers.Size = New System.Drawing.Size(70, 16)
        Me.rdoNumTiers.TabIndex = 6
        Me.rdoNumTiers.Values.Text = "N° tiers"
        '
        'ctlTiers
        '
        Me.ctlTiers.AutoLoadTiers = False
        Me.ctlTiers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlTiers.Location = New System.Drawing.Point(110, 85)
        Me.ctlTiers.Name = "ctlTiers"
        Me.ctlTiers.Size = New System.Drawing.Size(145, 20)
        Me.ctlTiers.TabIndex = 7
        '
        'rdoNomCommune
        '
        Me.rdoNomCommune.Location = New System.Drawing.Point(8, 113)
        Me.rdoNomCommune.Name = "rdoNomCommune"
        Me.rdoNomCommune.Size = New System.Drawing.Size(50, 16)
        Me.rdoNomCommune.TabIndex = 8
        Me.rdoNomCommune.Values.Text = "Nom"
        '
        'txtNom
        '
        Me.txtNom.Location = New System.Drawing.Point(110, 111)
        Me.txtNom.Name = "txtNom"
        Me.txtNom.Size = New System.Drawing.Size(200, 20)
        Me.txtNom.TabIndex = 9
        '
        'txtCommune
        '
        Me.txtCommune.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtCommune.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommune.LabelText = "Commune"
        Me.txtCommune.Location = New System.Drawing.Point(320, 112)
        Me.txtCommune.Name = "txtCommune"
        Me.txtCommune.Size = New System.Drawing.Size(220, 18)
        Me.txtCommune.TabIndex = 10
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(635, 26)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(102, 26)
        Me.Btn_Fermer.TabIndex = 12
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Rechercher.Location = New System.Drawing.Point(635, 55)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(102, 26)
        Me.Btn_Rechercher.TabIndex = 11
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 154)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGridTiers)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Size = New System.Drawing.Size(747, 300)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
            Or System.Windows.Forms.Border3DSide.Right) _
            Or System.Windows.Forms.Border3DSide.Bottom), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(176, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Tiers trouvés"
        '
        'dGridTiers
        '
        Me.dGridTiers.AllowUserToAddRows = False
        Me.dGridTiers.AllowUserToDeleteRows = False
        Me.dGridTiers.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        Me.dGridTiers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGridTiers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGridTiers.AutoGenerateColumns = False
        Me.dGridTiers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNumTiers, Me.colNom, Me.colCommune, Me.colNumDetenteur, Me.colCodeCompta, Me.colDtDebut, Me.colDtFin})
        Me.dGridTiers.DataSource = Me.dBindTiers
        Me.dGridTiers.Location = New System.Drawing.Point(3, 33)
        Me.dGridTiers.Name = "dGridTiers"
        Me.dGridTiers.ReadOnly = True
        Me.dGridTiers.RowHeadersWidth = 20
        Me.dGridTiers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridTiers.Size = New System.Drawing.Size(735, 258)
        Me.dGridTiers.TabIndex = 1
        '
        'colNumTiers
        '
        Me.colNumTiers.DataPropertyName = "FormattedNumeroTiers"
        Me.colNumTiers.HeaderText = "N° Tiers"
        Me.colNumTiers.Name = "colNumTiers"
        Me.colNumTiers.Width = 90
        '
        'colNom
        '
        Me.colNom.DataPropertyName = "Denomination"
        Me.colNom.HeaderText = "Nom"
        Me.colNom.Name = "colNom"
        Me.colNom.Width = 180
        '
        'colCommune
        '
        Me.colCommune.DataPropertyName = "CommuneTiers"
        Me.colCommune.HeaderText = "Commune"
        Me.colCommune.Name = "colCommune"
        Me.colCommune.Width = 130
        '
        'colNumDetenteur
        '
        Me.colNumDetenteur.HeaderText = "N° détenteur"
        Me.colNumDetenteur.Name = "colNumDetenteur"
        Me.colNumDetenteur.Width = 85
        '
        'colCodeCompta
        '
        Me.colCodeCompta.DataPropertyName = "CodeBellemex"
        Me.colCodeCompta.HeaderText = "N° compta."
        Me.colCodeCompta.Name = "colCodeCompta"
        Me.colCodeCompta.Width = 85
        '
        'colDtDebut
        '
        Me.colDtDebut.DataPropertyName = "DateDebutActivite"
        DataGridViewCellStyle2.Format = "d"
        Me.colDtDebut.DefaultCellStyle = DataGridViewCellStyle2
        Me.colDtDebut.HeaderText = "Début activité"
        Me.colDtDebut.Name = "colDtDebut"
        Me.colDtDebut.Width = 75
        '
        'colDtFin
        '
        Me.colDtFin.DataPropertyName = "DateFinActivite"
        Me.colDtFin.DefaultCellStyle = DataGridViewCellStyle2
        Me.colDtFin.HeaderText = "Fin activité"
        Me.colDtFin.Name = "colDtFin"
        Me.colDtFin.Width = 75
        '
        'dBindTiers
        '
        Me.dBindTiers.AllowNew = False
        Me.dBindTiers.DataSource = GetType(Lordaren.InterServices.Objets.Tiers)
        '
        'RechNumCompta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 480)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(766, 400)
        Me.Name = "RechNumCompta"
        Me.ShowInTaskbar = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comptabilité - Recherche des n° compta."
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.dGridTiers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents rdoCodeCompta As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents txtCodeCompta As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents rdoNumDetenteur As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents txtNumDetenteur As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents dtRech As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents rdoNumTiers As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents ctlTiers As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents rdoNomCommune As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents txtNom As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtCommune As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dGridTiers As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents colNumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNom As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colCommune As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNumDetenteur As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colCodeCompta As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colDtDebut As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colDtFin As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents dBindTiers As System.Windows.Forms.BindingSource
End Class
End Namespace
