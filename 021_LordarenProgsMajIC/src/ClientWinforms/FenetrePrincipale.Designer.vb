Namespace ClientWinforms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FenetrePrincipale
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FenetrePrincipale))
        Me.cmbProgramme = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Ck_ModeAdmin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TaskIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmbInfoAffiche = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Lbl_Titre_Prog = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Btn_MAJ = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Quitter = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.multiSel_Elements = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        Me.MajIC_KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.MajIC_Palette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnProccessSqlFile = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmpUserInfo = New GallaTor.Winforms.Core.UserInformationComponent()
        Me.btnGestionUsers = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnGestionProfils = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblStatut_BaseDeDonnee = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblStatut_NomUtilisateur = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.btnSyncTypeDroits = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.cmbProgramme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbInfoAffiche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.multiSel_Elements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmpUserInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbProgramme
        '
        Me.cmbProgramme.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbProgramme.BackColor = System.Drawing.SystemColors.Window
        Me.cmbProgramme.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbProgramme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProgramme.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbProgramme.Location = New System.Drawing.Point(201, 487)
        Me.cmbProgramme.Name = "cmbProgramme"
        Me.cmbProgramme.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbProgramme.Size = New System.Drawing.Size(375, 21)
        Me.cmbProgramme.TabIndex = 6
        Me.cmbProgramme.Titre = "Programme :"
        '
        'Ck_ModeAdmin
        '
        Me.Ck_ModeAdmin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_ModeAdmin.Location = New System.Drawing.Point(599, 487)
        Me.Ck_ModeAdmin.Name = "Ck_ModeAdmin"
        Me.Ck_ModeAdmin.Size = New System.Drawing.Size(138, 20)
        Me.Ck_ModeAdmin.TabIndex = 7
        Me.Ck_ModeAdmin.Values.Text = "Mode administrateur"
        '
        'TaskIcon
        '
        Me.TaskIcon.Icon = CType(resources.GetObject("TaskIcon.Icon"), System.Drawing.Icon)
        Me.TaskIcon.Text = "MAJ_IC"
        Me.TaskIcon.Visible = True
        '
        'cmbInfoAffiche
        '
        Me.cmbInfoAffiche.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbInfoAffiche.BackColor = System.Drawing.SystemColors.Window
        Me.cmbInfoAffiche.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbInfoAffiche.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbInfoAffiche.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbInfoAffiche.Location = New System.Drawing.Point(519, 9)
        Me.cmbInfoAffiche.Name = "cmbInfoAffiche"
        Me.cmbInfoAffiche.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbInfoAffiche.Size = New System.Drawing.Size(200, 21)
        Me.cmbInfoAffiche.TabIndex = 2
        Me.cmbInfoAffiche.Titre = "Afficher :"
        '
        'Lbl_Titre_Prog
        '
        Me.Lbl_Titre_Prog.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl_Titre_Prog.Font = New System.Drawing.Font("Arial", 16.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Titre_Prog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lbl_Titre_Prog.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.Lbl_Titre_Prog.Location = New System.Drawing.Point(7, 5)
        Me.Lbl_Titre_Prog.Name = "Lbl_Titre_Prog"
        Me.Lbl_Titre_Prog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl_Titre_Prog.Size = New System.Drawing.Size(444, 29)
        Me.Lbl_Titre_Prog.TabIndex = 0
        Me.Lbl_Titre_Prog.Values.Text = "Liste des éléments disponibles pour la mise à jour"
        '
        'Btn_MAJ
        '
        Me.Btn_MAJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_MAJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_MAJ.Location = New System.Drawing.Point(7, 484)
        Me.Btn_MAJ.Name = "Btn_MAJ"
        Me.Btn_MAJ.Size = New System.Drawing.Size(132, 27)
        Me.Btn_MAJ.TabIndex = 3
        Me.Btn_MAJ.Values.Image = CType(resources.GetObject("Btn_MAJ.Values.Image"), System.Drawing.Image)
        Me.Btn_MAJ.Values.Text = "MAJ INFOCENTRE"
        '
        'Btn_Quitter
        '
        Me.Btn_Quitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Quitter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Quitter.Location = New System.Drawing.Point(639, 525)
        Me.Btn_Quitter.Name = "Btn_Quitter"
        Me.Btn_Quitter.Size = New System.Drawing.Size(80, 27)
        Me.Btn_Quitter.TabIndex = 8
        Me.Btn_Quitter.Values.Image = CType(resources.GetObject("Btn_Quitter.Values.Image"), System.Drawing.Image)
        Me.Btn_Quitter.Values.Text = "QUITTER"
        '
        'multiSel_Elements
        '
        Me.multiSel_Elements.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.multiSel_Elements.Location = New System.Drawing.Point(145, 485)
        Me.multiSel_Elements.MaximumSize = New System.Drawing.Size(50, 25)
        Me.multiSel_Elements.MinimumSize = New System.Drawing.Size(50, 25)
        Me.multiSel_Elements.Name = "multiSel_Elements"
        Me.multiSel_Elements.Size = New System.Drawing.Size(50, 25)
        Me.multiSel_Elements.TabIndex = 4
        '
        'MajIC_KryptonManager
        '
        Me.MajIC_KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Blue
        '
        'MajIC_Palette
        '
        Me.MajIC_Palette.AllowFormChrome = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.MajIC_Palette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
        Me.MajIC_Palette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MajIC_Palette.LabelStyles.LabelTitleControl.StateCommon.ShortText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ImgList
        '
        Me.ImgList.ImageStream = CType(resources.GetObject("ImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgList.Images.SetKeyName(0, "Cadenas")
        Me.ImgList.Images.SetKeyName(1, "Ok")
        Me.ImgList.Images.SetKeyName(2, "DatabaseWorking")
        '
        'btnProccessSqlFile
        '
        Me.btnProccessSqlFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProccessSqlFile.Location = New System.Drawing.Point(381, 7)
        Me.btnProccessSqlFile.Name = "btnProccessSqlFile"
        Me.btnProccessSqlFile.Size = New System.Drawing.Size(132, 24)
        Me.btnProccessSqlFile.TabIndex = 10
        Me.btnProccessSqlFile.Values.Text = "Traiter un fichier SQL"
        '
        'btnGestionUsers
        '
        Me.btnGestionUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGestionUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGestionUsers.Location = New System.Drawing.Point(7, 525)
        Me.btnGestionUsers.Name = "btnGestionUsers"
        Me.btnGestionUsers.Size = New System.Drawing.Size(159, 27)
        Me.btnGestionUsers.TabIndex = 11
        Me.btnGestionUsers.Values.Image = CType(resources.GetObject("btnGestionUsers.Values.Image"), System.Drawing.Image)
        Me.btnGestionUsers.Values.Text = "Gestion des utilisateurs"
        '
        'btnGestionProfils
        '
        Me.btnGestionProfils.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGestionProfils.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGestionProfils.Location = New System.Drawing.Point(172, 525)
        Me.btnGestionProfils.Name = "btnGestionProfils"
        Me.btnGestionProfils.Size = New System.Drawing.Size(149, 27)
        Me.btnGestionProfils.TabIndex = 12
        Me.btnGestionProfils.Values.Image = CType(resources.GetObject("btnGestionProfils.Values.Image"), System.Drawing.Image)
        Me.btnGestionProfils.Values.Text = "Gestion des profils"
        '
        'lblStatus
        '
        Me.lblStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblStatus.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.lblStatus.Size = New System.Drawing.Size(633, 20)
        Me.lblStatus.Spring = True
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblStatut_BaseDeDonnee
        '
        Me.LblStatut_BaseDeDonnee.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblStatut_BaseDeDonnee.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.LblStatut_BaseDeDonnee.Image = CType(resources.GetObject("LblStatut_BaseDeDonnee.Image"), System.Drawing.Image)
        Me.LblStatut_BaseDeDonnee.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblStatut_BaseDeDonnee.Name = "LblStatut_BaseDeDonnee"
        Me.LblStatut_BaseDeDonnee.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.LblStatut_BaseDeDonnee.Size = New System.Drawing.Size(48, 20)
        Me.LblStatut_BaseDeDonnee.Text = "DB"
        '
        'LblStatut_NomUtilisateur
        '
        Me.LblStatut_NomUtilisateur.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblStatut_NomUtilisateur.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.LblStatut_NomUtilisateur.DoubleClickEnabled = True
        Me.LblStatut_NomUtilisateur.Image = CType(resources.GetObject("LblStatut_NomUtilisateur.Image"), System.Drawing.Image)
        Me.LblStatut_NomUtilisateur.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblStatut_NomUtilisateur.Name = "LblStatut_NomUtilisateur"
        Me.LblStatut_NomUtilisateur.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.LblStatut_NomUtilisateur.Size = New System.Drawing.Size(99, 20)
        Me.LblStatut_NomUtilisateur.Text = "CALNOVEL"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.LblStatut_BaseDeDonnee, Me.LblStatut_NomUtilisateur})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 541)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(737, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'btnSyncTypeDroits
        '
        Me.btnSyncTypeDroits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSyncTypeDroits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncTypeDroits.Location = New System.Drawing.Point(327, 525)
        Me.btnSyncTypeDroits.Name = "btnSyncTypeDroits"
        Me.btnSyncTypeDroits.Size = New System.Drawing.Size(208, 27)
        Me.btnSyncTypeDroits.TabIndex = 13
        Me.btnSyncTypeDroits.Values.Image = CType(resources.GetObject("btnSyncTypeDroits.Values.Image"), System.Drawing.Image)
        Me.btnSyncTypeDroits.Values.Text = "Synchroniser les types de droits"
        '
        'FenetrePrincipale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 588)
        Me.Controls.Add(Me.btnSyncTypeDroits)
        Me.Controls.Add(Me.btnGestionProfils)
        Me.Controls.Add(Me.btnGestionUsers)
        Me.Controls.Add(Me.btnProccessSqlFile)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.multiSel_Elements)
        Me.Controls.Add(Me.Btn_Quitter)
        Me.Controls.Add(Me.Btn_MAJ)
        Me.Controls.Add(Me.cmbProgramme)
        Me.Controls.Add(Me.Ck_ModeAdmin)
        Me.Controls.Add(Me.cmbInfoAffiche)
        Me.Controls.Add(Me.Lbl_Titre_Prog)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FenetrePrincipale"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MAJ IC - Mise à jour des tables à partir de l'Infocentre BELTEREX"
        Me.Controls.SetChildIndex(Me.Lbl_Titre_Prog, 0)
        Me.Controls.SetChildIndex(Me.cmbInfoAffiche, 0)
        Me.Controls.SetChildIndex(Me.Ck_ModeAdmin, 0)
        Me.Controls.SetChildIndex(Me.cmbProgramme, 0)
        Me.Controls.SetChildIndex(Me.Btn_MAJ, 0)
        Me.Controls.SetChildIndex(Me.Btn_Quitter, 0)
        Me.Controls.SetChildIndex(Me.multiSel_Elements, 0)
        Me.Controls.SetChildIndex(Me.StatusStrip1, 0)
        Me.Controls.SetChildIndex(Me.btnProccessSqlFile, 0)
        Me.Controls.SetChildIndex(Me.btnGestionUsers, 0)
        Me.Controls.SetChildIndex(Me.btnGestionProfils, 0)
        Me.Controls.SetChildIndex(Me.btnSyncTypeDroits, 0)
        CType(Me.cmbProgramme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbInfoAffiche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.multiSel_Elements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmpUserInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbProgramme As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents Ck_ModeAdmin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents TaskIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmbInfoAffiche As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents Lbl_Titre_Prog As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Btn_MAJ As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Quitter As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents multiSel_Elements As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Friend WithEvents MajIC_KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnProccessSqlFile As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents MajIC_Palette As ComponentFactory.Krypton.Toolkit.KryptonPalette
    Friend WithEvents cmpUserInfo As GallaTor.Winforms.Core.UserInformationComponent
    Friend WithEvents btnGestionUsers As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnGestionProfils As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblStatut_BaseDeDonnee As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblStatut_NomUtilisateur As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents btnSyncTypeDroits As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
