Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm

    Private WithEvents txtNum_CaprinsLaitReproducteurs As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel29 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel99 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNum_OvinsViandeReproducteurs As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel100 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNum_CaprinsEngraisse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel101 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNum_OvinsLaitReproducteurs As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel102 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel103 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel104 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel107 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents LabeledTextBox7 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents btnRechargerRecensementOC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents TabPage34 As TabPage
    Private WithEvents panCvoForfait_2015 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents btn_ReloadRecensement As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel109 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel110 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ckAvecCvoOvinsCaprins As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonLabel111 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ckAvecCvoOvinsCaprins2015 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents radCvoOvinsCaprinsForfait As RadioButton
    Private WithEvents radCvoOvinsCaprins As RadioButton
    Private WithEvents LabeledTextBox9 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledTextBox10 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents lblMessageCVOForfaitOvinsCaprins As Label
    Private WithEvents btnSpecModeSpecial As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents cmdModeSpecial As ComponentFactory.Krypton.Toolkit.KryptonCommand
    Private WithEvents TabPage35 As TabPage
    Private WithEvents panCaisseCoupDurVolailles As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents lblExplicationCaisseCoupDurVolailles As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents KryptonLabel108 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_NbMvt As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_Taux As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_Papier As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_Electronique As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_Total As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnImprDetailTitre As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents TabPage36 As TabPage
    Friend WithEvents TabPage37 As TabPage
    Friend WithEvents TabPage38 As TabPage
    Friend WithEvents TabPage39 As TabPage
    Private WithEvents panFacturationBouclesNaisBovin As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbFactBouclesN10FDX_BNAI As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesN10_BNAI As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesN10HDX_BNAI As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnReloadFacturationBouclesNaisBovin As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationBouclesNaisBovin As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNbFactBouclesN98_BNAI As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBoucles_BNAI As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents panFacturationBouclesN98 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbFactBouclesN98_BN98 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnReloadFacturationBouclesN98 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationBouclesN98 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
