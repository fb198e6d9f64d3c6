Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CtlFactureMajDetailCotisationVolaille
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlFactureMajDetailCotisationVolaille))
        Me.lblIdDetail = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dBindMajDetailVolaille = New System.Windows.Forms.BindingSource(Me.components)
        Me.Lbl_IDArticle_Tit = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnNewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnEffacerDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSupprimerDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnModifierDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnAjouterDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Titre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblQuantiteVolaille = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.lblDtFinVolaille = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.lblDtDebutVolaille = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.cmbTypeVolaille = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        CType(Me.dBindMajDetailVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblQuantiteVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDtFinVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDtDebutVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeVolaille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblIdDetail
        '
        Me.lblIdDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIdDetail.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindMajDetailVolaille, "IdDetailCotisationVolaille", True))
        Me.lblIdDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdDetail.ForeColor = System.Drawing.Color.Purple
        Me.lblIdDetail.Location = New System.Drawing.Point(509, 0)
        Me.lblIdDetail.Name = "lblIdDetail"
        Me.lblIdDetail.Size = New System.Drawing.Size(54, 16)
        Me.lblIdDetail.TabIndex = 2
        Me.lblIdDetail.Values.Text = "9999999"
        '
        'dBindMajDetailVolaille
        '
        Me.dBindMajDetailVolaille.AllowNew = False
        Me.dBindMajDetailVolaille.DataSource = GetType(Lordaren.Facturation.Objets.DetailCotisationVolaille)
        '
        'Lbl_IDArticle_Tit
        '
        Me.Lbl_IDArticle_Tit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_IDArticle_Tit.ForeColor = System.Drawing.Color.Purple
        Me.Lbl_IDArticle_Tit.Location = New System.Drawing.Point(475, 0)
        Me.Lbl_IDArticle_Tit.Name = "Lbl_IDArticle_Tit"
        Me.Lbl_IDArticle_Tit.Size = New System.Drawing.Size(28, 16)
        Me.Lbl_IDArticle_Tit.TabIndex = 1
        Me.Lbl_IDArticle_Tit.Values.Text = "ID :"
        '
        'btnNewDetail
        '
        Me.btnNewDetail.Location = New System.Drawing.Point(6, 46)
        Me.btnNewDetail.Name = "btnNewDetail"
        Me.btnNewDetail.Size = New System.Drawing.Size(76, 26)
        Me.btnNewDetail.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnNewDetail.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnNewDetail.TabIndex = 10
        Me.btnNewDetail.Values.Image = CType(resources.GetObject("btnNewDetail.Values.Image"), System.Drawing.Image)
        Me.btnNewDetail.Values.Text = "Nouveau"
        '
        'btnEffacerDetail
        '
        Me.btnEffacerDetail.Enabled = False
        Me.btnEffacerDetail.Location = New System.Drawing.Point(491, 46)
        Me.btnEffacerDetail.Name = "btnEffacerDetail"
        Me.btnEffacerDetail.Size = New System.Drawing.Size(72, 26)
        Me.btnEffacerDetail.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnEffacerDetail.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnEffacerDetail.TabIndex = 11
        Me.btnEffacerDetail.Values.Image = CType(resources.GetObject("btnEffacerDetail.Values.Image"), System.Drawing.Image)
        Me.btnEffacerDetail.Values.Text = "Effacer"
        '
        'btnSupprimerDetail
        '
        Me.btnSupprimerDetail.Enabled = False
        Me.btnSupprimerDetail.Location = New System.Drawing.Point(328, 46)
        Me.btnSupprimerDetail.Name = "btnSupprimerDetail"
        Me.btnSupprimerDetail.Size = New System.Drawing.Size(80, 26)
        Me.btnSupprimerDetail.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnSupprimerDetail.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnSupprimerDetail.TabIndex = 9
        Me.btnSupprimerDetail.Values.Image = CType(resources.GetObject("btnSupprimerDetail.Values.Image"), System.Drawing.Image)
        Me.btnSupprimerDetail.Values.Text = "Supprimer"
        '
        'btnModifierDetail
        '
        Me.btnModifierDetail.Enabled = False
        Me.btnModifierDetail.Location = New System.Drawing.Point(247, 46)
        Me.btnModifierDetail.Name = "btnModifierDetail"
        Me.btnModifierDetail.Size = New System.Drawing.Size(75, 26)
        Me.btnModifierDetail.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnModifierDetail.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnModifierDetail.TabIndex = 8
        Me.btnModifierDetail.Values.Image = CType(resources.GetObject("btnModifierDetail.Values.Image"), System.Drawing.Image)
        Me.btnModifierDetail.Values.Text = "Modifier"
        '
        'btnAjouterDetail
        '
        Me.btnAjouterDetail.Enabled = False
        Me.btnAjouterDetail.Location = New System.Drawing.Point(165, 46)
        Me.btnAjouterDetail.Name = "btnAjouterDetail"
        Me.btnAjouterDetail.Size = New System.Drawing.Size(76, 26)
        Me.btnAjouterDetail.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnAjouterDetail.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnAjouterDetail.TabIndex = 7
        Me.btnAjouterDetail.Values.Image = CType(resources.GetObject("btnAjouterDetail.Values.Image"), System.Drawing.Image)
        Me.btnAjouterDetail.Values.Text = "Ajouter"
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.Location = New System.Drawing.Point(3, 0)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(268, 16)
        Me.Lbl_Titre.TabIndex = 0
        Me.Lbl_Titre.Values.Text = "Saisie / Modification d'une mise en place de volaille"
        '
        'lblQuantiteVolaille
        '
        Me.lblQuantiteVolaille.ContentBackColor = System.Drawing.Color.Empty
        Me.lblQuantiteVolaille.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindMajDetailVolaille, "Quantite", True))
        Me.lblQuantiteVolaille.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.lblQuantiteVolaille.ErrorTextColor = System.Drawing.Color.Red
        Me.lblQuantiteVolaille.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuantiteVolaille.LabelText = "Nb"
        Me.lblQuantiteVolaille.Location = New System.Drawing.Point(434, 22)
        Me.lblQuantiteVolaille.Margin = New System.Windows.Forms.Padding(0)
        Me.lblQuantiteVolaille.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.lblQuantiteVolaille.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.lblQuantiteVolaille.Name = "lblQuantiteVolaille"
        Me.lblQuantiteVolaille.Size = New System.Drawing.Size(129, 20)
        Me.lblQuantiteVolaille.TabIndex = 6
        Me.lblQuantiteVolaille.TextColor = System.Drawing.Color.Empty
        Me.lblQuantiteVolaille.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblDtFinVolaille
        '
        Me.lblDtFinVolaille.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindMajDetailVolaille, "DateFinPeriode", True))
        Me.lblDtFinVolaille.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDtFinVolaille.LabelText = "au"
        Me.lblDtFinVolaille.Location = New System.Drawing.Point(328, 22)
        Me.lblDtFinVolaille.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.lblDtFinVolaille.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.lblDtFinVolaille.Name = "lblDtFinVolaille"
        Me.lblDtFinVolaille.Size = New System.Drawing.Size(100, 18)
        Me.lblDtFinVolaille.TabIndex = 5
        '
        'lblDtDebutVolaille
        '
        Me.lblDtDebutVolaille.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindMajDetailVolaille, "DateDebutPeriode", True))
        Me.lblDtDebutVolaille.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDtDebutVolaille.LabelText = "du"
        Me.lblDtDebutVolaille.Location = New System.Drawing.Point(217, 22)
        Me.lblDtDebutVolaille.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.lblDtDebutVolaille.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.lblDtDebutVolaille.Name = "lblDtDebutVolaille"
        Me.lblDtDebutVolaille.Size = New System.Drawing.Size(105, 18)
        Me.lblDtDebutVolaille.TabIndex = 4
        '
        'cmbTypeVolaille
        '
        Me.cmbTypeVolaille.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindMajDetailVolaille, "CodeTypeVolaille", True))
        Me.cmbTypeVolaille.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeVolaille.Location = New System.Drawing.Point(6, 22)
        Me.cmbTypeVolaille.Name = "cmbTypeVolaille"
        Me.cmbTypeVolaille.Size = New System.Drawing.Size(209, 18)
        Me.cmbTypeVolaille.TabIndex = 3
        Me.cmbTypeVolaille.Titre = "Type"
        '
        'CtlFactureMajDetailCotisationVolaille
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.Controls.Add(Me.lblQuantiteVolaille)
        Me.Controls.Add(Me.lblDtFinVolaille)
        Me.Controls.Add(Me.lblDtDebutVolaille)
        Me.Controls.Add(Me.lblIdDetail)
        Me.Controls.Add(Me.cmbTypeVolaille)
        Me.Controls.Add(Me.Lbl_IDArticle_Tit)
        Me.Controls.Add(Me.btnNewDetail)
        Me.Controls.Add(Me.btnEffacerDetail)
        Me.Controls.Add(Me.btnSupprimerDetail)
        Me.Controls.Add(Me.btnModifierDetail)
        Me.Controls.Add(Me.btnAjouterDetail)
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximumSize = New System.Drawing.Size(1000, 99)
        Me.Name = "CtlFactureMajDetailCotisationVolaille"
        Me.Size = New System.Drawing.Size(568, 76)
        CType(Me.dBindMajDetailVolaille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblQuantiteVolaille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDtFinVolaille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDtDebutVolaille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeVolaille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnNewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnEffacerDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnSupprimerDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnModifierDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnAjouterDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblIdDetail As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_IDArticle_Tit As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Titre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblQuantiteVolaille As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents lblDtFinVolaille As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents lblDtDebutVolaille As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents cmbTypeVolaille As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents dBindMajDetailVolaille As BindingSource
End Class
End Namespace
