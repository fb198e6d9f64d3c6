Imports ComponentFactory.Krypton.Toolkit

Imports GallaTor.Winforms.Extensions
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Converters
Imports GallaTor.Winforms.Krypton.Forms

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    Partial Public NotInheritable Class MajCotisation
        Inherits BaseForm
        Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm
        Private WithEvents KryptonLabel72 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel73 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel74 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel75 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel76 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel77 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents LabeledTextBox5 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Private WithEvents TabPage20 As System.Windows.Forms.TabPage
        Private WithEvents KryptonPanel12 As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents KryptonPanel13 As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents PictureBox7 As System.Windows.Forms.PictureBox
        Private WithEvents KryptonWrapLabel6 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Private WithEvents KryptonCheckBox7 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
        Private WithEvents DecimalTextBox29 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents DecimalTextBox30 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents DecimalTextBox31 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents DecimalTextBox32 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents KryptonLabel78 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel79 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents DecimalTextBox33 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents KryptonLabel80 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents DecimalTextBox34 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents KryptonLabel81 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents DecimalTextBox35 As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
        Private WithEvents KryptonLabel82 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel83 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel84 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel85 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel86 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonLabel87 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents LabeledTextBox6 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Private WithEvents TabPage21 As System.Windows.Forms.TabPage
        Private WithEvents KryptonPanel14 As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents KryptonLabel88 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonWrapLabel7 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Private WithEvents KryptonBorderEdge6 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Private WithEvents KryptonLabel89 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonCheckBox8 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents KryptonButton7 As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents KryptonButton8 As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents KryptonLabel90 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents TabPage22 As System.Windows.Forms.TabPage
        Private WithEvents KryptonPanel15 As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents LabeledDateSelector3 As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Private WithEvents LabeledDateSelector4 As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Private WithEvents LabeledDecimalTextBox3 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Private WithEvents KryptonLabel91 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonButton9 As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents ckSiteNeutreOvin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckLogicielFTP As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckSiteNeutreBovin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckEstElevageBovin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckEstElevageOvin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents btnRechargerForfaitNotifElect As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents lblContratCpb As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents dgwContratCpb As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents dBindContratCpb As System.Windows.Forms.BindingSource
        Private WithEvents CodeRace As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DateDebutContrat As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DateFinContrat As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Editions As System.Windows.Forms.TabPage
        Private WithEvents panEditions As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents lblTitGridEditions As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents btnPrintLettreAnomalieCheque As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents dGrid_Editions As GallaTor.Winforms.Krypton.Controls.DataGridView
    End Class
End Namespace
