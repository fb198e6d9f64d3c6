Imports GallaTor.Winforms.Krypton.Controls

Namespace Forms.Editions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditionMasseCotis
    Inherits Lordaren.Winforms.Krypton.Forms.Editions.EditionMasse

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
        Me.radFacture = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.radPrelevement_TitreNonTeste = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.radTous = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.radPrelevement_TitreRealise = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.radPrelevement_TitreNonRealise = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.radTousPrelOK = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        CType(Me.GrpboxListe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxListe.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpboxListe.Panel.SuspendLayout()
        Me.GrpboxListe.SuspendLayout()
        CType(Me.GrpboxSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxSelection.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpboxSelection.Panel.SuspendLayout()
        Me.GrpboxSelection.SuspendLayout()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrpboxListe.Panel
        '
        Me.GrpboxListe.Panel.Controls.Add(Me.radTousPrelOK)
        Me.GrpboxListe.Panel.Controls.Add(Me.radPrelevement_TitreNonRealise)
        Me.GrpboxListe.Panel.Controls.Add(Me.radPrelevement_TitreRealise)
        Me.GrpboxListe.Panel.Controls.Add(Me.radTous)
        Me.GrpboxListe.Panel.Controls.Add(Me.radPrelevement_TitreNonTeste)
        Me.GrpboxListe.Panel.Controls.Add(Me.radFacture)
        Me.GrpboxListe.StateCommon.Border.DrawBorders = CType(CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.GrpboxListe.StateCommon.Border.Rounding = 7
        '
        'GrpboxSelection.Panel
        '
        Me.GrpboxSelection.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.GrpboxSelection.StateCommon.Border.DrawBorders = CType(CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.GrpboxSelection.StateCommon.Border.Rounding = 7
        '
        'radFacture
        '
        Me.radFacture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radFacture.Location = New System.Drawing.Point(238, 24)
        Me.radFacture.Name = "radFacture"
        Me.radFacture.Size = New System.Drawing.Size(61, 16)
        Me.radFacture.TabIndex = 3
        Me.radFacture.Values.Text = "Facture"
        '
        'radPrelevement_TitreNonTeste
        '
        Me.radPrelevement_TitreNonTeste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radPrelevement_TitreNonTeste.Location = New System.Drawing.Point(525, 24)
        Me.radPrelevement_TitreNonTeste.Name = "radPrelevement_TitreNonTeste"
        Me.radPrelevement_TitreNonTeste.Size = New System.Drawing.Size(192, 16)
        Me.radPrelevement_TitreNonTeste.TabIndex = 5
        Me.radPrelevement_TitreNonTeste.Values.Text = "Prélèvement - Titre réalisé ou non"
        '
        'radTous
        '
        Me.radTous.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radTous.Location = New System.Drawing.Point(238, 3)
        Me.radTous.Name = "radTous"
        Me.radTous.Size = New System.Drawing.Size(47, 16)
        Me.radTous.TabIndex = 0
        Me.radTous.Values.Text = "Tous"
        '
        'radPrelevement_TitreRealise
        '
        Me.radPrelevement_TitreRealise.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radPrelevement_TitreRealise.Location = New System.Drawing.Point(524, 2)
        Me.radPrelevement_TitreRealise.Name = "radPrelevement_TitreRealise"
        Me.radPrelevement_TitreRealise.Size = New System.Drawing.Size(155, 16)
        Me.radPrelevement_TitreRealise.TabIndex = 2
        Me.radPrelevement_TitreRealise.Values.Text = "Prélèvement - Titre réalisé"
        '
        'radPrelevement_TitreNonRealise
        '
        Me.radPrelevement_TitreNonRealise.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radPrelevement_TitreNonRealise.Location = New System.Drawing.Point(305, 24)
        Me.radPrelevement_TitreNonRealise.Name = "radPrelevement_TitreNonRealise"
        Me.radPrelevement_TitreNonRealise.Size = New System.Drawing.Size(177, 16)
        Me.radPrelevement_TitreNonRealise.TabIndex = 4
        Me.radPrelevement_TitreNonRealise.Values.Text = "Prélèvement - Titre non réalisé"
        '
        'radTousPrelOK
        '
        Me.radTousPrelOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radTousPrelOK.Checked = True
        Me.radTousPrelOK.Location = New System.Drawing.Point(305, 3)
        Me.radTousPrelOK.Name = "radTousPrelOK"
        Me.radTousPrelOK.Size = New System.Drawing.Size(207, 16)
        Me.radTousPrelOK.TabIndex = 1
        Me.radTousPrelOK.Values.Text = "Facture + Prélèvement (Titre réalisé)"
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotisation.BackColor = System.Drawing.Color.White
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.StateNormalBack
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(12, 39)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(634, 18)
        Me.cmbTypeCotisation.TabIndex = 9
        Me.cmbTypeCotisation.Titre = "Type de cotisation"
        '
        'EditionMasseCotis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 490)
        Me.Name = "EditionMasseCotis"
        Me.ShowStatusStrip = True
        Me.Text = "EditionMasseFact"
        CType(Me.GrpboxListe.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxListe.Panel.ResumeLayout(False)
        Me.GrpboxListe.Panel.PerformLayout()
        CType(Me.GrpboxListe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxListe.ResumeLayout(False)
        CType(Me.GrpboxSelection.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxSelection.Panel.ResumeLayout(False)
        CType(Me.GrpboxSelection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxSelection.ResumeLayout(False)
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents radFacture As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents radPrelevement_TitreNonTeste As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents radTous As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents radPrelevement_TitreRealise As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents radPrelevement_TitreNonRealise As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents radTousPrelOK As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents cmbTypeCotisation As LabeledComboBox
End Class
End Namespace
