Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend NotInheritable Class CtlFactureMajPaiement
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlFactureMajPaiement))
        Me.Txt_LibTypeValidation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dBind_Paiement = New System.Windows.Forms.BindingSource(Me.components)
        Me.Ck_EstAutomatique = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Lbl_IDPaiement = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_IDPaiement_Tit = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DtPick_DtValidation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Txt_LibBordereau = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbTypePaiement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.DtPick_DtPaiement = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Txt_MontantPaye = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_NewArticle = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Txt_Detail = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_EffacerArticle = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_SupprimerArticle = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_ModifierArticle = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_AjouterArticle = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Titre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.Txt_LibTypeValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Paiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_LibBordereau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypePaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtPaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_MontantPaye, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Txt_LibTypeValidation
        '
        Me.Txt_LibTypeValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_LibTypeValidation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Paiement, "LibelleTypeValidation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Txt_LibTypeValidation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_LibTypeValidation.LabelText = "par"
        Me.Txt_LibTypeValidation.Location = New System.Drawing.Point(384, 45)
        Me.Txt_LibTypeValidation.MaxLength = 255
        Me.Txt_LibTypeValidation.Name = "Txt_LibTypeValidation"
        Me.Txt_LibTypeValidation.ReadOnly = True
        Me.Txt_LibTypeValidation.Size = New System.Drawing.Size(138, 19)
        Me.Txt_LibTypeValidation.TabIndex = 13
        Me.Txt_LibTypeValidation.TextBackColor = System.Drawing.Color.Empty
        '
        'dBind_Paiement
        '
        Me.dBind_Paiement.DataSource = GetType(Lordaren.Facturation.Objets.Paiement)
        '
        'Ck_EstAutomatique
        '
        Me.Ck_EstAutomatique.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ck_EstAutomatique.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBind_Paiement, "EstAutomatique", True))
        Me.Ck_EstAutomatique.Enabled = False
        Me.Ck_EstAutomatique.Location = New System.Drawing.Point(384, 74)
        Me.Ck_EstAutomatique.Name = "Ck_EstAutomatique"
        Me.Ck_EstAutomatique.Size = New System.Drawing.Size(138, 16)
        Me.Ck_EstAutomatique.TabIndex = 21
        Me.Ck_EstAutomatique.Values.Text = "Créé automatiquement"
        '
        'Lbl_IDPaiement
        '
        Me.Lbl_IDPaiement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_IDPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Paiement, "IdPaiement", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Lbl_IDPaiement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_IDPaiement.ForeColor = System.Drawing.Color.Purple
        Me.Lbl_IDPaiement.Location = New System.Drawing.Point(473, 0)
        Me.Lbl_IDPaiement.Name = "Lbl_IDPaiement"
        Me.Lbl_IDPaiement.Size = New System.Drawing.Size(48, 16)
        Me.Lbl_IDPaiement.TabIndex = 20
        Me.Lbl_IDPaiement.Values.Text = "999999"
        '
        'Lbl_IDPaiement_Tit
        '
        Me.Lbl_IDPaiement_Tit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_IDPaiement_Tit.ForeColor = System.Drawing.Color.Purple
        Me.Lbl_IDPaiement_Tit.Location = New System.Drawing.Point(452, 0)
        Me.Lbl_IDPaiement_Tit.Name = "Lbl_IDPaiement_Tit"
        Me.Lbl_IDPaiement_Tit.Size = New System.Drawing.Size(28, 16)
        Me.Lbl_IDPaiement_Tit.TabIndex = 19
        Me.Lbl_IDPaiement_Tit.Values.Text = "ID :"
        '
        'DtPick_DtValidation
        '
        Me.DtPick_DtValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DtPick_DtValidation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_Paiement, "DateValidation", True))
        Me.DtPick_DtValidation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtValidation.LabelText = "Validé le"
        Me.DtPick_DtValidation.Location = New System.Drawing.Point(243, 44)
        Me.DtPick_DtValidation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtValidation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtValidation.Name = "DtPick_DtValidation"
        Me.DtPick_DtValidation.ReadOnly = True
        Me.DtPick_DtValidation.Size = New System.Drawing.Size(134, 18)
        Me.DtPick_DtValidation.TabIndex = 11
        '
        'Txt_LibBordereau
        '
        Me.Txt_LibBordereau.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_LibBordereau.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Paiement, "LibelleBordereau", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Txt_LibBordereau.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_LibBordereau.LabelText = "n°"
        Me.Txt_LibBordereau.Location = New System.Drawing.Point(421, 16)
        Me.Txt_LibBordereau.MaxLength = 255
        Me.Txt_LibBordereau.Name = "Txt_LibBordereau"
        Me.Txt_LibBordereau.ReadOnly = True
        Me.Txt_LibBordereau.Size = New System.Drawing.Size(101, 19)
        Me.Txt_LibBordereau.TabIndex = 7
        Me.Txt_LibBordereau.TextBackColor = System.Drawing.Color.Empty
        '
        'cmbTypePaiement
        '
        Me.cmbTypePaiement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypePaiement.BackColor = System.Drawing.Color.White
        Me.cmbTypePaiement.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_Paiement, "CodeTypePaiement", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cmbTypePaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypePaiement.Location = New System.Drawing.Point(269, 16)
        Me.cmbTypePaiement.Name = "cmbTypePaiement"
        Me.cmbTypePaiement.Size = New System.Drawing.Size(146, 18)
        Me.cmbTypePaiement.TabIndex = 5
        Me.cmbTypePaiement.Titre = "par"
        '
        'DtPick_DtPaiement
        '
        Me.DtPick_DtPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_Paiement, "DatePaiement", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "d", New System.Globalization.CultureInfo("fr-FR")))
        Me.DtPick_DtPaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtPaiement.LabelText = "payé le"
        Me.DtPick_DtPaiement.Location = New System.Drawing.Point(139, 16)
        Me.DtPick_DtPaiement.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtPaiement.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtPaiement.Name = "DtPick_DtPaiement"
        Me.DtPick_DtPaiement.Size = New System.Drawing.Size(124, 18)
        Me.DtPick_DtPaiement.TabIndex = 3
        '
        'Txt_MontantPaye
        '
        Me.Txt_MontantPaye.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Paiement, "MontantPaye", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2", New System.Globalization.CultureInfo("fr-FR")))
        Me.Txt_MontantPaye.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_MontantPaye.LabelText = "Montant"
        Me.Txt_MontantPaye.Location = New System.Drawing.Point(6, 16)
        Me.Txt_MontantPaye.MaxLength = 32767
        Me.Txt_MontantPaye.Name = "Txt_MontantPaye"
        Me.Txt_MontantPaye.Size = New System.Drawing.Size(129, 19)
        Me.Txt_MontantPaye.TabIndex = 1
        Me.Txt_MontantPaye.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_NewArticle
        '
        Me.Btn_NewArticle.Location = New System.Drawing.Point(4, 69)
        Me.Btn_NewArticle.Name = "Btn_NewArticle"
        Me.Btn_NewArticle.Size = New System.Drawing.Size(76, 26)
        Me.Btn_NewArticle.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_NewArticle.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_NewArticle.TabIndex = 14
        Me.Btn_NewArticle.Values.Image = CType(resources.GetObject("Btn_NewArticle.Values.Image"), System.Drawing.Image)
        Me.Btn_NewArticle.Values.Text = "Nouveau"
        '
        'Txt_Detail
        '
        Me.Txt_Detail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Detail.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_Paiement, "Detail", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Txt_Detail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Detail.LabelText = "Détails"
        Me.Txt_Detail.Location = New System.Drawing.Point(6, 44)
        Me.Txt_Detail.MaxLength = 255
        Me.Txt_Detail.Name = "Txt_Detail"
        Me.Txt_Detail.Size = New System.Drawing.Size(231, 19)
        Me.Txt_Detail.TabIndex = 9
        Me.Txt_Detail.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_EffacerArticle
        '
        Me.Btn_EffacerArticle.Enabled = False
        Me.Btn_EffacerArticle.Location = New System.Drawing.Point(310, 69)
        Me.Btn_EffacerArticle.Name = "Btn_EffacerArticle"
        Me.Btn_EffacerArticle.Size = New System.Drawing.Size(66, 26)
        Me.Btn_EffacerArticle.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_EffacerArticle.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_EffacerArticle.TabIndex = 18
        Me.Btn_EffacerArticle.Values.Image = CType(resources.GetObject("Btn_EffacerArticle.Values.Image"), System.Drawing.Image)
        Me.Btn_EffacerArticle.Values.Text = "Effacer"
        '
        'Btn_SupprimerArticle
        '
        Me.Btn_SupprimerArticle.Enabled = False
        Me.Btn_SupprimerArticle.Location = New System.Drawing.Point(225, 69)
        Me.Btn_SupprimerArticle.Name = "Btn_SupprimerArticle"
        Me.Btn_SupprimerArticle.Size = New System.Drawing.Size(81, 26)
        Me.Btn_SupprimerArticle.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_SupprimerArticle.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_SupprimerArticle.TabIndex = 17
        Me.Btn_SupprimerArticle.Values.Image = CType(resources.GetObject("Btn_SupprimerArticle.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerArticle.Values.Text = "Supprimer"
        '
        'Btn_ModifierArticle
        '
        Me.Btn_ModifierArticle.Enabled = False
        Me.Btn_ModifierArticle.Location = New System.Drawing.Point(153, 69)
        Me.Btn_ModifierArticle.Name = "Btn_ModifierArticle"
        Me.Btn_ModifierArticle.Size = New System.Drawing.Size(68, 26)
        Me.Btn_ModifierArticle.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_ModifierArticle.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_ModifierArticle.TabIndex = 16
        Me.Btn_ModifierArticle.Values.Image = CType(resources.GetObject("Btn_ModifierArticle.Values.Image"), System.Drawing.Image)
        Me.Btn_ModifierArticle.Values.Text = "Modifier"
        '
        'Btn_AjouterArticle
        '
        Me.Btn_AjouterArticle.Enabled = False
        Me.Btn_AjouterArticle.Location = New System.Drawing.Point(84, 69)
        Me.Btn_AjouterArticle.Name = "Btn_AjouterArticle"
        Me.Btn_AjouterArticle.Size = New System.Drawing.Size(65, 26)
        Me.Btn_AjouterArticle.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_AjouterArticle.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_AjouterArticle.TabIndex = 15
        Me.Btn_AjouterArticle.Values.Image = CType(resources.GetObject("Btn_AjouterArticle.Values.Image"), System.Drawing.Image)
        Me.Btn_AjouterArticle.Values.Text = "Ajouter"
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.ForeColor = System.Drawing.Color.Purple
        Me.Lbl_Titre.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(185, 16)
        Me.Lbl_Titre.TabIndex = 22
        Me.Lbl_Titre.Values.Text = "Saisie / Modification d'un paiement"
        '
        'CtlFactureMajPaiement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Flat
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Controls.Add(Me.Txt_LibTypeValidation)
        Me.Controls.Add(Me.Ck_EstAutomatique)
        Me.Controls.Add(Me.Lbl_IDPaiement)
        Me.Controls.Add(Me.Lbl_IDPaiement_Tit)
        Me.Controls.Add(Me.DtPick_DtValidation)
        Me.Controls.Add(Me.Txt_LibBordereau)
        Me.Controls.Add(Me.cmbTypePaiement)
        Me.Controls.Add(Me.DtPick_DtPaiement)
        Me.Controls.Add(Me.Txt_MontantPaye)
        Me.Controls.Add(Me.Btn_NewArticle)
        Me.Controls.Add(Me.Txt_Detail)
        Me.Controls.Add(Me.Btn_EffacerArticle)
        Me.Controls.Add(Me.Btn_SupprimerArticle)
        Me.Controls.Add(Me.Btn_ModifierArticle)
        Me.Controls.Add(Me.Btn_AjouterArticle)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximumSize = New System.Drawing.Size(1000, 99)
        Me.MinimumSize = New System.Drawing.Size(514, 99)
        Me.Name = "CtlFactureMajPaiement"
        Me.Size = New System.Drawing.Size(528, 99)
        CType(Me.Txt_LibTypeValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Paiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_LibBordereau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypePaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtPaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_MontantPaye, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_NewArticle As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Txt_Detail As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_EffacerArticle As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_SupprimerArticle As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ModifierArticle As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_AjouterArticle As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBind_Paiement As System.Windows.Forms.BindingSource
    Private WithEvents DtPick_DtPaiement As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Txt_MontantPaye As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents cmbTypePaiement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Txt_LibBordereau As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_LibTypeValidation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents DtPick_DtValidation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Lbl_IDPaiement_Tit As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_IDPaiement As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Ck_EstAutomatique As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Lbl_Titre As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
End Namespace
