<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChoosePanneauDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChoosePanneauDialog))
        Me.Btn_OK = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.grpExtract = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.LabeledTextBox3 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dBindModeles = New System.Windows.Forms.BindingSource(Me.components)
        Me.LabeledTextBox2 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LabeledTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtCodeAlerte = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbPancarte = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.btnSelFolder = New System.Windows.Forms.Button()
        Me.txtFolder = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbPrinter = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.LblTitre1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExtract, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExtract.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExtract.Panel.SuspendLayout()
        Me.grpExtract.SuspendLayout()
        CType(Me.LabeledTextBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindModeles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodeAlerte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbPancarte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.txtFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(549, 523)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(58, 25)
        Me.Btn_OK.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_OK.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_OK.TabIndex = 2
        Me.Btn_OK.Values.Image = CType(resources.GetObject("Btn_OK.Values.Image"), System.Drawing.Image)
        Me.Btn_OK.Values.Text = "OK"
        '
        'Btn_Annuler
        '
        Me.Btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Annuler.Location = New System.Drawing.Point(12, 523)
        Me.Btn_Annuler.Name = "Btn_Annuler"
        Me.Btn_Annuler.Size = New System.Drawing.Size(77, 25)
        Me.Btn_Annuler.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Annuler.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Annuler.TabIndex = 3
        Me.Btn_Annuler.Values.Image = CType(resources.GetObject("Btn_Annuler.Values.Image"), System.Drawing.Image)
        Me.Btn_Annuler.Values.Text = "   Annuler"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(531, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(76, 72)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(6, 62)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(132, 145)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'grpExtract
        '
        Me.grpExtract.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpExtract.Location = New System.Drawing.Point(3, 178)
        Me.grpExtract.Name = "grpExtract"
        '
        'grpExtract.Panel
        '
        Me.grpExtract.Panel.Controls.Add(Me.LabeledTextBox3)
        Me.grpExtract.Panel.Controls.Add(Me.LabeledTextBox2)
        Me.grpExtract.Panel.Controls.Add(Me.Panel1)
        Me.grpExtract.Panel.Controls.Add(Me.KryptonLabel3)
        Me.grpExtract.Panel.Controls.Add(Me.LabeledTextBox1)
        Me.grpExtract.Panel.Controls.Add(Me.txtCodeAlerte)
        Me.grpExtract.Panel.Controls.Add(Me.cmbPancarte)
        Me.grpExtract.Panel.Controls.Add(Me.PictureBox2)
        Me.grpExtract.Panel.Controls.Add(Me.KryptonLabel2)
        Me.grpExtract.Size = New System.Drawing.Size(616, 339)
        Me.grpExtract.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpExtract.StateCommon.Border.Rounding = 7
        Me.grpExtract.TabIndex = 4
        '
        'LabeledTextBox3
        '
        Me.LabeledTextBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledTextBox3.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.LabeledTextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindModeles, "CategoriesPossibles", True))
        Me.LabeledTextBox3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledTextBox3.LabelText = "Catégories possibles"
        Me.LabeledTextBox3.Location = New System.Drawing.Point(141, 107)
        Me.LabeledTextBox3.MaxLength = 3
        Me.LabeledTextBox3.Name = "LabeledTextBox3"
        Me.LabeledTextBox3.ReadOnly = True
        Me.LabeledTextBox3.Size = New System.Drawing.Size(460, 19)
        Me.LabeledTextBox3.TabIndex = 12
        Me.LabeledTextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox3.TextBackColor = System.Drawing.Color.Empty
        '
        'dBindModeles
        '
        Me.dBindModeles.DataSource = GetType(Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage)
        '
        'LabeledTextBox2
        '
        Me.LabeledTextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledTextBox2.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.LabeledTextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindModeles, "RacesPossibles", True))
        Me.LabeledTextBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledTextBox2.LabelText = "Races possibles"
        Me.LabeledTextBox2.Location = New System.Drawing.Point(141, 82)
        Me.LabeledTextBox2.MaxLength = 3
        Me.LabeledTextBox2.Name = "LabeledTextBox2"
        Me.LabeledTextBox2.ReadOnly = True
        Me.LabeledTextBox2.Size = New System.Drawing.Size(460, 19)
        Me.LabeledTextBox2.TabIndex = 11
        Me.LabeledTextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox2.TextBackColor = System.Drawing.Color.Empty
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.Beige
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PictureBox3)
        Me.Panel1.Location = New System.Drawing.Point(204, 136)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel1.Size = New System.Drawing.Size(397, 187)
        Me.Panel1.TabIndex = 10
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.DataBindings.Add(New System.Windows.Forms.Binding("Image", Me.dBindModeles, "ImageExemple", True))
        Me.PictureBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox3.Location = New System.Drawing.Point(10, 10)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(373, 163)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 9
        Me.PictureBox3.TabStop = False
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(144, 136)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(54, 16)
        Me.KryptonLabel3.TabIndex = 4
        Me.KryptonLabel3.Values.Text = "Exemple"
        '
        'LabeledTextBox1
        '
        Me.LabeledTextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledTextBox1.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.LabeledTextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindModeles, "TypeImpression", True))
        Me.LabeledTextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledTextBox1.LabelText = "Impression"
        Me.LabeledTextBox1.Location = New System.Drawing.Point(374, 57)
        Me.LabeledTextBox1.MaxLength = 3
        Me.LabeledTextBox1.Name = "LabeledTextBox1"
        Me.LabeledTextBox1.ReadOnly = True
        Me.LabeledTextBox1.Size = New System.Drawing.Size(227, 19)
        Me.LabeledTextBox1.TabIndex = 3
        Me.LabeledTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox1.TextBackColor = System.Drawing.Color.Empty
        '
        'txtCodeAlerte
        '
        Me.txtCodeAlerte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodeAlerte.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.txtCodeAlerte.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindModeles, "FormatPapier", True))
        Me.txtCodeAlerte.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodeAlerte.LabelText = "Format papier"
        Me.txtCodeAlerte.Location = New System.Drawing.Point(141, 57)
        Me.txtCodeAlerte.MaxLength = 3
        Me.txtCodeAlerte.Name = "txtCodeAlerte"
        Me.txtCodeAlerte.ReadOnly = True
        Me.txtCodeAlerte.Size = New System.Drawing.Size(227, 19)
        Me.txtCodeAlerte.TabIndex = 2
        Me.txtCodeAlerte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCodeAlerte.TextBackColor = System.Drawing.Color.Empty
        '
        'cmbPancarte
        '
        Me.cmbPancarte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPancarte.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.cmbPancarte.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPancarte.Location = New System.Drawing.Point(6, 33)
        Me.cmbPancarte.Name = "cmbPancarte"
        Me.cmbPancarte.Size = New System.Drawing.Size(595, 18)
        Me.cmbPancarte.TabIndex = 1
        Me.cmbPancarte.Titre = "Modèle de pancarte :"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(248, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Choix du modèle de pancarte"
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
        Me.KryptonGroup1.Panel.Controls.Add(Me.btnSelFolder)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtFolder)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbPrinter)
        Me.KryptonGroup1.Panel.Controls.Add(Me.LblTitre1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.PictureBox1)
        Me.KryptonGroup1.Size = New System.Drawing.Size(616, 86)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'btnSelFolder
        '
        Me.btnSelFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelFolder.Location = New System.Drawing.Point(479, 37)
        Me.btnSelFolder.Name = "btnSelFolder"
        Me.btnSelFolder.Size = New System.Drawing.Size(25, 19)
        Me.btnSelFolder.TabIndex = 6
        Me.btnSelFolder.Text = "..."
        Me.btnSelFolder.UseVisualStyleBackColor = True
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.txtFolder.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolder.LabelText = "Dossier de stockage"
        Me.txtFolder.Location = New System.Drawing.Point(6, 37)
        Me.txtFolder.MaxLength = 255
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Size = New System.Drawing.Size(467, 19)
        Me.txtFolder.TabIndex = 5
        Me.txtFolder.TextBackColor = System.Drawing.Color.Empty
        '
        'cmbPrinter
        '
        Me.cmbPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrinter.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Stale
        Me.cmbPrinter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPrinter.Location = New System.Drawing.Point(6, 38)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(515, 18)
        Me.cmbPrinter.TabIndex = 1
        Me.cmbPrinter.Titre = "Imprimante :"
        '
        'LblTitre1
        '
        Me.LblTitre1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.LblTitre1.Location = New System.Drawing.Point(6, 3)
        Me.LblTitre1.Name = "LblTitre1"
        Me.LblTitre1.Size = New System.Drawing.Size(187, 24)
        Me.LblTitre1.TabIndex = 0
        Me.LblTitre1.Values.Text = "Choix de l'imprimante"
        '
        'ChoosePanneauDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "Choisissez le modèle de pancarte que vous souhaitez utiliser ainsi que l'imprimant" &
            "e adaptée à l'impression de ce type de pancarte."
        Me.BanniereTitre = "Génération de pancartes bovins"
        Me.ClientSize = New System.Drawing.Size(619, 578)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Controls.Add(Me.grpExtract)
        Me.Controls.Add(Me.Btn_Annuler)
        Me.Controls.Add(Me.Btn_OK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChoosePanneauDialog"
        Me.ShowBanniere = True
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choix du type de pancarte et de l'imprimante"
        Me.TextExtra = ""
        Me.TopMost = True
        Me.Controls.SetChildIndex(Me.Btn_OK, 0)
        Me.Controls.SetChildIndex(Me.Btn_Annuler, 0)
        Me.Controls.SetChildIndex(Me.grpExtract, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpExtract.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExtract.Panel.ResumeLayout(False)
        Me.grpExtract.Panel.PerformLayout()
        CType(Me.grpExtract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExtract.ResumeLayout(False)
        CType(Me.LabeledTextBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindModeles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodeAlerte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbPancarte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.txtFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Btn_OK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents grpExtract As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents cmbPancarte As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents txtCodeAlerte As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox1 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents dBindModeles As System.Windows.Forms.BindingSource
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmbPrinter As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents LblTitre1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents LabeledTextBox3 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox2 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents btnSelFolder As System.Windows.Forms.Button
    Friend WithEvents txtFolder As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
End Class
