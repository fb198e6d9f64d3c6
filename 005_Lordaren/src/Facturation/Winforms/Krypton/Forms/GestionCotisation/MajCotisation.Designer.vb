Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements CompteTiers.IMajCotisationForm

    Private WithEvents dBindCotisation As BindingSource
    Private WithEvents chkAdherentInternet As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Btn_Actualiser_LivreBovin As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Mvt_Ignore As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Btn_Actualiser_NotifMvt As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Txt_NbMvtIgnore As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents TblPan_NotifElectronique As TableLayoutPanel
    Private WithEvents Lbl_Tbl_TxtElectronique As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_TxTotal As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_NbMvtTotal As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Txt_NbMvtPapier As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txt_NbMvtElectronique As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents Lbl_Tbl_TxPapier As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Pan_AvertModifInterdite As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents PicBox_Avertissement As PictureBox
    Private WithEvents Lbl_Avertissement As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents HeadGrp_Main As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents ListBox_Rubriques As ComponentFactory.Krypton.Toolkit.KryptonListBox
    Private WithEvents panAdresse As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panFacturer As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents PictureBox1 As PictureBox
    Private WithEvents chkAFacturer As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonLabel9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTauxTva As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTotalHT As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents lblTotalTva As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTotalTtc As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblNombrePrix As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panLivreBovins As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents panStatNotif As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents lblTitreStatNotifs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dBindArticle As BindingSource
    Private WithEvents Btn_RechargerAdresseDet As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Tiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents uTiers_NumTiers As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents panRemise As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtQuantiteRemise As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents btnVoirFacture As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents panCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents dtxtUbeAutresBovins As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel12 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnRechargerCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTitreCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
