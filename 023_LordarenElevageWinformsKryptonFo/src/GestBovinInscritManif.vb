' Declares the controls and grid columns of a form built on BaseForm and the Krypton toolkit, plus
' two private fields for the form's own state. Every control and column field is declared
' WithEvents, so any method of the class can handle their events through Handles clauses. The
' constructor does nothing but call InitializeComponent.
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Winforms.Krypton.Controls
Imports Lordaren.Elevage.Winforms.Krypton.Controls.Belterex
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class GestBovinInscritManif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new object to a field moves its Handles-bound handlers from the
    ''' old object to the new one. Setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents cmbTypePerfLaitiere As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents hdrAlertes As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents DtPick_DernierVelage As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Friend WithEvents DtPick_PerfLaitDtControle As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Friend WithEvents btnDernMajIC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents dBindAlertes As System.Windows.Forms.BindingSource
    Friend WithEvents dGridAlertes As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents btnDetailAlerte As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnLeverAlerte As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnReactiverAlerte As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnMajIdentite As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnActualiserListe As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents multiSelBovins As GallaTor.Winforms.Krypton.Controls.MultiSelect
    ''' <summary>
    ''' Holding each column as a field lets code reach it directly rather than by index or name
    ''' string, so reordering the columns does not break that code.
    ''' </summary>
    Friend WithEvents CodeAlerte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Libelle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DateLevee As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UtilisateurLevee As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnActualiserPerfLait As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents txtNbLaitMeilleurCtle As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtAgePremierVelage As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents colIDBovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colAlerteIcon As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents col_Bovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNomBovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRaceSujet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAgeMois As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCategorie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTypePerformanceLaitiere As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNumeroCheptelDetenteur As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NomComplet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDateMaj As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserMaj As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_SavePanneauBovin As ComponentFactory.Krypton.Toolkit.KryptonButton

    ''' <summary>
    ''' This field starts as Nothing, so code that reads it must allow for that until it is
    ''' assigned.
    ''' </summary>
    Private _ColBovin As BovinPresenteCollection
    ''' <summary>
    ''' Until it is assigned, this holds the default value of ModeMajObjet.
    ''' </summary>
    Private _Mode As ModeMajObjet

    ''' <summary>
    ''' Any setup added here belongs after InitializeComponent. The WithEvents control fields are
    ''' Nothing until they are assigned, and using one earlier raises a NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
