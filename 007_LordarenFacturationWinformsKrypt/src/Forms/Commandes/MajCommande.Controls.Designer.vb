Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren
Imports Lordaren.Core
Imports Lordaren.Facturation.Core.Dao
Imports Lordaren.Winforms.Krypton.Controls

Namespace Forms.Commandes
Partial Class MajCommande
    Inherits BaseForm
    Implements Global.Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCommandeForm

    Private WithEvents dBindCommande As BindingSource
    Private WithEvents spl_Main As KryptonSplitContainer
    Private WithEvents hgr_ParamGeneraux As KryptonHeaderGroup
    Private WithEvents Txt_Commentaire As KryptonTextBox
    Private WithEvents hgr_Tiers As KryptonHeaderGroup
    Private WithEvents Lbl_CoordCheptelSelect As KryptonWrapLabel
    Private WithEvents SelectTiers As TiersSelector
    Private WithEvents hgr_TypeCommande As KryptonHeaderGroup
    Private WithEvents Btn_ImprimerRecu As KryptonButton
    Private WithEvents hgr_CommandeFabricant As KryptonHeaderGroup
    Private WithEvents Btn_ImprimerCdeFabricant As KryptonButton
    Private WithEvents Btn_Fermer As KryptonButton
    Private WithEvents Btn_ValiderNew As KryptonButton
    Private WithEvents Btn_Valider As KryptonButton
    Private WithEvents pan_Total As KryptonPanel
    Private WithEvents Tbl_Total As TableLayoutPanel
    Private WithEvents Label5 As KryptonLabel
    Private WithEvents Label6 As KryptonLabel
    Private WithEvents Label2 As KryptonLabel
    Private WithEvents Label3 As KryptonLabel
    Private WithEvents Label4 As KryptonLabel
    Private WithEvents Label1 As KryptonLabel
    Private WithEvents Btn_PrintAnomalieCheque As KryptonButton
    Private WithEvents Lbl_AvertNonModifiable As System.Windows.Forms.Label
    Private WithEvents Lbl_PasDeBC As System.Windows.Forms.Label
    Private WithEvents hgr_Articles As KryptonHeaderGroup
    Private WithEvents btn_Reinitialiser As ButtonSpecHeaderGroup
    Private WithEvents ctlOrganisme As OrganismeSelector
    Private WithEvents ctlAnnee As AnneeSelector
    Private WithEvents ctlPeriode As Global.Lordaren.Facturation.Winforms.Krypton.Controls.PeriodeSelector
    Private WithEvents lbl_InfoRemise As KryptonLabel
    Private WithEvents txtSecteurCL As LabeledTextBox
    Private WithEvents txtNumLotCommande As LabeledTextBox
    Private WithEvents txtNumCommande As LabeledTextBox
    Private WithEvents cmbTypeFacture As LabeledComboBox
    Private WithEvents cmbFabricant As LabeledComboBox
    Private WithEvents cmbTypePaiement As LabeledComboBox
    Private WithEvents txtDetailPaiement As LabeledTextBox
    Private WithEvents lblDateRecu As LabeledDateSelector
    Private WithEvents lblDtLettreAnomalie As LabeledDateSelector
    Private WithEvents lblDateBonFabricant As LabeledDateSelector
    Private WithEvents lblDateValeur As LabeledDateSelector
    Private WithEvents LblDateRealisationPrestation As LabeledDateSelector
    Private WithEvents ctlDetenteur As TiersDetenteurSelector
    Private WithEvents hgr_Commentaire As KryptonHeaderGroup
    Private WithEvents btnVoirFacture As KryptonButton
    Private WithEvents hgr_Annulation As KryptonHeaderGroup
    Private WithEvents txtMotifAnnulation As LabeledTextBox
    Private WithEvents txtUserAnnulation As LabeledTextBox
    Private WithEvents txtDtAnnulation As LabeledDateSelector
    Private WithEvents Ck_Annule As KryptonCheckBox
    Private WithEvents txtNumRemiseExceptionnelle As LabeledDecimalTextBox

End Class
End Namespace
