Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CotisationPrintListe
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CotisationPrintListe))
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.ctlPrinter = New GallaTor.Winforms.Krypton.Controls.PrinterSelector()
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.nud_NbCopies = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Lbl_NbCopies = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_Apercu = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.lblTypeImpression = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(3, 42)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlPrinter)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlDepartement)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.nud_NbCopies)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_NbCopies)
        Me.KryptonGroup1.Size = New System.Drawing.Size(565, 89)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'cmbEspece
        '
        Me.cmbEspece.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(307, 8)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(249, 18)
        Me.cmbEspece.TabIndex = 19
        Me.cmbEspece.Titre = "Espèce"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(6, 8)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(170, 18)
        Me.ctlOrganisme.TabIndex = 16
        '
        'ctlPrinter
        '
        Me.ctlPrinter.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.ctlPrinter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPrinter.Location = New System.Drawing.Point(3, 56)
        Me.ctlPrinter.Name = "ctlPrinter"
        Me.ctlPrinter.Size = New System.Drawing.Size(391, 18)
        Me.ctlPrinter.TabIndex = 15
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(6, 32)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(388, 18)
        Me.cmbTypeCotisation.TabIndex = 14
        Me.cmbTypeCotisation.Titre = "Type"
        '
        'ctlDepartement
        '
        Me.ctlDepartement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.ctlDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDepartement.Location = New System.Drawing.Point(400, 32)
        Me.ctlDepartement.Name = "ctlDepartement"
        Me.ctlDepartement.Size = New System.Drawing.Size(156, 18)
        Me.ctlDepartement.TabIndex = 12
        Me.ctlDepartement.Titre = "Dept."
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(179, 8)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(120, 18)
        Me.ctlAnnee.TabIndex = 7
        Me.ctlAnnee.Titre = "Campagne"
        '
        'nud_NbCopies
        '
        Me.nud_NbCopies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud_NbCopies.Location = New System.Drawing.Point(511, 56)
        Me.nud_NbCopies.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud_NbCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_NbCopies.Name = "nud_NbCopies"
        Me.nud_NbCopies.Size = New System.Drawing.Size(45, 19)
        Me.nud_NbCopies.TabIndex = 6
        Me.nud_NbCopies.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nud_NbCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Lbl_NbCopies
        '
        Me.Lbl_NbCopies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_NbCopies.Location = New System.Drawing.Point(401, 57)
        Me.Lbl_NbCopies.Name = "Lbl_NbCopies"
        Me.Lbl_NbCopies.Size = New System.Drawing.Size(102, 16)
        Me.Lbl_NbCopies.TabIndex = 2
        Me.Lbl_NbCopies.Values.Text = "Nombre de copies"
        '
        'Btn_Apercu
        '
        Me.Btn_Apercu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Apercu.Location = New System.Drawing.Point(92, 137)
        Me.Btn_Apercu.Name = "Btn_Apercu"
        Me.Btn_Apercu.Size = New System.Drawing.Size(168, 25)
        Me.Btn_Apercu.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Apercu.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Apercu.TabIndex = 2
        Me.Btn_Apercu.Values.Image = CType(resources.GetObject("Btn_Apercu.Values.Image"), System.Drawing.Image)
        Me.Btn_Apercu.Values.Text = "Apercu avant impression"
        '
        'Btn_Print
        '
        Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Print.Location = New System.Drawing.Point(4, 137)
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
        Me.Btn_Fermer.Location = New System.Drawing.Point(498, 137)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Location = New System.Drawing.Point(4, 10)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.lblTypeImpression)
        Me.KryptonGroup2.Size = New System.Drawing.Size(565, 26)
        Me.KryptonGroup2.TabIndex = 4
        '
        'lblTypeImpression
        '
        Me.lblTypeImpression.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTypeImpression.Location = New System.Drawing.Point(0, 0)
        Me.lblTypeImpression.Name = "lblTypeImpression"
        Me.lblTypeImpression.Size = New System.Drawing.Size(563, 24)
        Me.lblTypeImpression.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.lblTypeImpression.TabIndex = 0
        Me.lblTypeImpression.Values.Text = "Test"
        '
        'CotisationPrintListe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 197)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.Btn_Apercu)
        Me.Controls.Add(Me.Btn_Print)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CotisationPrintListe"
        Me.ShowInTaskbar = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Facturation - Cotisation - Impression des listes"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.Btn_Print, 0)
        Me.Controls.SetChildIndex(Me.Btn_Apercu, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents Lbl_NbCopies As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Btn_Apercu As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents nud_NbCopies As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents ctlDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents lblTypeImpression As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlPrinter As GallaTor.Winforms.Krypton.Controls.PrinterSelector
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox

End Class
End Namespace
