Namespace Forms.Parametres
Partial Public NotInheritable Class ParamTarif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private WithEvents dBind_Tarif As BindingSource
    Private WithEvents Annee As DataGridViewTextBoxColumn
    Private WithEvents Type As DataGridViewTextBoxColumn
    Private WithEvents Montant As DataGridViewTextBoxColumn
    Private WithEvents FactureHTDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents FactureTTCDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents FactureTVADataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Private WithEvents LibelleCourtStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents LibelleTypeFactureDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents LibelleLongStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Private WithEvents dBind_Categorie As BindingSource
    Private WithEvents IDTypeArticleDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents CodeReferenceDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents CategorieDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Private WithEvents dBind_Reference As BindingSource
    Private WithEvents dGrid_TarifArticle As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Txt_Libelle As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_MontantUnitHT As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TauxTVA As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents dBind_ModifCategorie As BindingSource
    Private WithEvents dBind_ModifReference As BindingSource
    Private WithEvents dBind_ModifTarif As BindingSource
    Private WithEvents TableLayoutPanel1 As TableLayoutPanel
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlOrg_Organisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents Btn_NewCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dGrid_CategorieArticle As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Txt_IDCategorie As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_LibCategorie As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents KryptonGroup4 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dGrid_ReferenceArticle As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Txt_LibReference As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_IDReference As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents KryptonSplitContainer2 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents Col_IDCategorie As DataGridViewTextBoxColumn
    Private WithEvents Col_LibCategorie As DataGridViewTextBoxColumn
    Private WithEvents DtPick_DtDebValidite As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_DtFinValidite As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents lblIdTarif As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbCompteBugetaire As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents ckEstRemisable As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents cmbTypeSpecial As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbSectionAnalytique As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
End Class
End Namespace
