Imports ComponentFactory.Krypton.Toolkit

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public NotInheritable Class CotisationBilanPeriode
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CotisationBilanPeriode))
            Me.KryptonGroup1 = New KryptonGroup()
            Me.dtRechFin = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
            Me.dtRechDebut = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
            Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
            Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
            Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
            Me.Btn_Apercu = New KryptonButton()
            Me.Btn_Print = New KryptonButton()
            Me.Btn_Fermer = New KryptonButton()
            Me.btnBilan = New KryptonButton()
            Me.btnExportExcel = New KryptonButton()
            Me.ctlSaveXls = New SaveFileDialog()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup1.Panel.SuspendLayout()
            Me.KryptonGroup1.SuspendLayout()
            CType(Me.dtRechFin, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dtRechDebut, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'KryptonGroup1
            '
            Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup1.Location = New System.Drawing.Point(4, 12)
            Me.KryptonGroup1.Name = "KryptonGroup1"
            '
            'KryptonGroup1.Panel
            '
            Me.KryptonGroup1.Panel.Controls.Add(Me.dtRechFin)
            Me.KryptonGroup1.Panel.Controls.Add(Me.dtRechDebut)
            Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
            Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
            Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
            Me.KryptonGroup1.Size = New System.Drawing.Size(658, 64)
            Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup1.StateCommon.Border.Rounding = 7
            Me.KryptonGroup1.TabIndex = 0
            '
            'dtRechFin
            '
            Me.dtRechFin.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Inherit
            Me.dtRechFin.CustomNullText = " à renseigner"
            Me.dtRechFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.dtRechFin.LabelText = "et le"
            Me.dtRechFin.Location = New System.Drawing.Point(357, 32)
            Me.dtRechFin.MaxDate = New DateTime(9998, 12, 31, 0, 0, 0, 0)
            Me.dtRechFin.MinDate = New DateTime(1753, 1, 1, 0, 0, 0, 0)
            Me.dtRechFin.Name = "dtRechFin"
            Me.dtRechFin.Size = New System.Drawing.Size(118, 18)
            Me.dtRechFin.TabIndex = 4
            '
            'dtRechDebut
            '
            Me.dtRechDebut.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Inherit
            Me.dtRechDebut.CustomNullText = " à renseigner"
            Me.dtRechDebut.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.dtRechDebut.LabelText = "Bilan à extraire selon les bordereaux émis entre le"
            Me.dtRechDebut.Location = New System.Drawing.Point(6, 32)
            Me.dtRechDebut.MaxDate = New DateTime(9998, 12, 31, 0, 0, 0, 0)
            Me.dtRechDebut.MinDate = New DateTime(1753, 1, 1, 0, 0, 0, 0)
            Me.dtRechDebut.Name = "dtRechDebut"
            Me.dtRechDebut.Size = New System.Drawing.Size(345, 18)
            Me.dtRechDebut.TabIndex = 3
            '
            'cmbEspece
            '
            Me.cmbEspece.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Inherit
            Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmbEspece.Location = New System.Drawing.Point(307, 8)
            Me.cmbEspece.Name = "cmbEspece"
            Me.cmbEspece.Size = New System.Drawing.Size(337, 18)
            Me.cmbEspece.TabIndex = 2
            Me.cmbEspece.Titre = "Espèce"
            '
            'ctlOrganisme
            '
            Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Inherit
            Me.ctlOrganisme.Comptabilite = Nothing
            Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.ToutOrganisme
            Me.ctlOrganisme.Location = New System.Drawing.Point(6, 8)
            Me.ctlOrganisme.Name = "ctlOrganisme"
            Me.ctlOrganisme.Organisme = Nothing
            Me.ctlOrganisme.Size = New System.Drawing.Size(170, 21)
            Me.ctlOrganisme.TabIndex = 0
            '
            'ctlAnnee
            '
            Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Inherit
            Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlAnnee.Location = New System.Drawing.Point(182, 8)
            Me.ctlAnnee.Name = "ctlAnnee"
            Me.ctlAnnee.Size = New System.Drawing.Size(119, 18)
            Me.ctlAnnee.TabIndex = 1
            Me.ctlAnnee.Titre = "Campagne"
            '
            'Btn_Apercu
            '
            Me.Btn_Apercu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Btn_Apercu.Location = New System.Drawing.Point(92, 82)
            Me.Btn_Apercu.Name = "Btn_Apercu"
            Me.Btn_Apercu.Size = New System.Drawing.Size(155, 25)
            Me.Btn_Apercu.StateCommon.Content.Image.ImageH = CType(0, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Apercu.StateCommon.Content.ShortText.TextH = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Apercu.TabIndex = 2
            Me.Btn_Apercu.Values.Image = CType(resources.GetObject("Btn_Apercu.Values.Image"), System.Drawing.Image)
            Me.Btn_Apercu.Values.Text = "Apercu avant impression"
            '
            'Btn_Print
            '
            Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Btn_Print.Location = New System.Drawing.Point(4, 82)
            Me.Btn_Print.Name = "Btn_Print"
            Me.Btn_Print.Size = New System.Drawing.Size(82, 25)
            Me.Btn_Print.StateCommon.Content.Image.ImageH = CType(0, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Print.StateCommon.Content.ShortText.TextH = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Print.TabIndex = 1
            Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
            Me.Btn_Print.Values.Text = "Imprimer"
            '
            'Btn_Fermer
            '
            Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Btn_Fermer.Location = New System.Drawing.Point(591, 82)
            Me.Btn_Fermer.Name = "Btn_Fermer"
            Me.Btn_Fermer.Size = New System.Drawing.Size(71, 25)
            Me.Btn_Fermer.StateCommon.Content.Image.ImageH = CType(0, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.Btn_Fermer.TabIndex = 5
            Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
            Me.Btn_Fermer.Values.Text = "Fermer"
            '
            'btnBilan
            '
            Me.btnBilan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnBilan.Location = New System.Drawing.Point(296, 82)
            Me.btnBilan.Name = "btnBilan"
            Me.btnBilan.Size = New System.Drawing.Size(95, 25)
            Me.btnBilan.StateCommon.Content.Image.ImageH = CType(0, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.btnBilan.StateCommon.Content.ShortText.TextH = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.btnBilan.TabIndex = 3
            Me.btnBilan.Values.Image = CType(resources.GetObject("btnBilan.Values.Image"), System.Drawing.Image)
            Me.btnBilan.Values.Text = "Voir le bilan"
            '
            'btnExportExcel
            '
            Me.btnExportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnExportExcel.Location = New System.Drawing.Point(397, 82)
            Me.btnExportExcel.Name = "btnExportExcel"
            Me.btnExportExcel.Size = New System.Drawing.Size(155, 25)
            Me.btnExportExcel.StateCommon.Content.Image.ImageH = CType(0, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.btnExportExcel.StateCommon.Content.ShortText.TextH = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign)
            Me.btnExportExcel.TabIndex = 4
            Me.btnExportExcel.Values.Image = CType(resources.GetObject("btnExportExcel.Values.Image"), System.Drawing.Image)
            Me.btnExportExcel.Values.Text = "Exporter liste vers Excel"
            '
            'CotisationBilanPeriode
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(670, 138)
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
            Me.Name = "CotisationBilanPeriode"
            Me.ShowInTaskbar = False
            Me.ShowStatusStrip = True
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.Text = "Facturation - Cotisation - Bilan et extractions par bordereau"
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
            CType(Me.dtRechFin, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dtRechDebut, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Private WithEvents KryptonGroup1 As KryptonGroup
        Private WithEvents Btn_Apercu As KryptonButton
        Private WithEvents Btn_Print As KryptonButton
        Private WithEvents Btn_Fermer As KryptonButton
        Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
        Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Private WithEvents btnBilan As KryptonButton
        Private WithEvents btnExportExcel As KryptonButton
        Private WithEvents ctlSaveXls As SaveFileDialog
        Friend WithEvents dtRechDebut As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Friend WithEvents dtRechFin As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    End Class
End Namespace
