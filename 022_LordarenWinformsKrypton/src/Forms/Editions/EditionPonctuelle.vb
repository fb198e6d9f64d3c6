' A dialog for producing one-off editions. Choosing a year and an organisme loads edition
' templates into dBind_Courrier, and picking a template makes the UI worker build its
' Publipostage, whose Items fill the grid through dBind_Elements. Third parties typed into
' ctlTiers are added or removed through the worker, and Print sends the selected items. Each
' change ends in CompteElements, whose override recomputes buttons and the status line from the
' worker's Publipostage. Worker calls on the Publipostage are bracketed by connecting and
' disconnecting the base form's events.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI
Imports Lordaren.Winforms.Krypton.Controls

Namespace Forms.Editions
Partial Public NotInheritable Class EditionPonctuelle
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	Private ReadOnly _UiWorker As IEditionPonctuelleUIWorker
	Private ReadOnly _AnneeDepart As Integer

	Public Sub New(titreFenetre As String, anneeDepart As Integer, uiWorker As IEditionPonctuelleUIWorker)
		MyBase.New()

		'Cet appel est requis par le Concepteur de formulaires Windows.
		InitializeComponent()

		'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
		If uiWorker Is Nothing Then Throw New ArgumentNullException("uiWorker")
		_UiWorker = uiWorker
		_AnneeDepart = anneeDepart

		Text = titreFenetre

		With ctlTiers
			.SelectTypeTiers(_UiWorker.TypeTiersDefaut)
			.AllowedTiers = _UiWorker.AllowedTiers
			.NumTiersEnabled = _UiWorker.NumTiersEnabled
		End With
	End Sub

	Private Sub For_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		ctlTiers.Focus()
	End Sub

	Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
		' The upper bound is the current year plus one, so editions for next year can already be
		' chosen.
		ctlAnnee.FillAnnees(_AnneeDepart, Date.Now.Year + 1)
		LoadEditions()
	End Sub

#Region " Gestion des events "

	Private Sub Btn_Ajouter_Click(sender As Object, e As EventArgs) Handles Btn_Ajouter.Click
		' The base form listens to the Publipostage only while this operation runs.
		ConnectBaseFormEvents(_UiWorker.Publipostage)

		' LoadTiers must run first so that ctlTiers.Tiers matches the number typed before it is
		' handed to the worker.
		ctlTiers.LoadTiers()
		_UiWorker.Ajouter(ctlTiers.Tiers)

		DisconnectBaseFormEvents(_UiWorker.Publipostage)

		CompteElements()
		ctlTiers.Focus()
	End Sub

	Private Sub Btn_Supprimer_Click(sender As Object, e As EventArgs) Handles Btn_Supprimer.Click
		' With no current row, or a current row that is not a Tiers, the click does nothing.
		Dim element = TryCast(dBind_Elements.Current, Tiers)
		If element Is Nothing Then Return

		ConnectBaseFormEvents(_UiWorker.Publipostage)

		_UiWorker.Supprimer(element)

		DisconnectBaseFormEvents(_UiWorker.Publipostage)

		ctlTiers.Reset()

		CompteElements()
	End Sub

	Private Sub Btn_Print_Click(sender As Object, e As EventArgs) Handles Btn_Print.Click
		ConnectBaseFormEvents(_UiWorker.Publipostage)

		_UiWorker.Publipostage.AvecSuiviReponse = Ck_SuiviReponse.Checked
		Try
			_UiWorker.Publipostage.Print()
		Finally
			DisconnectBaseFormEvents(_UiWorker.Publipostage)
		End Try
	End Sub

	Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
		Close()
	End Sub

	Private Sub Grid_Eleveur_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Grid_Eleveur.CurrentCellDirtyStateChanged
		' A checkbox edit stays dirty until the cell loses focus, so it is committed at once to
		' make the selected count and the bound row refresh on each click.
		If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
			Grid_Eleveur.CommitEdit(DataGridViewDataErrorContexts.Commit)
			CompteElements()
			dBind_Elements.ResetCurrentItem()
		End If
	End Sub

	Private Sub CtlTiers_Tiers_Changed(sender As Object, e As EventArgs) Handles ctlTiers.Changed
		CheckBtnAjout()
	End Sub

	Protected Overrides Sub OnCompteElements(e As EventArgs)
		MyBase.OnCompteElements(e)

		' With no templates loaded, the document combo and the third-party entry are disabled and
		' cleared.
		Combo_Document.Enabled = (dBind_Courrier.Count > 0)
		ctlTiers.Enabled = (dBind_Courrier.Count > 0)
		If dBind_Courrier.Count = 0 Then ctlTiers.Reset()

		CheckBtnAjout()

		MultiSel_Liste.LinkedElementsCount = dBind_Elements.Count

		' With no Publipostage loaded, the counts show zero and printing and removal are disabled.
		If _UiWorker.Publipostage Is Nothing Then
			StatusSetInfo(FormIcons.Information, "Nb élèments : {0}  -  Nb élèments sélect. : {1}", 0, 0)
			Btn_Print.Enabled = False
			Btn_Supprimer.Enabled = False
			Ck_SuiviReponse.Visible = False
			Return
		End If

		' While printing, the status text and the Print button are left as they are.
		If Not _UiWorker.Publipostage.IsPrinting Then
			StatusSetInfo(FormIcons.Information, "Nb élèments : {0}  -  Nb élèments sélect. : {1}", _UiWorker.Publipostage.NombreTotal, _UiWorker.Publipostage.NombreTotalSelectionne)
			Btn_Print.Enabled = (_UiWorker.Publipostage.NombreTotalSelectionne > 0)
			Ck_SuiviReponse.Enabled = False
		End If

		Btn_Supprimer.Enabled = (_UiWorker.Publipostage.NombreTotal > 0)
		Ck_SuiviReponse.Enabled = Not _UiWorker.Publipostage.IsPrinting
	End Sub
#End Region

#Region " Chargement des données "
	Private Sub LoadEditions()
		' Both a year and an organisme are needed; otherwise the previous templates stay bound.
		If ctlAnnee.Annee Is Nothing OrElse ctlOrganisme.Organisme Is Nothing Then Return

		dBind_Courrier.DataSource = _UiWorker.LoadEditions(ctlAnnee.Annee, ctlOrganisme.Organisme)

		CompteElements()
		Combo_Document.Refresh()

		If ctlTiers.Enabled Then ctlTiers.Focus()
	End Sub

	Private Sub CheckBtnAjout()
		' AndAlso checks for Nothing before IsValid is read, so Add needs at least one template
		' and a valid third-party number.
		Btn_Ajouter.Enabled = (dBind_Courrier.Count <> 0 AndAlso (Not ctlTiers.NumeroTiers Is Nothing AndAlso ctlTiers.NumeroTiers.IsValid))
	End Sub

	Private Sub dBind_Courrier_CurrentChanged(sender As Object, e As EventArgs) Handles dBind_Courrier.CurrentChanged
		' Binding to the type empties the grid before the worker builds the new Publipostage.
		dBind_Elements.DataSource = GetType(ITiersInformation)

		If dBind_Courrier.Current Is Nothing Then
			Ck_SuiviReponse.Visible = False
			Ck_SuiviReponse.Checked = False
			_UiWorker.ResetPublipostage()
		Else
			Dim it = DirectCast(dBind_Courrier.Current, BaseModeleEdition)
			_UiWorker.LoadPublipostage(it, ctlAnnee.Annee)

			' The checkbox is visible only when the Publipostage tracks replies and allows the
			' choice. When tracking is imposed, it is hidden but still checked from
			' ShowSuiviReponse, because Print copies Checked back into AvecSuiviReponse.
			If _UiWorker.Publipostage.AvecSuiviReponse Then
				If _UiWorker.Publipostage.AutoriseChoixSuivi Then
					Ck_SuiviReponse.Visible = _UiWorker.ShowSuiviReponse
					Ck_SuiviReponse.Checked = _UiWorker.ShowSuiviReponse
				Else
					Ck_SuiviReponse.Visible = False
					Ck_SuiviReponse.Checked = _UiWorker.ShowSuiviReponse
				End If
			Else
				Ck_SuiviReponse.Visible = False
				Ck_SuiviReponse.Checked = False
			End If
			' Automatic column generation is turned off so that the designer's columns are kept.
			Grid_Eleveur.AutoGenerateColumns = False
			dBind_Elements.DataSource = _UiWorker.Items
		End If

		CompteElements()
	End Sub

	''' <summary>
	''' Selection changes are made in the worker's items, so the counts are recomputed afterwards.
	''' </summary>
	Private Sub MultiSel_Liste_SelectAll(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectAll
		_UiWorker.SelectAll()
		CompteElements()
	End Sub

	Private Sub MultiSel_Liste_SelectNone(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectNone
		_UiWorker.SelectNone()
		CompteElements()
	End Sub

	Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
		LoadEditions()
	End Sub

	Private Sub ctlOrganisme_Changed(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
		LoadEditions()
	End Sub

#End Region

End Class
End Namespace
