Imports GallaTor.Winforms.Core

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CotisationBilan
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

		'Form remplace la méthode Dispose pour nettoyer la liste des composants.
		<System.Diagnostics.DebuggerNonUserCode()>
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

		'REMARQUE : la procédure suivant est requise par le Concepteur Windows Form
		'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
		'Ne la modifiez pas à l'aide de l'éditeur de code.
		<System.Diagnostics.DebuggerStepThrough()>
		Private Sub InitializeComponent()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CotisationBilan))
			Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
			Me.cmbTypeSelection = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
			Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
			Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
			Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
			Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
			Me.Btn_Apercu = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.btnBilan = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.btnExportExcel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.ctlSaveXls = New System.Windows.Forms.SaveFileDialog()
			CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.KryptonGroup1.Panel.SuspendLayout()
			Me.KryptonGroup1.SuspendLayout()
			CType(Me.cmbTypeSelection, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.SuspendLayout()
			'
			'KryptonGroup1
			'
			Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
			Me.KryptonGroup1.Location = New System.Drawing.Point(4, 12)
			Me.KryptonGroup1.Name = "KryptonGroup1"
			'
			'KryptonGroup1.Panel
			'
			Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeSelection)
			Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
			Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
			Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
			Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
			Me.KryptonGroup1.Size = New System.Drawing.Size(658, 94)
			Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
			Me.KryptonGroup1.StateCommon.Border.Rounding = 7
			Me.KryptonGroup1.TabIndex = 0
			'
			'cmbTypeSelection
			'
			Me.cmbTypeSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmbTypeSelection.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
			Me.cmbTypeSelection.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.cmbTypeSelection.Location = New System.Drawing.Point(6, 56)
			Me.cmbTypeSelection.Name = "cmbTypeSelection"
			Me.cmbTypeSelection.Size = New System.Drawing.Size(638, 18)
			Me.cmbTypeSelection.TabIndex = 4
			Me.cmbTypeSelection.Titre = "Type de sélection"
			'
			'cmbEspece
			'
			Me.cmbEspece.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
			Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.cmbEspece.Location = New System.Drawing.Point(307, 8)
			Me.cmbEspece.Name = "cmbEspece"
			Me.cmbEspece.Size = New System.Drawing.Size(337, 18)
			Me.cmbEspece.TabIndex = 2
			Me.cmbEspece.Titre = "Espèce"
			'
			'ctlOrganisme
			'
			Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
			Me.ctlOrganisme.Comptabilite = Nothing
			Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
			Me.ctlOrganisme.Location = New System.Drawing.Point(6, 8)
			Me.ctlOrganisme.Name = "ctlOrganisme"
			Me.ctlOrganisme.Organisme = Nothing
			Me.ctlOrganisme.Size = New System.Drawing.Size(170, 18)
			Me.ctlOrganisme.TabIndex = 0
			'
			'cmbTypeCotisation
			'
			Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
			Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.cmbTypeCotisation.Location = New System.Drawing.Point(6, 32)
			Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
			Me.cmbTypeCotisation.Size = New System.Drawing.Size(638, 18)
			Me.cmbTypeCotisation.TabIndex = 3
			Me.cmbTypeCotisation.Titre = "Type de cotisation"
			'
			'ctlAnnee
			'
			Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
			Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.ctlAnnee.Location = New System.Drawing.Point(179, 8)
			Me.ctlAnnee.Name = "ctlAnnee"
			Me.ctlAnnee.Size = New System.Drawing.Size(119, 18)
			Me.ctlAnnee.TabIndex = 1
			Me.ctlAnnee.Titre = "Campagne"
			'
			'Btn_Apercu
			'
			Me.Btn_Apercu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.Btn_Apercu.Location = New System.Drawing.Point(92, 112)
			Me.Btn_Apercu.Name = "Btn_Apercu"
			Me.Btn_Apercu.Size = New System.Drawing.Size(155, 25)
			Me.Btn_Apercu.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
			Me.Btn_Apercu.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
			Me.Btn_Apercu.TabIndex = 2
			Me.Btn_Apercu.Values.Image = CType(resources.GetObject("Btn_Apercu.Values.Image"), System.Drawing.Image)
			Me.Btn_Apercu.Values.Text = "Apercu avant impression"
			'
			'Btn_Print
			'
			Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.Btn_Print.Location = New System.Drawing.Point(4, 112)
			Me.Btn_Print.Name = "Btn_Print"
			Me.Btn_Print.Size = New System.Drawing.Size(82, 25)
			Me.Btn_Print.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
			Me.Btn_Print.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
			Me.Btn_Print.TabIndex = 1
			Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
			Me.Btn_Print.Values.Text = "Imprimer"
			'
			'Btn_Fermer
			'
			Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Btn_Fermer.Location = New System.Drawing.Point(591, 112)
			Me.Btn_Fermer.Name = "Btn_Fermer"
			Me.Btn_Fermer.Size = New System.Drawing.Size(71, 25)
			Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
			Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
			Me.Btn_Fermer.TabIndex = 5
			Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
			Me.Btn_Fermer.Values.Text = "Fermer"
			'
			'btnBilan
			'
			Me.btnBilan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.btnBilan.Location = New System.Drawing.Point(296, 112)
			Me.btnBilan.Name = "btnBilan"
			Me.btnBilan.Size = New System.Drawing.Size(95, 25)
			Me.btnBilan.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
			Me.btnBilan.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
			Me.btnBilan.TabIndex = 3
			Me.btnBilan.Values.Image = CType(resources.GetObject("btnBilan.Values.Image"), System.Drawing.Image)
			Me.btnBilan.Values.Text = "Voir le bilan"
			'
			'btnExportExcel
			'
			Me.btnExportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.btnExportExcel.Location = New System.Drawing.Point(397, 112)
			Me.btnExportExcel.Name = "btnExportExcel"
			Me.btnExportExcel.Size = New System.Drawing.Size(155, 25)
			Me.btnExportExcel.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
			Me.btnExportExcel.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
			Me.btnExportExcel.TabIndex = 4
			Me.btnExportExcel.Values.Image = CType(resources.GetObject("btnExportExcel.Values.Image"), System.Drawing.Image)
			Me.btnExportExcel.Values.Text = "Exporter liste vers Excel"
			'
			'ctlSaveXls
			'
			'
			'CotisationBilan
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.ClientSize = New System.Drawing.Size(670, 168)
			Me.ControlBox = False
			Me.Controls.Add(Me.btnExportExcel)
			Me.Controls.Add(Me.btnBilan)
			Me.Controls.Add(Me.Btn_Apercu)
			Me.Controls.Add(Me.Btn_Print)
			Me.Controls.Add(Me.Btn_Fermer)
			Me.Controls.Add(Me.KryptonGroup1)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "CotisationBilan"
			Me.ShowInTaskbar = False
			Me.ShowStatusStrip = True
			Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
			Me.Text = "Facturation - Cotisation - Bilan et extractions par type de cotisation"
			Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
			Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
			Me.Controls.SetChildIndex(Me.Btn_Print, 0)
			Me.Controls.SetChildIndex(Me.Btn_Apercu, 0)
			Me.Controls.SetChildIndex(Me.btnBilan, 0)
			Me.Controls.SetChildIndex(Me.btnExportExcel, 0)
			CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup1.Panel.ResumeLayout(False)
			CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup1.ResumeLayout(False)
			CType(Me.cmbTypeSelection, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

		Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
		Private WithEvents Btn_Apercu As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
		Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
		Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
		Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
		Private WithEvents btnBilan As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents cmbTypeSelection As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
		Private WithEvents btnExportExcel As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents ctlSaveXls As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
