' Sets up the tariff parameters form, whose buttons, check boxes, combo boxes and grid columns act
' on categories, references and tariffs. The constructor builds the controls through
' InitializeComponent and then puts the category, reference and tariff editing modes into Lecture.
' When the form loads, it fills the categories and then the combo boxes, and only afterwards marks
' the form as loaded. The close button just closes the form.
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Abonnements.Tarification
Imports GallaTor.Objets.Core


Namespace Forms.Parametres
Partial Public NotInheritable Class ParamTarif
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	''' <summary>
	''' Controls are declared WithEvents so that methods can bind to their events with a Handles
	''' clause, as For_Load and Btn_Fermer_Click do.
	''' </summary>
	Private WithEvents txtCodeExterne As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents ckEstArticleCotisation As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
	Private WithEvents cmbSecteurTva As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Private WithEvents cmbRythmeFacturation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Private WithEvents cmbOffreService As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Private WithEvents Col_Libelle As DataGridViewTextBoxColumn
	Private WithEvents Col_MontantUnitHT As DataGridViewTextBoxColumn
	Private WithEvents Col_TauxTVA As DataGridViewTextBoxColumn
	Private WithEvents LibelleCompletTva As DataGridViewTextBoxColumn
	Private WithEvents Col_DtDebValidite As DataGridViewTextBoxColumn
	Private WithEvents Col_DtFinValidite As DataGridViewTextBoxColumn
	Private WithEvents colRemisable As System.Windows.Forms.DataGridViewCheckBoxColumn
	Private WithEvents colCompteNumCompte As System.Windows.Forms.DataGridViewTextBoxColumn
	Private WithEvents colCompteReferenceComptaAnalytique As System.Windows.Forms.DataGridViewTextBoxColumn
	Private WithEvents IdentifiantTechnique As System.Windows.Forms.DataGridViewTextBoxColumn
	Private WithEvents colRythmeFacturationLibelle As System.Windows.Forms.DataGridViewTextBoxColumn
	Private WithEvents btnLinkBellemex As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_NewTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_EffacerTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_ModifierTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_SupprimerTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_AjouterTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_Imprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_EffacerCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_ModifierCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_SupprimerCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_AjouterCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_NewReference As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_EffacerReference As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_ModifierReference As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_SupprimerReference As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_AjouterReference As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents txtRefFournisseur As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
	Private WithEvents ckShowHiddenCategories As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
	Private WithEvents ckShowHiddenReferences As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
	Private WithEvents btnReconduireTarif As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents btnReconduireCategorie As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents btnReconduireTout As ComponentFactory.Krypton.Toolkit.KryptonButton


	Public Sub New()

		' Cet appel est requis par le concepteur.
		InitializeComponent()
		' All three modes start at Lecture, so the form opens with no category, reference or
		' tariff edit under way.
		_Categorie_Mode = ModeMajObjet.Lecture
		_Reference_Mode = ModeMajObjet.Lecture
		_Tarif_Mode = ModeMajObjet.Lecture

	End Sub


#Region "Formulaire"


	''' <summary>
	''' Runs on the form's Load event, which WinForms raises before the form is first shown.
	''' </summary>
	Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' The three loaders run one after another on the UI thread, so the user sees the filled
		' lists when the form first appears.
		LoadCategories()
		LoadCombos_Reference()
		LoadCombos()

		' Set only after all three loaders return; if any of them throws, _FormLoaded stays False.
		_FormLoaded = True

	End Sub

	Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click

		' Close raises FormClosing, where a handler may cancel it, and then FormClosed.
		Me.Close()

	End Sub

#End Region

End Class
End Namespace
