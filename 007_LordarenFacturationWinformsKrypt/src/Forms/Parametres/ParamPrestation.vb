' A settings screen that lets the user browse, create, edit and delete service categories and the
' services filed under them, for the organisme chosen in the organisme selector. Each half of the
' form pairs a list binding (dBind_Categorie, dBind_Prestation) with an edit binding
' (dBind_ModifCategorie, dBind_ModifPrestation). The edit binding holds either a copy of a
' double-clicked row or a new object. A mode field (Aucun, Creation, Modification) is read by the
' MajBoutons_* methods to decide which fields and buttons are enabled. Saving runs Validate,
' SaveToDatabase and Reload on the edited object, then patches the in-memory collection and
' refreshes the list binding.
Imports System.ComponentModel
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core

Namespace Forms.Parametres
Public NotInheritable Class ParamPrestation
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	''' <summary>
	''' Both edit modes start at Aucun; the Load handler then clears both edit panels.
	''' </summary>
	Public Sub New()

		' Cet appel est requis par le designer.
		Me.InitializeComponent()

		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
		Me._Categorie_Mode = ModeMajObjet.Aucun
		Me._Prestation_Mode = ModeMajObjet.Aucun

	End Sub

	''' <summary>
	''' Categories are loaded first because setting the category data source can raise
	''' CurrentChanged, which loads the services list. The two resets then leave both edit panels
	''' empty with mode Aucun.
	''' </summary>
	Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Me.LoadCategories()
		Me.LoadCombos()
		Me.Reset_ModifCategorie()
		Me.Reset_ModifPrest()
	End Sub

	Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Shows the row counts of both list bindings in the status bar; it runs after every reload of
	''' either list.
	''' </summary>
	Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
		MyBase.OnCompteElements(e)
		Me.StatusSetInfo(FormIcons.Information, "Nb catégories : {0}   -   Nb Prestations : {1}", Me.dBind_Categorie.Count, Me.dBind_Prestation.Count)
	End Sub

#Region "Gestion Catégories"

	Private _Categories As CategoriePrestationCollection
	Private Sub LoadCategories()
		' With no organisme selected, _Categories becomes Nothing and the category grid is
		' emptied.
		Me._Categories = If(Me.ctlOrg_Organisme.Organisme Is Nothing, Nothing, CategoriePrestationCollection.Load(Me.ctlOrg_Organisme.Organisme, True))
		Me.dBind_Categorie.DataSource = Me._Categories
		Me.CompteElements()
	End Sub

	''' <summary>
	''' Both combos are built the same way: an Empty entry plus every value of the matching
	''' dictionary, sorted by Ordre, so that "no value" is always one of the choices.
	''' </summary>
	Private Sub LoadCombos()
		Dim typesSpeciaux As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
		typesSpeciaux.Add(RefFacturationDivers.Empty)
		typesSpeciaux.AddRange(TypeSpecialPrestationDictionary.NewInstance.Values)
		Dim typesSpeciauxCombo As New GallaTor.UI.Specialized.RefDiversComboItemCollection
		For Each ref As RefFacturationDivers In From item In typesSpeciaux Order By item.Ordre
			typesSpeciauxCombo.Add(ref)
		Next
		Me.cmbTypeSpecial.Initialize(typesSpeciauxCombo)

		Dim Groupe As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
		Groupe.Add(RefFacturationDivers.Empty)
		Groupe.AddRange(GroupePrestationDictionary.NewInstance.Values)
		Dim GroupeCombo As New GallaTor.UI.Specialized.RefDiversComboItemCollection
		For Each ref As RefFacturationDivers In From item In Groupe Order By item.Ordre
			GroupeCombo.Add(ref)
		Next
		Me.cmbGroupe.Initialize(GroupeCombo)

	End Sub

	''' <summary>
	''' Selects the whole text on focus so that typing replaces the old value.
	''' </summary>
	Private Sub Txt_Enter(sender As Object, e As EventArgs) Handles txtIdCategorie.Enter, txtLibCategorie.Enter, txtLibelleForPrint.Enter, txtLibelle.Enter, txtCode.Enter, txtTauxRemise.Enter
		CType(sender, GallaTor.Winforms.Krypton.Controls.LabeledTextBox).SelectAll()
	End Sub

	Private Sub ctlOrg_Organisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrg_Organisme.OrganismeChanged
		Me.LoadCategories()
	End Sub

	''' <summary>
	''' Changing the category clears the category edit panel and swaps the services list. With no
	''' current category the list is empty. With a special category the list is also empty and New
	''' is disabled. Otherwise the services are loaded from the category.
	''' </summary>
	Private Sub dBind_Categorie_CurrentChanged(sender As Object, e As EventArgs) Handles dBind_Categorie.CurrentChanged
		Me.Reset_ModifCategorie()
		Dim cat As CategoriePrestation
		If Me.dBind_Categorie.Current Is Nothing Then
			Me._Prestations = Nothing
			Me.Btn_NewPrest.Enabled = Me.dBind_Categorie.Count > 0
		Else
			cat = DirectCast(Me.dBind_Categorie.Current, CategoriePrestation)
			If cat.EstTypeSpecial Then
				Me._Prestations = Nothing
				Me.Btn_NewPrest.Enabled = False
			Else
				Me._Prestations = PrestationCollection.Load(cat)
				Me.Btn_NewPrest.Enabled = Me.dBind_Categorie.Count > 0
			End If
		End If
		' Setting this data source can raise dBind_Prestation.CurrentChanged, which resets the
		' service edit panel.
		Me.dBind_Prestation.DataSource = Me._Prestations
		Me.CompteElements()
	End Sub

	''' <summary>
	''' Errors raised while only displaying a cell are cancelled so the grid shows no error dialog
	''' for them; other contexts still report.
	''' </summary>
	Private Sub dGrid_CategorieArticle_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_CategorieArticle.DataError
		If (e.Context = DataGridViewDataErrorContexts.Display) Then e.Cancel = True
	End Sub

	Private Sub dGrid_CategorieArticle_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_CategorieArticle.DoubleClick
		If Me.dBind_Categorie.Current Is Nothing Then
			Me.Reset_ModifCategorie()
		Else
			' The panel edits a Copy, so the grid row stays unchanged until a save replaces it by
			' ObjectId.
			Me.dBind_ModifCategorie.DataSource = DirectCast(Me.dBind_Categorie.Current, CategoriePrestation).Copy
			Me._Categorie_Mode = ModeMajObjet.Modification
		End If
		Me.MajBoutons_Categorie()
	End Sub

	Private _Categorie_Mode As ModeMajObjet

	''' <summary>
	''' Binding the Type instead of an instance leaves the edit binding with no Current while
	''' keeping the item schema, so the bound text boxes stay wired.
	''' </summary>
	Private Sub Reset_ModifCategorie()
		Me.dBind_ModifCategorie.DataSource = GetType(CategoriePrestation)
		Me._Categorie_Mode = ModeMajObjet.Aucun
		Me.MajBoutons_Categorie()
	End Sub

	''' <summary>
	''' Empty panel: only New is enabled. Creation: the Id can be typed and Ajouter is enabled.
	''' Modification: the Id is locked and Modifier is enabled. Supprimer is enabled only in
	''' Modification when the category is not in use.
	''' </summary>
	Private Sub MajBoutons_Categorie()
		If Me.dBind_ModifCategorie.Current Is Nothing Then
			Me.txtIdCategorie.TextEnabled = False
			Me.txtLibCategorie.TextEnabled = False

			Me.Btn_EffacerCategorie.Enabled = False

			Me.Btn_AjouterCategorie.Enabled = False
			Me.Btn_ModifierCategorie.Enabled = False
			Me.Btn_SupprimerCategorie.Enabled = False

			Me.Btn_NewCategorie.Enabled = True
		Else
			Dim cat As CategoriePrestation = DirectCast(Me.dBind_ModifCategorie.Current, CategoriePrestation)

			Me.txtIdCategorie.TextEnabled = Me._Categorie_Mode <> ModeMajObjet.Modification
			Me.txtLibCategorie.TextEnabled = True

			Me.Btn_EffacerCategorie.Enabled = True

			Me.Btn_AjouterCategorie.Enabled = Me._Categorie_Mode = ModeMajObjet.Creation
			Me.Btn_ModifierCategorie.Enabled = Me._Categorie_Mode = ModeMajObjet.Modification
			Me.Btn_SupprimerCategorie.Enabled = (Me._Categorie_Mode = ModeMajObjet.Modification) And (cat.EstUtilise = False)

			Me.Btn_NewCategorie.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Does nothing when no organisme is selected, so every new category carries an organisme.
	''' </summary>
	Private Sub Btn_NewCategorie_Click(sender As Object, e As EventArgs) Handles Btn_NewCategorie.Click
		If Not Me.ctlOrg_Organisme.Organisme Is Nothing Then
			Dim cat As New CategoriePrestation With {.Organisme = Me.ctlOrg_Organisme.Organisme}
			Me.dBind_ModifCategorie.DataSource = cat
			Me._Categorie_Mode = ModeMajObjet.Creation
			Me.MajBoutons_Categorie()
		End If
	End Sub

	Private Sub Btn_EffacerCategorie_Click(sender As Object, e As EventArgs) Handles Btn_EffacerCategorie.Click
		Me.Reset_ModifCategorie()
	End Sub

	''' <summary>
	''' A failed validation discards the edit and resets the panel, unlike the service panel, which
	''' keeps it. The object is reloaded after saving before it is added to the list. If the save
	''' fails, the panel is still reset, so the typed values are lost.
	''' </summary>
	Private Sub Btn_AjouterCategorie_Click(sender As Object, e As EventArgs) Handles Btn_AjouterCategorie.Click
		Dim cat As CategoriePrestation = DirectCast(Me.dBind_ModifCategorie.Current, CategoriePrestation)
		If cat Is Nothing OrElse cat.Validate = False Then
			Me.Reset_ModifCategorie()
			Return
		End If

		If cat.SaveToDatabase Then
			cat.Reload()
			Me._Categories.Add(cat)
		End If

		' The list is refreshed both before and after the panel reset, so the grid shows the
		' updated collection.
		Me.dBind_Categorie.ResetBindings(False)
		Me.Reset_ModifCategorie()
		Me.dBind_Categorie.ResetBindings(False)
	End Sub

	Private Sub Btn_ModifierCategorie_Click(sender As Object, e As EventArgs) Handles Btn_ModifierCategorie.Click
		Dim cat As CategoriePrestation = DirectCast(Me.dBind_ModifCategorie.Current, CategoriePrestation)
		If cat Is Nothing OrElse cat.Validate = False Then
			Me.Reset_ModifCategorie()
			Return
		End If

		If cat.SaveToDatabase Then
			cat.Reload()
			' FindObjectIndexByGuid gives -1 when the object is not in the list; in that case the
			' collection is left unchanged even though the save succeeded.
			Dim idx As Integer = Me._Categories.FindObjectIndexByGuid(cat.ObjectId)
			If idx <> -1 Then
				Me._Categories(idx) = cat
			End If
		End If

		Me.dBind_Categorie.ResetBindings(False)
		Me.Reset_ModifCategorie()
		Me.dBind_Categorie.ResetBindings(False)
	End Sub

	''' <summary>
	''' If Delete returns False, the edit is abandoned. Otherwise SaveToDatabase is called, and the
	''' row is removed from the list only when the save succeeds and the ObjectId is found.
	''' </summary>
	Private Sub Btn_SupprimerCategorie_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerCategorie.Click
		Dim cat As CategoriePrestation = DirectCast(Me.dBind_ModifCategorie.Current, CategoriePrestation)
		If cat Is Nothing OrElse cat.Delete() = False Then
			Me.Reset_ModifCategorie()
			Return
		End If

		Dim idx As Integer = Me._Categories.FindObjectIndexByGuid(cat.ObjectId)
		If cat.SaveToDatabase Then
			If idx <> -1 Then Me._Categories.RemoveAt(idx)
		End If
		Me.dBind_Categorie.ResetBindings(False)
		Me.Reset_ModifCategorie()
		Me.dBind_Categorie.ResetBindings(False)
	End Sub

	''' <summary>
	''' Opens an information message that describes the reserved code used for an "all categories"
	''' special category.
	''' </summary>
	Private Sub picInfoFicher_Click(sender As Object, e As EventArgs) Handles picInfoFicher.Click
		UserMessage.MessageInformation("Codification spéciale", "Pour créer une catégorie spéciale qui sous-entend <Toutes catégories>, utilisez le code réservé <[ALL]> et activez la case sur <Est spécial>.")
	End Sub

#End Region

#Region "Gestion Prestations"

	Private _Prestations As PrestationCollection

	Private Sub dGrid_Prestation_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_Prestation.DataError
		If (e.Context = DataGridViewDataErrorContexts.Display) Then e.Cancel = True
	End Sub

	''' <summary>
	''' Moving to another service discards any edit in progress in the service panel.
	''' </summary>
	Private Sub dBind_Prestation_CurrentChanged(sender As Object, e As EventArgs) Handles dBind_Prestation.CurrentChanged
		Me.Reset_ModifPrest()
		Me.CompteElements()
	End Sub

	Private Sub dGrid_Prestation_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_Prestation.DoubleClick
		If Me.dBind_Prestation.Current Is Nothing Then
			Me.Reset_ModifPrest()
		Else
			Me.dBind_ModifPrestation.DataSource = DirectCast(Me.dBind_Prestation.Current, Prestation).Copy
			Me._Prestation_Mode = ModeMajObjet.Modification
		End If
		Me.MajBoutons_Prestation()
	End Sub

	Private _Prestation_Mode As ModeMajObjet

	''' <summary>
	''' Same pattern as Reset_ModifCategorie: the bound Type gives an empty edit binding and mode
	''' Aucun.
	''' </summary>
	Private Sub Reset_ModifPrest()
		Me.dBind_ModifPrestation.DataSource = GetType(Prestation)
		Me._Prestation_Mode = ModeMajObjet.Aucun
		Me.MajBoutons_Prestation()
	End Sub

	''' <summary>
	''' With an empty panel, the date pickers are also unchecked, and New follows _Prestations being
	''' loaded, so it stays off for special categories. When an object is loaded, the code is
	''' editable only in Creation. The discount rate and special type are locked once the service is
	''' in use, and Supprimer needs both Modification mode and an unused service.
	''' </summary>
	Private Sub MajBoutons_Prestation()
		If Me.dBind_ModifPrestation.Current Is Nothing Then
			Me.txtCode.TextEnabled = False
			Me.txtLibelle.TextEnabled = False
			Me.txtLibelleForPrint.TextEnabled = False
			Me.txtTauxRemise.TextEnabled = False
			Me.DtPick_DtDebValidite.DateEnabled = False
			Me.DtPick_DtDebValidite.Checked = False
			Me.DtPick_DtFinValidite.DateEnabled = False
			Me.DtPick_DtFinValidite.Checked = False
			Me.cmbTypeSpecial.ListeEnabled = False
			Me.cmbGroupe.ListeEnabled = False

			Me.Btn_EffacerPrest.Enabled = False

			Me.Btn_AjouterPrest.Enabled = False
			Me.Btn_ModifierPrest.Enabled = False
			Me.Btn_SupprimerPrest.Enabled = False

			Me.Btn_NewPrest.Enabled = (Me._Prestations IsNot Nothing)

			Me.lblIdPrest.Text = "ID: N/A"
		Else
			Dim prest As Prestation = DirectCast(Me.dBind_ModifPrestation.Current, Prestation)
			Dim estUtilise As Boolean = prest.EstUtilise

			Me.txtCode.TextEnabled = Me._Prestation_Mode = ModeMajObjet.Creation
			Me.txtLibelle.TextEnabled = True
			Me.txtLibelleForPrint.TextEnabled = True
			Me.txtTauxRemise.TextEnabled = Not estUtilise
			Me.DtPick_DtDebValidite.DateEnabled = True
			Me.DtPick_DtFinValidite.DateEnabled = True
			Me.cmbTypeSpecial.ListeEnabled = Not estUtilise
			Me.cmbGroupe.ListeEnabled = True

			Me.Btn_EffacerPrest.Enabled = True

			Me.Btn_AjouterPrest.Enabled = Me._Prestation_Mode = ModeMajObjet.Creation
			Me.Btn_ModifierPrest.Enabled = Me._Prestation_Mode = ModeMajObjet.Modification
			Me.Btn_SupprimerPrest.Enabled = (Me._Prestation_Mode = ModeMajObjet.Modification) And (Not estUtilise)

			Me.Btn_NewPrest.Enabled = False
			Me.lblIdPrest.Text = "ID: {0}".ToFormatInvariant(prest.IdPrestation)
		End If
	End Sub

	''' <summary>
	''' A new service is prefilled with the organisme id, the current category and a rate of 0. It
	''' needs both an organisme and a current category.
	''' </summary>
	Private Sub Btn_NewPrest_Click(sender As Object, e As EventArgs) Handles Btn_NewPrest.Click
		If Not Me.ctlOrg_Organisme.Organisme Is Nothing AndAlso Me.dBind_Categorie.Current IsNot Nothing Then
			Dim prest As New Prestation With {.CodeOrganisme = Me.ctlOrg_Organisme.Organisme.IdOrganisme, .Categorie = DirectCast(Me.dBind_Categorie.Current, CategoriePrestation), .TauxRemisePrelAuto = 0}
			Me.dBind_ModifPrestation.DataSource = prest
			Me._Prestation_Mode = ModeMajObjet.Creation
			Me.MajBoutons_Prestation()
		End If
	End Sub

	Private Sub Btn_EffacerPrest_Click(sender As Object, e As EventArgs) Handles Btn_EffacerPrest.Click
		Me.Reset_ModifPrest()
	End Sub

	''' <summary>
	''' TryCast means a missing object resets the panel instead of throwing. If validation fails,
	''' the panel and mode are kept so the user can correct the values.
	''' </summary>
	Private Sub Btn_AjouterPrest_Click(sender As Object, e As EventArgs) Handles Btn_AjouterPrest.Click
		Dim prest As Prestation = TryCast(Me.dBind_ModifPrestation.Current, Prestation)
		If prest Is Nothing Then
			Me.Reset_ModifPrest()
			Return
		End If

		If prest.Validate Then
			If prest.SaveToDatabase Then
				prest.Reload()
				Me._Prestations.Add(prest)
			End If
			Me.dBind_Prestation.ResetBindings(False)
			Me.Reset_ModifPrest()
			Me.dBind_Prestation.ResetBindings(False)
		End If
		' si la validation ne passe pas : ne rien faire
	End Sub

	Private Sub Btn_ModifierPrest_Click(sender As Object, e As EventArgs) Handles Btn_ModifierPrest.Click
		Dim prest As Prestation = TryCast(Me.dBind_ModifPrestation.Current, Prestation)
		If prest Is Nothing Then
			Me.Reset_ModifPrest()
			Return
		End If

		If prest.Validate Then
			If prest.SaveToDatabase Then
				prest.Reload()
				' When the id is not found (-1), the saved service is not put back into the list.
				Dim idx As Integer = Me._Prestations.FindObjectIndexByGuid(prest.ObjectId)
				If idx <> -1 Then Me._Prestations(idx) = prest
			End If
			Me.dBind_Prestation.ResetBindings(False)
			Me.Reset_ModifPrest()
			Me.dBind_Prestation.ResetBindings(False)
		End If
		' si la validation ne passe pas : ne rien faire
	End Sub

	''' <summary>
	''' SaveToDatabase runs before the index test, so the database change happens even when the
	''' service is not in the local list.
	''' </summary>
	Private Sub Btn_SupprimerPrest_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerPrest.Click
		Dim prest As Prestation = TryCast(Me.dBind_ModifPrestation.Current, Prestation)
		If prest Is Nothing OrElse prest.Delete() = False Then
			Me.Reset_ModifPrest()
			Return
		End If

		Dim idx As Integer = Me._Prestations.FindObjectIndexByGuid(prest.ObjectId)
		If prest.SaveToDatabase AndAlso idx <> -1 Then
			Me._Prestations.RemoveAt(idx)
		End If

		Me.dBind_Prestation.ResetBindings(False)
		Me.Reset_ModifPrest()
		Me.dBind_Prestation.ResetBindings(False)
	End Sub

	''' <summary>
	''' A typed dot becomes a comma so the decimal separator matches the comma form that the
	''' Validating handler writes back.
	''' </summary>
	Private Sub txtTauxRemise_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTauxRemise.KeyPress
		If (e.KeyChar = "."c) Then e.KeyChar = ","c
	End Sub

	''' <summary>
	''' Text containing "%" is not checked here. Text that does not parse as a Double cancels
	''' validation and keeps the focus in the box. A value above 1 is treated as a percentage:
	''' typing 15 gives 15 / 100 = 0.15, written with three decimals. A value such as 0,2 is kept as
	''' typed. Dots are finally replaced by commas.
	''' </summary>
	Private Sub txtTauxRemise_Validating(sender As Object, e As CancelEventArgs) Handles txtTauxRemise.Validating

		Dim taux As Double
		If txtTauxRemise.Text.Contains("%") = False Then
			If Double.TryParse(txtTauxRemise.Text, taux) = False Then
				e.Cancel = True
				Return
			ElseIf taux > 1 Then
				txtTauxRemise.Text = (taux / 100).ToNumberString(3)
			End If
			txtTauxRemise.Text = txtTauxRemise.Text.Replace(".", ",")
		End If
	End Sub

#End Region


End Class
End Namespace
