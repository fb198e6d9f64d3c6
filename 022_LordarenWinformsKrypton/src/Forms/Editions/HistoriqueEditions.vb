' Shows the history of editions for a tiers chosen in the SelectionTiers control, and lets the
' user reissue or delete one entry. The constructor configures the selection control from the UI
' worker. The control's search events then either clear the grid or fill it through the worker's
' RechercheEditions. Moving the binding source's current row drives MajBoutons, which enables the
' two action buttons. A reissue runs LoadPublipostage, connects the base form events to the
' worker's Publipostage, calls Reedition, disconnects the events, and finally calls
' ResetPublipostage.
#Region " Options "
Option Strict On
Option Explicit On
#End Region

Imports GallaTor.UI.Controls.EventArguments
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI
Imports GallaTor.Winforms.Krypton.Controls

Namespace Forms.Editions
''' <summary>
''' Historique des éditions liées à un cheptel
''' </summary>
Public NotInheritable Class HistoriqueEditions
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	''' <summary>
	''' Supplies the selection control's defaults, the edition search, the reissue mail-merge and
	''' the saving of deletions; it is assigned once in the constructor.
	''' </summary>
	Private ReadOnly _UiWorker As Lordaren.Core.UI.IHistoriqueEditionsUIWorker

	Public Sub New(ByVal titreFenetre As String, ByVal uiWorker As IHistoriqueEditionsUIWorker)
		MyBase.New()

		'Cet appel est requis par le concepteur.
		Me.InitializeComponent()
		' The null check must come before the With block below, which reads three worker
		' properties.
		If uiWorker Is Nothing Then Throw New ArgumentNullException("uiWorker")
		_UiWorker = uiWorker
		Me.Text = titreFenetre

		'# Init du controle TIERS
		With Me.SelectionTiers
			.SelectTypeTiers(_UiWorker.TypeTiersDefaut)
			.AllowedTiers = _UiWorker.AllowedTiers
			.NumTiersEnabled = _UiWorker.NumTiersEnabled
		End With

	End Sub

	Private Sub For_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		' Each activation hands focus back to the tiers selector, so the user can start typing a
		' new search at once.
		SelectionTiers.Focus()
	End Sub
	Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		ResetData()

		With dBind_Editions
			' A type rather than a list lets the grid see the item shape before any search returns
			' data.
			.DataSource = GetType(GallaTor.Objets.Editions.BaseEditHistoView)
		End With
		With dGrid_Editions
			.AutoGenerateColumns = False
			.DataSource = dBind_Editions
		End With

		CompteElements()
	End Sub

#Region " User Controls Events "

	''' <summary>
	''' The hourglass cursor set here is restored by whichever of RechercheTrouve or
	''' RechercheNonTrouve follows.
	''' </summary>
	Private Sub SelectionCheptel_NouvelleRecherche(ByVal sender As Object, ByVal e As EventArgs) Handles SelectionTiers.NouvelleRecherche
		CursorSetHourglass()

		Btn_Reedition.Enabled = False

	End Sub

	Private Sub SelectionCheptel_RechercheNonTrouve(ByVal sender As Object, ByVal e As EventArgs) Handles SelectionTiers.RechercheNonTrouve
		' A failed search empties the grid and clears its sort, so the status count drops to zero.
		Btn_Reedition.Enabled = False

		With dBind_Editions
			.Sort = String.Empty
			.DataSource = Nothing
		End With

		CompteElements()

		CursorSetDefaut()
		SelectionTiers.Focus()
	End Sub

	Private Sub SelectionCheptel_RechercheTrouve(ByVal sender As Object, ByVal e As EventArgs) Handles SelectionTiers.RechercheTrouve
		LoadEditions()

		CursorSetDefaut()
		SelectionTiers.Focus()
	End Sub
#End Region

#Region " Buttons events "
	Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
		Me.Close()
	End Sub
	Private Sub Btn_Reedition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Reedition.Click
		If _UiWorker IsNot Nothing Then
			' TryCast gives Nothing when no row is current, and the click then does nothing.
			Dim curEditionHisto As GallaTor.Objets.Editions.BaseEditHistoView = TryCast(dBind_Editions.Current, GallaTor.Objets.Editions.BaseEditHistoView)
			If curEditionHisto IsNot Nothing AndAlso curEditionHisto.Modele.HasReedition Then
				Try
					'Chargement du courrier
					_UiWorker.LoadPublipostage(curEditionHisto)
					'Connexion des événements au Control MDIParent
					Me.ConnectBaseFormEvents(_UiWorker.Publipostage)
					' The inner Finally disconnects the events even if Reedition throws. The outer
					' Finally resets the mail-merge in every case.
					Try
						'La saisie des éléments du modèle de lettre doit être faite du coté de l'ui Worker, mais l'appel à la boite de dialogue doit être faite ici.
						_UiWorker.Reedition(curEditionHisto)
					Finally
						'Déconnexion des événements au Control MDIParent
						Me.DisconnectBaseFormEvents(_UiWorker.Publipostage)
					End Try
				Catch ex As NullReferenceException
					' Only a NullReferenceException is reported here. Any other exception still
					' passes through both Finally blocks and then propagates.
					UserMessage.MessageCritical("Erreur de chargement d'un courrier", "Le courrier que vous voulez rééditer n'a pu être chargé.")
					Me.ResetAllStatusInfo()
				Finally
					_UiWorker.ResetPublipostage()
				End Try
			End If
		End If
	End Sub
	Private Sub Btn_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Supprimer.Click
		If _UiWorker IsNot Nothing Then
			Dim curEditionHisto As GallaTor.Objets.Editions.BaseEditHistoView = TryCast(dBind_Editions.Current, GallaTor.Objets.Editions.BaseEditHistoView)
			If curEditionHisto IsNot Nothing Then
				Dim conf As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Demande de confirmation", "Etes-vous sûr de vouloir supprimer cette édition de l'historique ?")
				If conf = UserMessageResponse.Repond_Yes Then
					' Delete only changes the item. UpdateEdition saves it, and the row is removed
					' from the binding source only when that save succeeds.
					curEditionHisto.Delete()
					If _UiWorker.UpdateEdition(curEditionHisto) Then dBind_Editions.RemoveCurrent()

					' The list is reloaded whether or not the save succeeded, so the grid matches
					' the stored history.
					LoadEditions()
				End If

				' This also runs when the user answers No, which refreshes the buttons for the
				' still-current row.
				Me.MajBoutons()
			End If
		End If
	End Sub
#End Region

	Private Sub LoadEditions()
		If _UiWorker IsNot Nothing Then
			'On place un filtre sur le cheptel sélectionné
			dBind_Editions.DataSource = _UiWorker.RechercheEditions(SelectionTiers.Tiers)

			Me.CompteElements()
		End If
	End Sub

	Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
		MyBase.OnCompteElements(e)
		' With three editions found, the status reads "Nb d'édition(s) : 3".
		StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb d'édition(s) : {0}", dBind_Editions.Count)
	End Sub

	Private Sub ResetData()
		With dBind_Editions
			.DataSource = GetType(GallaTor.Objets.Editions.BaseEditHistoView)
		End With

		' Clears the tiers selector as well, so the form starts with no tiers and an empty, typed
		' list.
		SelectionTiers.Reset()
		Me.CompteElements()
	End Sub

	Private Sub MajBoutons()
		If dBind_Editions.Current Is Nothing Then
			Btn_Supprimer.Enabled = False
			Btn_Reedition.Enabled = False
		Else
			Dim curEdit As GallaTor.Objets.Editions.BaseEditHistoView = DirectCast(dBind_Editions.Current, GallaTor.Objets.Editions.BaseEditHistoView)

			' Deletion needs both the last-rank flag and the deletion permission, so an older
			' entry in a chain stays locked.
			Btn_Supprimer.Enabled = curEdit IsNot Nothing AndAlso (curEdit.EstDernierRang And curEdit.IsAllowedSuppression)
			Btn_Reedition.Enabled = curEdit.Modele.HasReedition And curEdit.IsAllowedModification
		End If
	End Sub

	Private Sub dGrid_Editions_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_Editions.DataError
		' Errors raised while displaying a value are cancelled, which suppresses the grid's
		' default error dialog. Errors in other contexts are left as they are.
		If (e.Context And DataGridViewDataErrorContexts.Display) = DataGridViewDataErrorContexts.Display Then
			e.Cancel = True
		End If
	End Sub
	Private Sub dGrid_Editions_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_Editions.CellFormatting
		' Header cells report index -1, and they are skipped.
		If Not (e.ColumnIndex < 0 Or e.RowIndex < 0) Then
			Dim async As GallaTor.Objets.Editions.BaseEditHistoView = DirectCast(dGrid_Editions.Rows(e.RowIndex).DataBoundItem, GallaTor.Objets.Editions.BaseEditHistoView)

			If async IsNot Nothing Then
				If async.IsDefinedEdit AndAlso async.IsDefinedSuivi Then
					' Only the Col_Suivi column is coloured, and only for rows where both the
					' edition and its follow-up are defined.
					Select Case dGrid_Editions.Columns(e.ColumnIndex).Name
						Case "Col_Suivi"
							' When answered, the cell gets a light grey background and a text
							' colour by code: "RE" pale violet red, "OK" green, anything else red.
							' When unanswered, it gets a darker grey background with black text.
							' Selection colours copy these so the hint survives row selection.
							If async.SuiviReponse Then
								e.CellStyle.BackColor = Color.FromArgb(240, 240, 240)
								e.CellStyle.SelectionBackColor = Color.FromArgb(240, 240, 240)
								Select Case async.CodeReponse
									Case "RE"
										e.CellStyle.ForeColor = Color.PaleVioletRed
										e.CellStyle.SelectionForeColor = Color.PaleVioletRed
									Case "OK"
										e.CellStyle.ForeColor = Color.Green
										e.CellStyle.SelectionForeColor = Color.Green
									Case Else
										e.CellStyle.ForeColor = Color.Red
										e.CellStyle.SelectionForeColor = Color.Red
								End Select
							Else
								e.CellStyle.BackColor = Color.FromArgb(200, 200, 200)
								e.CellStyle.SelectionBackColor = Color.FromArgb(200, 200, 200)
								e.CellStyle.ForeColor = Color.Black
								e.CellStyle.SelectionForeColor = Color.Black
							End If
					End Select
				End If
			End If
		End If
	End Sub

	Private Sub dBindListeEditions_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBind_Editions.CurrentChanged
		' Keeps the buttons in step with the current row after a search, a sort or a removal.
		Me.MajBoutons()
	End Sub

End Class
End Namespace
