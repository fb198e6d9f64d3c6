Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private WithEvents txtNbFactBouclesR2FDX_BR2E As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2Elec_BR2E As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2HDX_BR2E As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Private WithEvents btnReloadFacturationR2Elec As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationBouclesR2Elec As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnSpecForcerFacture As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents cmdModeFacture As ComponentFactory.Krypton.Toolkit.KryptonCommand
    Private WithEvents btnSpecPasserPrelevement As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents cmdModePrelevement As ComponentFactory.Krypton.Toolkit.KryptonCommand
    Private WithEvents lblLivreBovinsNombreArrondi As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblSuiviNombreArrondi As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblArticleFacultatif As Label
    Private WithEvents TabPage31 As TabPage
    Private WithEvents panAnnulation As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents picboxAnnulation As PictureBox
    Private WithEvents KryptonLabel98 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtMotifAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtUserAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDtAnnulation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Ck_Annule As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonTextBox16 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonTextBox15 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonTextBox14 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonTextBox13 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonTextBox11 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtCommune As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtCodePostal As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDistributionSpeciale As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtPays As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtAdressePrincipale As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtComplementAdresse As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDestinataire2 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDestinataire1 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents btnTransfertATM As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents panScinderCVO As Panel
    Private WithEvents lblInfoMontantSansCVO As Label
    Private WithEvents DataGridView1 As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Private WithEvents TabPage33 As TabPage
    Private WithEvents panRecensementOC As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents TableLayoutPanel6 As TableLayoutPanel
    Private WithEvents txtNum_CaprinsViandeAnneePasse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_OvinsViandeAnneePasse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_OvinsLaitAnneePasse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_TotalEngraisse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_OvinsEngraisse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel105 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNum_CaprinsViandeReproducteurs As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_TotalAnneePasse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_TotalReproducteurs As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents txtNum_CaprinsLaitAnneePasse As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
End Class
End Namespace
