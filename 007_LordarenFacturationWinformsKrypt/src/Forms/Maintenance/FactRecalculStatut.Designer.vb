Namespace Forms.Maintenance
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FactRecalculStatut
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FactRecalculStatut))
    Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_LanceTraitement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.ctl_Organisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
    Me.radTout = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.radPrestation = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.cmbTypePrestation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.btnLoadFactures = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.ctl_Organisme, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbTypePrestation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Btn_Fermer
    '
    Me.Btn_Fermer.Location = New System.Drawing.Point(527, 139)
    Me.Btn_Fermer.Name = "Btn_Fermer"
    Me.Btn_Fermer.Size = New System.Drawing.Size(70, 30)
    Me.Btn_Fermer.TabIndex = 3
    Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
    Me.Btn_Fermer.Values.Text = "Fermer"
    '
    'Btn_LanceTraitement
    '
    Me.Btn_LanceTraitement.Location = New System.Drawing.Point(178, 139)
    Me.Btn_LanceTraitement.Name = "Btn_LanceTraitement"
    Me.Btn_LanceTraitement.Size = New System.Drawing.Size(160, 29)
    Me.Btn_LanceTraitement.TabIndex = 2
    Me.Btn_LanceTraitement.Values.Image = CType(resources.GetObject("Btn_LanceTraitement.Values.Image"), System.Drawing.Image)
    Me.Btn_LanceTraitement.Values.Text = "Lancer le traitement"
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Location = New System.Drawing.Point(6, 6)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctl_Organisme)
    Me.KryptonGroup1.Panel.Controls.Add(Me.radTout)
    Me.KryptonGroup1.Panel.Controls.Add(Me.radPrestation)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypePrestation)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
    Me.KryptonGroup1.Size = New System.Drawing.Size(602, 127)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 0
    '
    'ctl_Organisme
    '
    Me.ctl_Organisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContainerArea
    Me.ctl_Organisme.Comptabilite = Nothing
    Me.ctl_Organisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
    Me.ctl_Organisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ctl_Organisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
    Me.ctl_Organisme.Location = New System.Drawing.Point(175, 30)
    Me.ctl_Organisme.Name = "ctl_Organisme"
    Me.ctl_Organisme.Organisme = Nothing
    Me.ctl_Organisme.Size = New System.Drawing.Size(413, 18)
    Me.ctl_Organisme.TabIndex = 2
    '
    'radTout
    '
    Me.radTout.Location = New System.Drawing.Point(45, 84)
    Me.radTout.Name = "radTout"
    Me.radTout.Size = New System.Drawing.Size(133, 16)
    Me.radTout.TabIndex = 5
    Me.radTout.Values.Text = "Toutes les prestations"
    '
    'radPrestation
    '
    Me.radPrestation.Checked = True
    Me.radPrestation.Location = New System.Drawing.Point(45, 58)
    Me.radPrestation.Name = "radPrestation"
    Me.radPrestation.Size = New System.Drawing.Size(148, 16)
    Me.radPrestation.TabIndex = 3
    Me.radPrestation.Values.Text = "Uniquement la prestation"
    '
    'cmbTypePrestation
    '
    Me.cmbTypePrestation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContainerArea
    Me.cmbTypePrestation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbTypePrestation.Location = New System.Drawing.Point(212, 58)
    Me.cmbTypePrestation.Name = "cmbTypePrestation"
    Me.cmbTypePrestation.ShowLabel = False
    Me.cmbTypePrestation.Size = New System.Drawing.Size(376, 18)
    Me.cmbTypePrestation.TabIndex = 4
    Me.cmbTypePrestation.Titre = ""
    '
    'ctlAnnee
    '
    Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContainerArea
    Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ctlAnnee.Location = New System.Drawing.Point(3, 30)
    Me.ctlAnnee.Name = "ctlAnnee"
    Me.ctlAnnee.Size = New System.Drawing.Size(163, 18)
    Me.ctlAnnee.TabIndex = 1
    Me.ctlAnnee.Titre = "Factures de l'année"
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
    Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(217, 24)
    Me.KryptonLabel2.TabIndex = 0
    Me.KryptonLabel2.Values.Text = "Paramètres du traitement"
    '
    'btnLoadFactures
    '
    Me.btnLoadFactures.Location = New System.Drawing.Point(12, 139)
    Me.btnLoadFactures.Name = "btnLoadFactures"
    Me.btnLoadFactures.Size = New System.Drawing.Size(160, 29)
    Me.btnLoadFactures.TabIndex = 1
    Me.btnLoadFactures.Values.Image = CType(resources.GetObject("btnLoadFactures.Values.Image"), System.Drawing.Image)
    Me.btnLoadFactures.Values.Text = "Charger les factures"
    '
    'FactRecalculStatut
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(609, 206)
    Me.ControlBox = False
    Me.Controls.Add(Me.btnLoadFactures)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Controls.Add(Me.Btn_Fermer)
    Me.Controls.Add(Me.Btn_LanceTraitement)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FactRecalculStatut"
    Me.ShowSizeGrip = False
    Me.ShowStatusStrip = True
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.Text = "Facturation - Maintenance - Recalcul des statuts"
    Me.Controls.SetChildIndex(Me.Btn_LanceTraitement, 0)
    Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    Me.Controls.SetChildIndex(Me.btnLoadFactures, 0)
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.ctl_Organisme, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbTypePrestation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents Btn_LanceTraitement As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
  Private WithEvents cmbTypePrestation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Private WithEvents radTout As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents radPrestation As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents btnLoadFactures As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents ctl_Organisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
End Class
End Namespace
