Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements CompteTiers.IMajCotisationForm


    Private WithEvents KryptonLabel10 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTitreCaprinsEngr As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtCaprinReproViande As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel20 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtCaprinsEngr As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel21 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtCaprinReproLait As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents lblTitreCaprinsRepro As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel30 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel31 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblValeurUBECaprinRepro As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblValeurUBECaprinEngr As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblCvoCaprins As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents LabeledTextBox2 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents TabPage10 As System.Windows.Forms.TabPage
    Private WithEvents panCvoForfaitOC As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents btnAppliquerCvoForfaitOC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnRechargerCvoOC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel44 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonCheckBox3 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonLabel35 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonWrapLabel3 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents KryptonBorderEdge4 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents KryptonLabel36 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblStatutPaiement As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents KryptonHeaderGroup3 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents Btn_RechargerAdresseCour As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents TabPage11 As System.Windows.Forms.TabPage
    Private WithEvents panNbBovinsSuiviAPCA As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbBovinSuiviAPCA As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents KryptonLabel38 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnRechargerSuiviAPCA As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtDtFinSuiviAPCA As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents txtDtDebSuiviAPCA As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents txtArticleToolTip As System.Windows.Forms.ToolTip
    Private WithEvents TabPage23 As System.Windows.Forms.TabPage
    Private WithEvents panForfNotElec As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel93 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents TabPage24 As System.Windows.Forms.TabPage
    Private WithEvents panCotisCPB As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel96 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents TabPage12 As System.Windows.Forms.TabPage
    Private WithEvents KryptonPanel2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonButton1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents LabeledTextBox3 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledTextBox4 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledDateSelector1 As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents KryptonBorderEdge5 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents KryptonCheckBox4 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonTextBox1 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonButton2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonTextBox2 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel37 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonTextBox3 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel39 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonTextBox4 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel40 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonTextBox5 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel41 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonTextBox6 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents TiersSelector1 As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents TabPage13 As System.Windows.Forms.TabPage
    Private WithEvents KryptonPanel4 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
