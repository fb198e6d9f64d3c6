<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDatabaseStatus
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlDatabaseStatus))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtVersionActuelle = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.txtVersionDLL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.grpDatabase = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox()
		Me.KryptonGroupBox1 = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox()
		Me.btnTestStoredModules = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.lblModulesError = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.lblModulesOK = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.btnTestUpdate = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.btnUpdate = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.txtAction = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.lblConditions = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		CType(Me.txtVersionActuelle, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtVersionDLL, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.grpDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.grpDatabase.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpDatabase.Panel.SuspendLayout()
		Me.grpDatabase.SuspendLayout()
		CType(Me.KryptonGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroupBox1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroupBox1.Panel.SuspendLayout()
		Me.KryptonGroupBox1.SuspendLayout()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtVersionActuelle
		'
		Me.txtVersionActuelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVersionActuelle.LabelText = "Version actuelle"
		Me.txtVersionActuelle.Location = New System.Drawing.Point(3, 3)
		Me.txtVersionActuelle.MaxLength = 32767
		Me.txtVersionActuelle.Name = "txtVersionActuelle"
		Me.txtVersionActuelle.ReadOnly = True
		Me.txtVersionActuelle.Size = New System.Drawing.Size(147, 19)
		Me.txtVersionActuelle.TabIndex = 1
		Me.txtVersionActuelle.TabStop = False
		Me.txtVersionActuelle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.txtVersionActuelle.TextBackColor = System.Drawing.SystemColors.Control
		'
		'txtVersionDLL
		'
		Me.txtVersionDLL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVersionDLL.LabelText = "Version DLL"
		Me.txtVersionDLL.Location = New System.Drawing.Point(156, 3)
		Me.txtVersionDLL.MaxLength = 32767
		Me.txtVersionDLL.Name = "txtVersionDLL"
		Me.txtVersionDLL.ReadOnly = True
		Me.txtVersionDLL.Size = New System.Drawing.Size(125, 19)
		Me.txtVersionDLL.TabIndex = 2
		Me.txtVersionDLL.TabStop = False
		Me.txtVersionDLL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.txtVersionDLL.TextBackColor = System.Drawing.SystemColors.Control
		'
		'grpDatabase
		'
		Me.grpDatabase.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.grpDatabase.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grpDatabase.Location = New System.Drawing.Point(0, 0)
		Me.grpDatabase.Name = "grpDatabase"
		'
		'grpDatabase.Panel
		'
		Me.grpDatabase.Panel.Controls.Add(Me.lblConditions)
		Me.grpDatabase.Panel.Controls.Add(Me.KryptonLabel1)
		Me.grpDatabase.Panel.Controls.Add(Me.KryptonGroupBox1)
		Me.grpDatabase.Panel.Controls.Add(Me.btnTestUpdate)
		Me.grpDatabase.Panel.Controls.Add(Me.btnUpdate)
		Me.grpDatabase.Panel.Controls.Add(Me.txtAction)
		Me.grpDatabase.Panel.Controls.Add(Me.txtVersionActuelle)
		Me.grpDatabase.Panel.Controls.Add(Me.txtVersionDLL)
		Me.grpDatabase.Size = New System.Drawing.Size(545, 156)
		Me.grpDatabase.TabIndex = 3
		'
		'KryptonGroupBox1
		'
		Me.KryptonGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroupBox1.Location = New System.Drawing.Point(168, 48)
		Me.KryptonGroupBox1.Name = "KryptonGroupBox1"
		'
		'KryptonGroupBox1.Panel
		'
		Me.KryptonGroupBox1.Panel.Controls.Add(Me.btnTestStoredModules)
		Me.KryptonGroupBox1.Panel.Controls.Add(Me.lblModulesError)
		Me.KryptonGroupBox1.Panel.Controls.Add(Me.PictureBox2)
		Me.KryptonGroupBox1.Panel.Controls.Add(Me.lblModulesOK)
		Me.KryptonGroupBox1.Panel.Controls.Add(Me.PictureBox1)
		Me.KryptonGroupBox1.Size = New System.Drawing.Size(370, 71)
		Me.KryptonGroupBox1.TabIndex = 12
		Me.KryptonGroupBox1.Values.Heading = "Test des modules"
		'
		'btnTestStoredModules
		'
		Me.btnTestStoredModules.Location = New System.Drawing.Point(5, 9)
		Me.btnTestStoredModules.Name = "btnTestStoredModules"
		Me.btnTestStoredModules.Size = New System.Drawing.Size(159, 28)
		Me.btnTestStoredModules.TabIndex = 6
		Me.btnTestStoredModules.Values.Image = CType(resources.GetObject("btnTestStoredModules.Values.Image"), System.Drawing.Image)
		Me.btnTestStoredModules.Values.Text = "Tester les modules"
		'
		'lblModulesError
		'
		Me.lblModulesError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblModulesError.AutoSize = False
		Me.lblModulesError.Location = New System.Drawing.Point(190, 25)
		Me.lblModulesError.Name = "lblModulesError"
		Me.lblModulesError.Size = New System.Drawing.Size(173, 16)
		Me.lblModulesError.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
		Me.lblModulesError.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblModulesError.TabIndex = 11
		Me.lblModulesError.Values.Text = "45 procs, 8 vues, 0 fcts"
		'
		'PictureBox2
		'
		Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
		Me.PictureBox2.Location = New System.Drawing.Point(168, 25)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox2.TabIndex = 9
		Me.PictureBox2.TabStop = False
		'
		'lblModulesOK
		'
		Me.lblModulesOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblModulesOK.AutoSize = False
		Me.lblModulesOK.Location = New System.Drawing.Point(190, 3)
		Me.lblModulesOK.Name = "lblModulesOK"
		Me.lblModulesOK.Size = New System.Drawing.Size(173, 16)
		Me.lblModulesOK.StateCommon.ShortText.Color1 = System.Drawing.Color.Green
		Me.lblModulesOK.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblModulesOK.TabIndex = 10
		Me.lblModulesOK.Values.Text = "45 procs, 8 vues, 0 fcts"
		'
		'PictureBox1
		'
		Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(168, 3)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox1.TabIndex = 8
		Me.PictureBox1.TabStop = False
		'
		'btnTestUpdate
		'
		Me.btnTestUpdate.Location = New System.Drawing.Point(3, 57)
		Me.btnTestUpdate.Name = "btnTestUpdate"
		Me.btnTestUpdate.Size = New System.Drawing.Size(159, 28)
		Me.btnTestUpdate.TabIndex = 5
		Me.btnTestUpdate.Values.Image = CType(resources.GetObject("btnTestUpdate.Values.Image"), System.Drawing.Image)
		Me.btnTestUpdate.Values.Text = "Tester la mise à jour"
		'
		'btnUpdate
		'
		Me.btnUpdate.Location = New System.Drawing.Point(3, 91)
		Me.btnUpdate.Name = "btnUpdate"
		Me.btnUpdate.Size = New System.Drawing.Size(159, 28)
		Me.btnUpdate.TabIndex = 4
		Me.btnUpdate.Values.Image = CType(resources.GetObject("btnUpdate.Values.Image"), System.Drawing.Image)
		Me.btnUpdate.Values.Text = "Lancer la mise à jour"
		'
		'txtAction
		'
		Me.txtAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtAction.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAction.LabelText = "Action à effectuer"
		Me.txtAction.Location = New System.Drawing.Point(287, 3)
		Me.txtAction.MaxLength = 32767
		Me.txtAction.Name = "txtAction"
		Me.txtAction.ReadOnly = True
		Me.txtAction.Size = New System.Drawing.Size(251, 19)
		Me.txtAction.TabIndex = 3
		Me.txtAction.TabStop = False
		Me.txtAction.TextBackColor = System.Drawing.Color.Honeydew
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 28)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(144, 16)
		Me.KryptonLabel1.TabIndex = 13
		Me.KryptonLabel1.Values.Text = "Conditions de mise à jour :"
		'
		'lblConditions
		'
		Me.lblConditions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblConditions.Location = New System.Drawing.Point(153, 28)
		Me.lblConditions.Name = "lblConditions"
		Me.lblConditions.Size = New System.Drawing.Size(72, 16)
		Me.lblConditions.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
		Me.lblConditions.StateCommon.ShortText.Color2 = System.Drawing.Color.Red
		Me.lblConditions.TabIndex = 14
		Me.lblConditions.Values.Text = "EDE >= 145"
		'
		'CtlDatabaseStatus
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.grpDatabase)
		Me.Name = "CtlDatabaseStatus"
		Me.Size = New System.Drawing.Size(545, 156)
		CType(Me.txtVersionActuelle, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtVersionDLL, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.grpDatabase.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpDatabase.Panel.ResumeLayout(False)
		Me.grpDatabase.Panel.PerformLayout()
		CType(Me.grpDatabase, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpDatabase.ResumeLayout(False)
		CType(Me.KryptonGroupBox1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroupBox1.Panel.ResumeLayout(False)
		CType(Me.KryptonGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroupBox1.ResumeLayout(False)
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtVersionActuelle As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents txtVersionDLL As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents grpDatabase As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Friend WithEvents btnUpdate As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents txtAction As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents btnTestUpdate As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnTestStoredModules As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblModulesError As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblModulesOK As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents KryptonGroupBox1 As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Friend WithEvents lblConditions As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
