Namespace Forms
Partial Public NotInheritable Class MajFacture
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private WithEvents ImageList1 As ImageList
    Private WithEvents dBindFacture As BindingSource
    Private WithEvents dBindArticles As BindingSource
    Private WithEvents dBindEditions As BindingSource
    Private WithEvents dBindPaiements As BindingSource

    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents Txt_LotPaiement As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_Commande As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents DtPick_DtTitre As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_DtAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_DtMiseEnFact As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_Creation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents DtPick_DtLimitePaiement As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Txt_MotifAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_UserAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_NumTitre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_ResteAPayerTTC As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TotalPayeTTC As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TotalHT As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_NumOrdre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_NumDemFacturation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_UserCreation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Ck_Annule As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Txt_SectCL As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_RechargerAdresse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Tiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents uTiers_NumTiers As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents dGrid_Articles As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_PrintAnomalieCheque As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_PrintRelance As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Reedition As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Editions As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents PicBox_Avertissement As PictureBox
    Private WithEvents Txt_Organisme As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_Prestation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TypeFacture As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_Annee As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_OrigineCreation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TotalTVA As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_TotalTTC As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_NbArticles As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_Observations As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Pan_ArticlesNonModifiables As Panel
    Private WithEvents Lbl_AvertArticleNonModifiable As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents ListBox_Rubriques As ComponentFactory.Krypton.Toolkit.KryptonListBox
    Private WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents HeadGrp_Main As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Avertissement As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Pan_AvertModifInterdite As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
