Namespace Elevage.Winforms.Krypton.Forms.Ipg
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ExportEco68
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportEco68))
		Me.txtFile = New GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox()
		Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.btnExtract = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.txtDtExtractFrom = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		CType(Me.txtFile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup1.Panel.SuspendLayout()
		Me.KryptonGroup1.SuspendLayout()
		CType(Me.txtDtExtractFrom, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtFile
		'
		Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFile.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFile.LabelText = "Chemin de destination du fichier CSV"
		Me.txtFile.Location = New System.Drawing.Point(3, 33)
		Me.txtFile.Name = "txtFile"
		Me.txtFile.ReadOnly = True
		Me.txtFile.Size = New System.Drawing.Size(632, 22)
		Me.txtFile.TabIndex = 6
		'
		'btnFermer
		'
		Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnFermer.Location = New System.Drawing.Point(641, 29)
		Me.btnFermer.Name = "btnFermer"
		Me.btnFermer.Size = New System.Drawing.Size(70, 26)
		Me.btnFermer.TabIndex = 5
		Me.btnFermer.Values.Text = "Fermer"
		'
		'btnExtract
		'
		Me.btnExtract.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnExtract.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnExtract.Location = New System.Drawing.Point(494, 61)
		Me.btnExtract.Name = "btnExtract"
		Me.btnExtract.Size = New System.Drawing.Size(217, 25)
		Me.btnExtract.TabIndex = 4
		Me.btnExtract.Values.Image = CType(resources.GetObject("btnExtract.Values.Image"), System.Drawing.Image)
		Me.btnExtract.Values.Text = "EXTRAIRE LE FICHIER CSV"
		'
		'KryptonGroup1
		'
		Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup1.Location = New System.Drawing.Point(5, 5)
		Me.KryptonGroup1.Name = "KryptonGroup1"
		'
		'KryptonGroup1.Panel
		'
		Me.KryptonGroup1.Panel.Controls.Add(Me.txtDtExtractFrom)
		Me.KryptonGroup1.Panel.Controls.Add(Me.btnExtract)
		Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup1.Panel.Controls.Add(Me.txtFile)
		Me.KryptonGroup1.Panel.Controls.Add(Me.btnFermer)
		Me.KryptonGroup1.Size = New System.Drawing.Size(725, 102)
		Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup1.StateCommon.Border.Rounding = 7
		Me.KryptonGroup1.TabIndex = 3
		'
		'txtDtExtractFrom
		'
		Me.txtDtExtractFrom.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
		Me.txtDtExtractFrom.CustomFormat = "dd/MM/yyyy"
		Me.txtDtExtractFrom.Font = New System.Drawing.Font("Arial", 8.25!)
		Me.txtDtExtractFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.txtDtExtractFrom.LabelText = "Extraire depuis le"
		Me.txtDtExtractFrom.Location = New System.Drawing.Point(4, 65)
		Me.txtDtExtractFrom.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
		Me.txtDtExtractFrom.MinDate = New Date(1950, 1, 1, 0, 0, 0, 0)
		Me.txtDtExtractFrom.Name = "txtDtExtractFrom"
		Me.txtDtExtractFrom.Size = New System.Drawing.Size(189, 21)
		Me.txtDtExtractFrom.TabIndex = 8
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(308, 29)
		Me.KryptonLabel1.TabIndex = 0
		Me.KryptonLabel1.Values.Text = "Paramètres généraux d'extraction"
		'
		'ExportEco68
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(731, 134)
		Me.Controls.Add(Me.KryptonGroup1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.MaximumSize = New System.Drawing.Size(1400, 173)
		Me.MinimumSize = New System.Drawing.Size(747, 173)
		Me.Name = "ExportEco68"
		Me.ShowStatusStrip = True
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "IPG - Extraction du fichier CSV pour le service ECO68"
		Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
		CType(Me.txtFile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.Panel.ResumeLayout(False)
		Me.KryptonGroup1.Panel.PerformLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.ResumeLayout(False)
		CType(Me.txtDtExtractFrom, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton

	Private WithEvents btnExtract As ComponentFactory.Krypton.Toolkit.KryptonButton

	Private WithEvents txtFile As GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox

	Private WithEvents Col_DtPassage As DataGridViewTextBoxColumn

	Private WithEvents Col_DtEncaissement As DataGridViewTextBoxColumn

	Private WithEvents Col_NbIPG As DataGridViewTextBoxColumn

	Private WithEvents Col_NbGDS As DataGridViewTextBoxColumn

	Private WithEvents Col_NbFDSEA As DataGridViewTextBoxColumn

	Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup

	Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents txtDtExtractFrom As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
End Class
End Namespace
