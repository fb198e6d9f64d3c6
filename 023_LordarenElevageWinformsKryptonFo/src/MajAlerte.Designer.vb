<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsDesigner", "1.0.0.0")> _
Partial Public NotInheritable Class MajAlerte
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE: la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajAlerte))
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnAnnuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnValider = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.lblTitre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtDtLevee = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dBindMajAlerte = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtLibelle = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtCodeAlerte = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtCommentaire = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.lblIdAlerte = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtDCRE = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDMAJ = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtUMAJ = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtUCRE = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtUserLevee = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.txtDtLevee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindMajAlerte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodeAlerte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCommentaire, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDCRE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDMAJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.txtUMAJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUCRE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUserLevee, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(428, 7)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(69, 26)
        Me.Btn_Fermer.TabIndex = 1
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnnuler.Enabled = False
        Me.btnAnnuler.Location = New System.Drawing.Point(407, 196)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(86, 26)
        Me.btnAnnuler.TabIndex = 6
        Me.btnAnnuler.Values.Image = CType(resources.GetObject("btnAnnuler.Values.Image"), System.Drawing.Image)
        Me.btnAnnuler.Values.Text = "Annuler"
        '
        'btnValider
        '
        Me.btnValider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnValider.Enabled = False
        Me.btnValider.Location = New System.Drawing.Point(316, 196)
        Me.btnValider.Name = "btnValider"
        Me.btnValider.Size = New System.Drawing.Size(85, 26)
        Me.btnValider.TabIndex = 5
        Me.btnValider.Values.Image = CType(resources.GetObject("btnValider.Values.Image"), System.Drawing.Image)
        Me.btnValider.Values.Text = "Valider"
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(1, 9)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.lblTitre)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Size = New System.Drawing.Size(510, 45)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'lblTitre
        '
        Me.lblTitre.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lblTitre.Location = New System.Drawing.Point(3, 7)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(209, 24)
        Me.lblTitre.TabIndex = 0
        Me.lblTitre.Values.Text = "Numéro et nom du bovin"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(1, 60)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtDtLevee)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtLibelle)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtCodeAlerte)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtCommentaire)
        Me.KryptonGroup2.Panel.Controls.Add(Me.lblIdAlerte)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnAnnuler)
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnValider)
        Me.KryptonGroup2.Size = New System.Drawing.Size(510, 231)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'txtDtLevee
        '
        Me.txtDtLevee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDtLevee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtDtLevee.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "DateLevee", True))
        Me.txtDtLevee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtLevee.LabelText = "Alerte levée le"
        Me.txtDtLevee.Location = New System.Drawing.Point(175, 39)
        Me.txtDtLevee.MaxLength = 50
        Me.txtDtLevee.Name = "txtDtLevee"
        Me.txtDtLevee.ReadOnly = True
        Me.txtDtLevee.Size = New System.Drawing.Size(178, 19)
        Me.txtDtLevee.TabIndex = 2
        Me.txtDtLevee.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDtLevee.TextBackColor = System.Drawing.Color.Empty
        '
        'dBindMajAlerte
        '
        Me.dBindMajAlerte.DataSource = GetType(Lordaren.Elevage.Objets.ManifElevage.AlerteBovinPresente)
        '
        'txtLibelle
        '
        Me.txtLibelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLibelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtLibelle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "Libelle", True))
        Me.txtLibelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibelle.LabelText = "Libellé"
        Me.txtLibelle.Location = New System.Drawing.Point(6, 64)
        Me.txtLibelle.MaxLength = 255
        Me.txtLibelle.Multiline = True
        Me.txtLibelle.Name = "txtLibelle"
        Me.txtLibelle.ReadOnly = True
        Me.txtLibelle.Size = New System.Drawing.Size(487, 54)
        Me.txtLibelle.TabIndex = 3
        Me.txtLibelle.TextBackColor = System.Drawing.Color.Empty
        '
        'txtCodeAlerte
        '
        Me.txtCodeAlerte.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtCodeAlerte.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "CodeAlerte", True))
        Me.txtCodeAlerte.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodeAlerte.LabelText = "Code de l'alerte"
        Me.txtCodeAlerte.Location = New System.Drawing.Point(6, 39)
        Me.txtCodeAlerte.MaxLength = 3
        Me.txtCodeAlerte.Name = "txtCodeAlerte"
        Me.txtCodeAlerte.ReadOnly = True
        Me.txtCodeAlerte.Size = New System.Drawing.Size(144, 19)
        Me.txtCodeAlerte.TabIndex = 1
        Me.txtCodeAlerte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCodeAlerte.TextBackColor = System.Drawing.Color.Empty
        '
        'txtCommentaire
        '
        Me.txtCommentaire.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCommentaire.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtCommentaire.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "Commentaire", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtCommentaire.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommentaire.LabelText = "Commentaire"
        Me.txtCommentaire.Location = New System.Drawing.Point(6, 124)
        Me.txtCommentaire.MaxLength = 255
        Me.txtCommentaire.Multiline = True
        Me.txtCommentaire.Name = "txtCommentaire"
        Me.txtCommentaire.Size = New System.Drawing.Size(487, 66)
        Me.txtCommentaire.TabIndex = 4
        Me.txtCommentaire.TextBackColor = System.Drawing.Color.Empty
        '
        'lblIdAlerte
        '
        Me.lblIdAlerte.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIdAlerte.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.lblIdAlerte.Location = New System.Drawing.Point(448, 17)
        Me.lblIdAlerte.Name = "lblIdAlerte"
        Me.lblIdAlerte.Size = New System.Drawing.Size(45, 16)
        Me.lblIdAlerte.TabIndex = 7
        Me.lblIdAlerte.Values.Text = "ID : {0}"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 9)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(200, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Mise à jour d'une alerte"
        '
        'txtDCRE
        '
        Me.txtDCRE.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtDCRE.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "DateCreation", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "g"))
        Me.txtDCRE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDCRE.LabelText = "Date création"
        Me.txtDCRE.Location = New System.Drawing.Point(3, 3)
        Me.txtDCRE.MaxLength = 50
        Me.txtDCRE.Name = "txtDCRE"
        Me.txtDCRE.ReadOnly = True
        Me.txtDCRE.Size = New System.Drawing.Size(178, 19)
        Me.txtDCRE.TabIndex = 7
        Me.txtDCRE.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDCRE.TextBackColor = System.Drawing.Color.Empty
        '
        'txtDMAJ
        '
        Me.txtDMAJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDMAJ.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtDMAJ.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "DateMaj", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "g"))
        Me.txtDMAJ.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDMAJ.LabelText = "Date màj"
        Me.txtDMAJ.Location = New System.Drawing.Point(327, 3)
        Me.txtDMAJ.MaxLength = 50
        Me.txtDMAJ.Name = "txtDMAJ"
        Me.txtDMAJ.ReadOnly = True
        Me.txtDMAJ.Size = New System.Drawing.Size(168, 19)
        Me.txtDMAJ.TabIndex = 8
        Me.txtDMAJ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDMAJ.TextBackColor = System.Drawing.Color.Empty
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup3.Location = New System.Drawing.Point(3, 297)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.txtUMAJ)
        Me.KryptonGroup3.Panel.Controls.Add(Me.txtUCRE)
        Me.KryptonGroup3.Panel.Controls.Add(Me.txtDMAJ)
        Me.KryptonGroup3.Panel.Controls.Add(Me.txtDCRE)
        Me.KryptonGroup3.Size = New System.Drawing.Size(510, 52)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 2
        '
        'txtUMAJ
        '
        Me.txtUMAJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUMAJ.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtUMAJ.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "UserMaj", True))
        Me.txtUMAJ.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUMAJ.LabelText = "Utilisateur"
        Me.txtUMAJ.Location = New System.Drawing.Point(318, 24)
        Me.txtUMAJ.MaxLength = 3
        Me.txtUMAJ.Name = "txtUMAJ"
        Me.txtUMAJ.ReadOnly = True
        Me.txtUMAJ.Size = New System.Drawing.Size(177, 19)
        Me.txtUMAJ.TabIndex = 10
        Me.txtUMAJ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUMAJ.TextBackColor = System.Drawing.Color.Empty
        '
        'txtUCRE
        '
        Me.txtUCRE.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtUCRE.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "UserCreation", True))
        Me.txtUCRE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUCRE.LabelText = "Utilisateur"
        Me.txtUCRE.Location = New System.Drawing.Point(4, 24)
        Me.txtUCRE.MaxLength = 3
        Me.txtUCRE.Name = "txtUCRE"
        Me.txtUCRE.ReadOnly = True
        Me.txtUCRE.Size = New System.Drawing.Size(177, 19)
        Me.txtUCRE.TabIndex = 9
        Me.txtUCRE.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUCRE.TextBackColor = System.Drawing.Color.Empty
        '
        'txtUserLevee
        '
        Me.txtUserLevee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserLevee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtUserLevee.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajAlerte, "UtilisateurLevee", True))
        Me.txtUserLevee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserLevee.LabelText = "par"
        Me.txtUserLevee.Location = New System.Drawing.Point(363, 102)
        Me.txtUserLevee.MaxLength = 50
        Me.txtUserLevee.Name = "txtUserLevee"
        Me.txtUserLevee.ReadOnly = True
        Me.txtUserLevee.Size = New System.Drawing.Size(134, 19)
        Me.txtUserLevee.TabIndex = 0
        Me.txtUserLevee.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUserLevee.TextBackColor = System.Drawing.Color.Empty
        '
        'MajAlerte
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(513, 374)
        Me.Controls.Add(Me.txtUserLevee)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MajAlerte"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Concours - Gestion des bovins - Mise à jour d'une alerte"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        Me.Controls.SetChildIndex(Me.txtUserLevee, 0)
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
        CType(Me.txtDtLevee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindMajAlerte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLibelle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodeAlerte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCommentaire, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDCRE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDMAJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.txtUMAJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUCRE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUserLevee, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnAnnuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnValider As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents lblTitre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents dBindMajAlerte As BindingSource
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblIdAlerte As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtCommentaire As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtLibelle As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtCodeAlerte As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtDCRE As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtDMAJ As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents txtUMAJ As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtUCRE As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtDtLevee As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtUserLevee As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
End Class
