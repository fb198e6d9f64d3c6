Namespace Forms.MajIC
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class MajInstruction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajInstruction))
        Me.Btn_Valider = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Close = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblOrdre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.nupOrdre = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.dBindInstruction = New System.Windows.Forms.BindingSource(Me.components)
        Me.ckAvecDepartement = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.cmbTypeConnexionIC = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.cmbDepartement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtTimeOut = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtSQL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        CType(Me.dBindInstruction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeConnexionIC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSQL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Valider
        '
        Me.Btn_Valider.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Valider.Location = New System.Drawing.Point(441, 383)
        Me.Btn_Valider.Name = "Btn_Valider"
        Me.Btn_Valider.Size = New System.Drawing.Size(72, 27)
        Me.Btn_Valider.TabIndex = 7
        Me.Btn_Valider.Values.Image = CType(resources.GetObject("Btn_Valider.Values.Image"), System.Drawing.Image)
        Me.Btn_Valider.Values.Text = "Valider"
        '
        'Btn_Close
        '
        Me.Btn_Close.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Close.Location = New System.Drawing.Point(519, 383)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(70, 27)
        Me.Btn_Close.TabIndex = 8
        Me.Btn_Close.Values.Image = CType(resources.GetObject("Btn_Close.Values.Image"), System.Drawing.Image)
        Me.Btn_Close.Values.Text = "Fermer"
        '
        'lblOrdre
        '
        Me.lblOrdre.Location = New System.Drawing.Point(2, 86)
        Me.lblOrdre.Name = "lblOrdre"
        Me.lblOrdre.Size = New System.Drawing.Size(39, 16)
        Me.lblOrdre.TabIndex = 0
        Me.lblOrdre.Values.Text = "Ordre"
        '
        'nupOrdre
        '
        Me.nupOrdre.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindInstruction, "Ordre", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.nupOrdre.Location = New System.Drawing.Point(47, 85)
        Me.nupOrdre.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nupOrdre.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupOrdre.Name = "nupOrdre"
        Me.nupOrdre.Size = New System.Drawing.Size(48, 19)
        Me.nupOrdre.TabIndex = 1
        Me.nupOrdre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupOrdre.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'dBindInstruction
        '
        Me.dBindInstruction.DataSource = GetType(Lordaren.Elevage.Objets.MajIC.InstructionSql)
        '
        'ckAvecDepartement
        '
        Me.ckAvecDepartement.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindInstruction, "AvecDepartement", True))
        Me.ckAvecDepartement.Location = New System.Drawing.Point(3, 113)
        Me.ckAvecDepartement.Name = "ckAvecDepartement"
        Me.ckAvecDepartement.Size = New System.Drawing.Size(240, 16)
        Me.ckAvecDepartement.TabIndex = 3
        Me.ckAvecDepartement.Values.Text = "Avec rajout au chargement du département"
        '
        'cmbTypeConnexionIC
        '
        Me.cmbTypeConnexionIC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeConnexionIC.BackColor = System.Drawing.SystemColors.Control
        Me.cmbTypeConnexionIC.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindInstruction, "CodeConnexion", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cmbTypeConnexionIC.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbTypeConnexionIC.Location = New System.Drawing.Point(111, 86)
        Me.cmbTypeConnexionIC.Name = "cmbTypeConnexionIC"
        Me.cmbTypeConnexionIC.Size = New System.Drawing.Size(478, 18)
        Me.cmbTypeConnexionIC.TabIndex = 2
        Me.cmbTypeConnexionIC.Titre = "Connexion Infocentre à utiliser"
        '
        'cmbDepartement
        '
        Me.cmbDepartement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDepartement.BackColor = System.Drawing.SystemColors.Control
        Me.cmbDepartement.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindInstruction, "Departement", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cmbDepartement.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbDepartement.Location = New System.Drawing.Point(271, 113)
        Me.cmbDepartement.Name = "cmbDepartement"
        Me.cmbDepartement.ShowLabel = False
        Me.cmbDepartement.Size = New System.Drawing.Size(318, 18)
        Me.cmbDepartement.TabIndex = 4
        Me.cmbDepartement.Titre = ""
        '
        'txtTimeOut
        '
        Me.txtTimeOut.ContentBackColor = System.Drawing.Color.Empty
        Me.txtTimeOut.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindInstruction, "TimeOutHours", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtTimeOut.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtTimeOut.ErrorTextColor = System.Drawing.Color.Red
        Me.txtTimeOut.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.txtTimeOut.LabelText = "Time out (en heures)"
        Me.txtTimeOut.Location = New System.Drawing.Point(0, 136)
        Me.txtTimeOut.Margin = New System.Windows.Forms.Padding(0)
        Me.txtTimeOut.MaximumDecimales = 0
        Me.txtTimeOut.MaximumValue = New Decimal(New Integer() {18, 0, 0, 0})
        Me.txtTimeOut.MaxLength = 2
        Me.txtTimeOut.MinimumValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtTimeOut.Name = "txtTimeOut"
        Me.txtTimeOut.Size = New System.Drawing.Size(163, 20)
        Me.txtTimeOut.TabIndex = 5
        Me.txtTimeOut.TextColor = System.Drawing.Color.Empty
        Me.txtTimeOut.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'txtSQL
        '
        Me.txtSQL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQL.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindInstruction, "RequeteSql", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtSQL.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.txtSQL.LabelText = "Requête SQL"
        Me.txtSQL.Location = New System.Drawing.Point(3, 162)
        Me.txtSQL.MaxLength = 1000
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(586, 215)
        Me.txtSQL.TabIndex = 6
        Me.txtSQL.TextBackColor = System.Drawing.Color.Empty
        '
        'MajInstruction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(601, 439)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.txtTimeOut)
        Me.Controls.Add(Me.cmbDepartement)
        Me.Controls.Add(Me.cmbTypeConnexionIC)
        Me.Controls.Add(Me.ckAvecDepartement)
        Me.Controls.Add(Me.nupOrdre)
        Me.Controls.Add(Me.lblOrdre)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Valider)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MajInstruction"
        Me.ShowBanniere = True
        Me.ShowSizeGrip = False
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Détail de ..."
        Me.Controls.SetChildIndex(Me.Btn_Valider, 0)
        Me.Controls.SetChildIndex(Me.Btn_Close, 0)
        Me.Controls.SetChildIndex(Me.lblOrdre, 0)
        Me.Controls.SetChildIndex(Me.nupOrdre, 0)
        Me.Controls.SetChildIndex(Me.ckAvecDepartement, 0)
        Me.Controls.SetChildIndex(Me.cmbTypeConnexionIC, 0)
        Me.Controls.SetChildIndex(Me.cmbDepartement, 0)
        Me.Controls.SetChildIndex(Me.txtTimeOut, 0)
        Me.Controls.SetChildIndex(Me.txtSQL, 0)
        CType(Me.dBindInstruction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeConnexionIC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSQL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Valider As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Close As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblOrdre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents dBindInstruction As BindingSource
    Friend WithEvents nupOrdre As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents ckAvecDepartement As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents cmbTypeConnexionIC As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents cmbDepartement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents txtTimeOut As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtSQL As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
End Class
End Namespace
