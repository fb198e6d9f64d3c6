Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms

    Partial Public NotInheritable Class MajFacture
        Inherits BaseForm
        Implements CompteTiers.IMajFactureForm

#Region "Windows Form Designer generated code "

        Private WithEvents Pan_SuiviFacture As KryptonPanel
        Private WithEvents Pan_Editions As KryptonPanel
        Private WithEvents Pan_SuiviPaiement As KryptonPanel
        Private WithEvents Pan_DetailArticles As KryptonPanel
        Private WithEvents Pan_Destinataire As KryptonPanel
        Private WithEvents ucMajPaiement As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajPaiement
        Private WithEvents dGrid_Paiements As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents SubPan_Articles As KryptonPanel
        Private WithEvents Lbl_TitGridArticles As KryptonLabel
        Private WithEvents Lbl_TitGridEditions As KryptonLabel
        Private WithEvents SubPan_Paiements As KryptonPanel
        Private WithEvents Lbl_TitGridPaiements As KryptonLabel
        Private WithEvents Txt_StatutTxt As LabeledTextBox
        Private WithEvents Col_LblRelance As DataGridViewTextBoxColumn
        Private WithEvents Col_LblTypeEdition As DataGridViewTextBoxColumn
        Private WithEvents Col_DtHeEdition As DataGridViewTextBoxColumn
        Private WithEvents Col_Libelle As DataGridViewTextBoxColumn
        Private WithEvents Col_CdReponse As DataGridViewTextBoxColumn
        Private WithEvents txtCotisation As LabeledTextBox
        Private WithEvents tabPanels As TabControl
        Private WithEvents TabPage1 As TabPage
        Private WithEvents TabPage2 As TabPage
        Private WithEvents TabPage3 As TabPage
        Private WithEvents TabPage4 As TabPage
        Private WithEvents TabPage5 As TabPage
        Private WithEvents DtPick_Valeur As LabeledDateSelector
        Private WithEvents txtTypeRelance As LabeledTextBox
        Private WithEvents txtDtDernRelance As LabeledDateSelector
        Private WithEvents txtDtRejetPrel As LabeledDateSelector
        Private WithEvents ctlDetenteur As Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector
        Private WithEvents DtPick_DtPrel As LabeledDateSelector
        Private WithEvents txtCommune As LabeledTextBox
        Private WithEvents txtCodePostal As LabeledTextBox
        Private WithEvents txtDistributionSpeciale As LabeledTextBox
        Private WithEvents txtPays As LabeledTextBox
        Private WithEvents txtAdressePrincipale As LabeledTextBox
        Private WithEvents txtComplementAdresse As LabeledTextBox
        Private WithEvents txtDestinataire2 As LabeledTextBox
        Private WithEvents txtDestinataire1 As LabeledTextBox
        Private WithEvents TabPage6 As TabPage
        Private WithEvents Pan_Diminutions As KryptonPanel
        Private WithEvents Lbl_TitGridDiminutions As KryptonLabel
        Private WithEvents KryptonButton1 As KryptonButton
        Private WithEvents dGrid_Diminutions As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents KryptonButton2 As KryptonButton
        Private WithEvents KryptonButton3 As KryptonButton
        Private WithEvents KryptonButton4 As KryptonButton
        Private WithEvents dBindDiminutions As BindingSource
        Private WithEvents LibelleTotalHT As DataGridViewTextBoxColumn
        Private WithEvents LibelleTotalTva As DataGridViewTextBoxColumn
        Private WithEvents LibelleTotalTtc As DataGridViewTextBoxColumn
        Private WithEvents NombreUbe As DataGridViewTextBoxColumn
        Private WithEvents EspeceCVO As DataGridViewTextBoxColumn
        Private WithEvents Commentaire As DataGridViewTextBoxColumn
        Private WithEvents Col_NbElement As DataGridViewTextBoxColumn
        Private WithEvents Col_LibArticle As DataGridViewTextBoxColumn
        Private WithEvents Col_PrixUnitHT As DataGridViewTextBoxColumn
        Private WithEvents TauxRemise As DataGridViewTextBoxColumn
        Private WithEvents MontantUnitTotalHT As DataGridViewTextBoxColumn
        Private WithEvents Col_TotalHT As DataGridViewTextBoxColumn
        Private WithEvents Col_TauxTVA As DataGridViewTextBoxColumn
        Private WithEvents Col_TotalTVA As DataGridViewTextBoxColumn
        Private WithEvents Col_TotalTTC As DataGridViewTextBoxColumn
        Private WithEvents Col_Observations As DataGridViewTextBoxColumn
#End Region

    End Class

End Namespace
