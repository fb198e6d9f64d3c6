Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
  Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm

#Region "Windows Form Designer generated code "
  Private WithEvents KryptonLabel42 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonCheckBox5 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Private WithEvents LabeledDecimalTextBox1 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Private WithEvents LabeledDecimalTextBox2 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
  Private WithEvents LabeledDateSelector2 As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
  Private WithEvents KryptonLabel43 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonButton3 As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents TabPage14 As TabPage
  Private WithEvents KryptonPanel5 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents KryptonButton4 As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonLabel45 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel46 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents TableLayoutPanel3 As TableLayoutPanel
  Private WithEvents KryptonLabel47 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel48 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel49 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonTextBox7 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents KryptonTextBox8 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents KryptonLabel55 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonTextBox9 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents TabPage15 As TabPage
  Private WithEvents KryptonPanel6 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents PictureBox5 As PictureBox
  Private WithEvents DecimalTextBox15 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox16 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox17 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents KryptonLabel56 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel57 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonButton5 As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonLabel58 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel59 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents TabPage16 As TabPage
  Private WithEvents KryptonPanel7 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents DecimalTextBox18 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox19 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox20 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents KryptonLabel60 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel61 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonButton6 As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonLabel62 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel63 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents TabPage17 As TabPage
  Private WithEvents KryptonPanel8 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents KryptonLabel64 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel65 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents DecimalTextBox21 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents TabPage18 As TabPage
  Private WithEvents KryptonPanel9 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents KryptonWrapLabel4 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
  Private WithEvents KryptonLabel67 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents TabPage19 As TabPage
  Private WithEvents KryptonPanel10 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents KryptonPanel11 As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Private WithEvents PictureBox6 As PictureBox
  Private WithEvents KryptonWrapLabel5 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
  Private WithEvents KryptonCheckBox6 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Private WithEvents TableLayoutPanel4 As TableLayoutPanel
  Private WithEvents DecimalTextBox22 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox23 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox24 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents DecimalTextBox25 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents KryptonLabel68 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents KryptonLabel69 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents DecimalTextBox26 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents KryptonLabel70 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents DecimalTextBox27 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
  Private WithEvents KryptonLabel71 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents DecimalTextBox28 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
#End Region

End Class
End Namespace
