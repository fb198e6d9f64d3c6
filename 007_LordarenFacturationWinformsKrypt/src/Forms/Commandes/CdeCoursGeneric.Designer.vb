Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Winforms.Krypton.Controls

Namespace Forms.Commandes

  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class CdeCoursGeneric
    Inherits BaseForm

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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CdeCoursGeneric))
      Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.cmbCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
      Me.btnVisualiser = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
      Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup2.Panel.SuspendLayout()
      Me.KryptonGroup2.SuspendLayout()
      CType(Me.cmbCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'btnFermer
      '
      Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnFermer.Location = New System.Drawing.Point(502, 62)
      Me.btnFermer.Name = "btnFermer"
      Me.btnFermer.Size = New System.Drawing.Size(70, 26)
      Me.btnFermer.TabIndex = 5
      Me.btnFermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
      Me.btnFermer.Values.Text = "Fermer"
      '
      'KryptonGroup2
      '
      Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
              Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup2.Location = New System.Drawing.Point(2, 84)
      Me.KryptonGroup2.Name = "KryptonGroup2"
      '
      'KryptonGroup2.Panel
      '
      Me.KryptonGroup2.Panel.Controls.Add(Me.cmbCategorie)
      Me.KryptonGroup2.Panel.Controls.Add(Me.btnVisualiser)
      Me.KryptonGroup2.Panel.Controls.Add(Me.ctlAnnee)
      Me.KryptonGroup2.Panel.Controls.Add(Me.ctlOrganisme)
      Me.KryptonGroup2.Panel.Controls.Add(Me.btnFermer)
      Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
      Me.KryptonGroup2.Size = New System.Drawing.Size(584, 103)
      Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
              Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
              Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup2.StateCommon.Border.Rounding = 7
      Me.KryptonGroup2.TabIndex = 0
      '
      'cmbCategorie
      '
      Me.cmbCategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
              Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmbCategorie.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
      Me.cmbCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmbCategorie.Location = New System.Drawing.Point(267, 33)
      Me.cmbCategorie.Name = "cmbCategorie"
      Me.cmbCategorie.Size = New System.Drawing.Size(304, 18)
      Me.cmbCategorie.TabIndex = 3
      Me.cmbCategorie.Titre = "Catégorie"
      '
      'btnVisualiser
      '
      Me.btnVisualiser.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me.btnVisualiser.Location = New System.Drawing.Point(150, 62)
      Me.btnVisualiser.Name = "btnVisualiser"
      Me.btnVisualiser.Size = New System.Drawing.Size(278, 26)
      Me.btnVisualiser.TabIndex = 4
      Me.btnVisualiser.Values.Image = CType(resources.GetObject("btnVisualiser.Values.Image"), System.Drawing.Image)
      Me.btnVisualiser.Values.Text = "Accèder aux commandes/prestations en cours"
      '
      'ctlAnnee
      '
      Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
      Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ctlAnnee.Location = New System.Drawing.Point(160, 33)
      Me.ctlAnnee.Name = "ctlAnnee"
      Me.ctlAnnee.Size = New System.Drawing.Size(97, 18)
      Me.ctlAnnee.TabIndex = 2
      '
      'ctlOrganisme
      '
      Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
      Me.ctlOrganisme.Comptabilite = Nothing
      Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
      Me.ctlOrganisme.Location = New System.Drawing.Point(7, 33)
      Me.ctlOrganisme.Name = "ctlOrganisme"
      Me.ctlOrganisme.Organisme = Nothing
      Me.ctlOrganisme.Size = New System.Drawing.Size(147, 18)
      Me.ctlOrganisme.TabIndex = 1
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.Size = New System.Drawing.Size(88, 24)
      Me.KryptonLabel1.TabIndex = 0
      Me.KryptonLabel1.Values.Text = "Sélection"
      '
      'CdeCoursGeneric
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
      Me.BanniereTexte = "Cette fenêtre vous permet d'accéder aux commandes et prestation en cours. Il ser" & _
          "a possible créer, modifier, supprimer ou regrouper ces prestations."
      Me.BanniereTitre = "Visualisation des commandes/prestations en cours"
      Me.ClientSize = New System.Drawing.Size(588, 212)
      Me.Controls.Add(Me.KryptonGroup2)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximumSize = New System.Drawing.Size(10000, 251)
      Me.MinimumSize = New System.Drawing.Size(604, 251)
      Me.Name = "CdeCoursGeneric"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Commande - Visualisation des commandes/prestations en cours"
      Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.Panel.ResumeLayout(False)
      Me.KryptonGroup2.Panel.PerformLayout()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.ResumeLayout(False)
      CType(Me.cmbCategorie, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ctlAnnee As AnneeSelector
    Friend WithEvents ctlOrganisme As OrganismeSelector
    Friend WithEvents cmbCategorie As LabeledComboBox
    Friend WithEvents btnVisualiser As ComponentFactory.Krypton.Toolkit.KryptonButton

  End Class

End Namespace
