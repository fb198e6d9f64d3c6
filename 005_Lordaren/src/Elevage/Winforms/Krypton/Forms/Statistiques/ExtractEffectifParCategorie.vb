' Builds a list of herd headcounts, computes them by category and exports them to an Excel file.
' Each entry is an Effectif keyed by herd, headcount date and extraction mode; it is added either
' for one herd or for every herd returned by AdhesionCfgCollection.Load for that date. The
' collection _Effectifs feeds dBind_Effectifs, which drives the grid. Any change to the list, the
' current row or a checkbox leads to CompteElements, and the OnCompteElements override updates the
' status text and button states. Calculation and export set _LockCompteElements so that this
' refresh is skipped while they run.
Imports Lordaren.Elevage.Core
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Elevage.Process.Export
Imports Lordaren.Elevage.Sgbd.Belterex
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports System.ComponentModel
Imports System.Environment
Imports System.Runtime.InteropServices

Namespace Elevage.Winforms.Krypton.Forms.Statistiques
	Public NotInheritable Class ExtractEffectifParCategorie
		Inherits BaseForm

#Region "Properties"
		''' <summary>
		''' Declared WithEvents so that _Effectifs_ListChanged follows the list; when ClearListe
		''' assigns a new instance, the handler moves to that instance.
		''' </summary>
		Private WithEvents _Effectifs As EffectifCollection = EffectifCollection.NewInstance
		''' <summary>
		''' While True, OnCompteElements does nothing, so the progress and status messages of a long
		''' operation are not overwritten by count refreshes.
		''' </summary>
		Private _LockCompteElements As Boolean

#End Region

#Region "Constructors"
		Public Sub New()
			Me.InitializeComponent()
		End Sub
#End Region

		Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
			Dim mcList As New StringComboItemCollection

			' Each extraction mode is keyed by its IdModeExtraction, and the mode object itself is
			' kept as the item model. This is what SelectedModel casts back to later.
			For Each mcItem As ModeExtractionEffectif In ModeExtractionEffectifCollection.Load
				mcList.Add(mcItem.IdModeExtraction, mcItem.LibelleModeExtraction, mcItem)
			Next mcItem

			cmbModeExtraction.Initialize(mcList)

			Call InitCheptels()

			dBind_Effectifs.DataSource = _Effectifs
			' The headcount date cannot be in the future.
			dtPick_DtEffectif.MaxDate = Date.Now

			' Sets the initial button states and counters while the list is still empty.
			Call CompteElements()
		End Sub

		Private Sub dGrid_Effectifs_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Effectifs.CurrentCellDirtyStateChanged
			' A checkbox edit only reaches the bound Effectif when the cell is committed, which
			' normally happens when the user leaves the cell. Committing here makes the Selected
			' count and buttons react to the click immediately.
			If TypeOf dGrid_Effectifs.CurrentCell Is DataGridViewCheckBoxCell Then
				dGrid_Effectifs.CommitEdit(DataGridViewDataErrorContexts.Commit)

				Call CompteElements()
				dBind_Effectifs.ResetCurrentItem()
			End If
		End Sub

		Private Sub dGrid_Effectifs_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Effectifs.DoubleClick
			Call ShowDetail()
		End Sub

		Private Sub dGrid_Effectifs_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Effectifs.DataError
			' Handling DataError stops the grid from showing its default error dialog for a cell
			' value it cannot convert.
			e.Cancel = True
		End Sub

#Region "Button"

		Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
			Me.Close()
		End Sub

		Private Sub Btn_Ajouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Ajouter.Click
			' Mode, herd and a checked date are all needed to load an Effectif. The first missing
			' one produces a warning and nothing is added.
			If cmbModeExtraction.SelectedModel Is Nothing Then
				UserMessage.MessageWarning("Mode d'extraction non renseigné !", "Le mode d'extraction n'est pas renseigné.")

			ElseIf uChep_Cheptel.Tiers Is Nothing Then
				UserMessage.MessageWarning("Cheptel non renseigné !", "Le numéro de cheptel n'est pas renseigné.")

			ElseIf Not dtPick_DtEffectif.Checked Then
				UserMessage.MessageWarning("Date d'effectif non renseignée !", "La date de l'effectif n'est pas renseignée.")

			Else
				Dim extMode As ModeExtractionEffectif = CType(cmbModeExtraction.SelectedModel, ModeExtractionEffectif)
				Call AjouterCheptel(CType(uChep_Cheptel.Tiers, Cheptel), dtPick_DtEffectif.Value, extMode)

			End If

			' Focus returns to the herd field in every case, so several herds can be entered one
			' after another.
			uChep_Cheptel.Focus()
		End Sub

		Private Sub Btn_RechercherMasse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_RechercherMasse.Click
			Call Me.CursorSetHourglass()

			If (cmbModeExtraction.SelectedModel Is Nothing) Then
				UserMessage.MessageWarning("Mode d'extraction non renseigné !", "Le mode d'extraction n'est pas renseigné.")
			ElseIf Not dtPick_DtEffectif.Checked Then
				UserMessage.MessageWarning("Date d'effectif non renseignée !", "La date de l'effectif n'est pas renseignée.")
			Else
				Dim extMode As ModeExtractionEffectif = CType(cmbModeExtraction.SelectedModel, ModeExtractionEffectif)
				' Loads the configurations valid on the chosen date; HandleBaseFormEvents receives
				' the load's query and loading notifications.
				Dim collAdhCfg As AdhesionCfgCollection = AdhesionCfgCollection.Load(dtPick_DtEffectif.Value, AddressOf Me.HandleBaseFormEvents)

				' A bulk search replaces the current list instead of adding to it.
				Call ClearListe()

				If collAdhCfg IsNot Nothing AndAlso collAdhCfg.Count <> 0 Then
					For Each adhCfg As AdhesionCfg In collAdhCfg
						' Configurations without a herd are skipped; duplicates are rejected
						' inside AjouterCheptel.
						If adhCfg.Cheptel IsNot Nothing Then
							Call AjouterCheptel(adhCfg.Cheptel, dtPick_DtEffectif.Value, extMode)
						End If
					Next

				End If
			End If
			' Reports the size of the list after the search, which is zero when nothing was found.
			UserMessage.MessageInformation("Fin de la recherche", "La recherche a permis de charger {0} cheptels pour le calcul.", _Effectifs.Count)

			Call Me.CursorSetDefaut()
		End Sub

		Private Sub Btn_CalcEffectifs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_CalcEffectifs.Click
			Call Me.CursorSetHourglass()
			_LockCompteElements = True

			Call StatusSetInfo(FormIcons.Sablier, "Calcul des effectifs ...")
			' The bar range is the number of selected entries. pgValue counts only those, so with
			' 3 entries selected out of 5 it goes 1, 2, 3.
			Call ProgressBarInitialize(_Effectifs.NombreTotalSelectionne)

			Dim pgValue As Integer = 1
			Dim fileDest As String

			For Index As Integer = 0 To _Effectifs.Count - 1
				' The loop bound is evaluated once, so this guard ends the loop if the list has
				' become shorter than it was at the start.
				If Index > _Effectifs.Count - 1 Then Exit For

				Dim effCat As Effectif = _Effectifs(Index)

				If effCat.Selected Then
					Call ProgressBarSetValue(pgValue)
					Call StatusSetInfo(FormIcons.Processing, "Calcul des effectifs ... Cheptel " & effCat.NumeroCheptel.ToString)

					effCat.Calculate()
					pgValue += 1
				End If
			Next Index

			' Calculate changes entry values, and the grid is told to re-read every row.
			dBind_Effectifs.ResetBindings(False)

			Call ProgressBarReset()

			Call StatusSetInfo(FormIcons.Disquette, "Sélection du fichier destination pour l'exportation ...")
			' After calculation the user is asked for a destination; cancelling leaves the results
			' in the list without exporting them.
			fileDest = AskFileName()

			If Not String.IsNullOrEmpty(fileDest) Then
				Call StatusSetInfo(FormIcons.Processing, "Extraction des effectifs calculés vers '{0}' ...", fileDest)

				Try
					Dim expCat As New EffectifCategorieVersXls(fileDest)

					expCat.ExportXls(_Effectifs)

				Catch ex As COMException
					Call UserMessage.MessageException(ex)

				End Try
			End If

			_LockCompteElements = False
			Call ResetAllStatusInfo()
		End Sub

		''' <summary>
		''' Exports the list in its current state, with no recalculation.
		''' </summary>
		Private Sub Btn_ExportXLS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ExportXLS.Click
			Call Me.CursorSetHourglass()
			_LockCompteElements = True

			Call StatusSetInfo(FormIcons.Disquette, "Sélection du fichier destination pour l'exportation ...")
			Dim fileDest As String = AskFileName()

			If Not String.IsNullOrEmpty(fileDest) Then
				Call StatusSetInfo(FormIcons.Processing, "Extraction des effectifs calculés vers '{0}' ...", fileDest)

				Try
					Dim expCat As New EffectifCategorieVersXls(fileDest)

					expCat.ExportXls(_Effectifs)

				Catch ex As COMException
					Call UserMessage.MessageException(ex)

				End Try
			End If

			_LockCompteElements = False

			Call ResetAllStatusInfo()
		End Sub

		Private Sub Btn_Detail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Detail.Click
			Call ShowDetail()
		End Sub
		Private Sub Btn_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Supprimer.Click
			Call Me.CursorSetHourglass()

			Call StatusSetInfo(FormIcons.Sablier, "Suppression des effectifs ...")
			' Progress counts selected entries, as in the calculation loop.
			Call ProgressBarInitialize(_Effectifs.NombreTotalSelectionne)

			Dim pgValue As Integer = 1

			For Index As Integer = 0 To _Effectifs.Count - 1
				If Index > _Effectifs.Count - 1 Then Exit For

				Dim effCat As Effectif = _Effectifs(Index)

				If effCat.Selected Then
					Call ProgressBarSetValue(pgValue)
					Call StatusSetInfo(FormIcons.Processing, "Suppression des effectifs ... Cheptel {0}", effCat.NumeroCheptel)

					' After RemoveAt, the next entry moves down to Index, and Index -= 1 makes
					' Next revisit that position. For entries A (selected), B, C (selected): A is
					' removed at 0 and Index goes back to 0 for B. B is kept, C is removed at 1,
					' and Index returns to 1, which is past the end. The guard above then exits.
					_Effectifs.RemoveAt(Index)
					Index -= 1

					pgValue += 1
				End If
			Next Index

			Call MajAffiche()

			Call ResetAllStatusInfo()
		End Sub

		Private Sub MultiSelectCheptels_SelectAll(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSelectCheptels.SelectAll
			' SelectAll and SelectNone change items without a list reset, so the bindings are
			' refreshed explicitly.
			_Effectifs.SelectAll()
			dBind_Effectifs.ResetBindings(False)

			Call Me.CompteElements()
		End Sub

		Private Sub MultiSelectCheptels_SelectNone(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSelectCheptels.SelectNone
			_Effectifs.SelectNone()
			dBind_Effectifs.ResetBindings(False)

			Call Me.CompteElements()
		End Sub

		Private Sub Btn_ResetListe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ResetListe.Click
			Call ClearListe()
		End Sub
#End Region

		Private Sub InitCheptels()
			' The columns are defined in the designer, so none are generated from the Effectif
			' properties.
			dGrid_Effectifs.AutoGenerateColumns = False
			dGrid_Effectifs.DataSource = dBind_Effectifs
		End Sub
		Private Sub MajAffiche()
			Call CompteElements()
		End Sub
		''' <summary>
		''' Effectif.Load returns a stored headcount for the herd, date and mode if one exists.
		''' Otherwise a new, uncalculated Effectif is created with just those three keys.
		''' </summary>
		Private Sub AjouterCheptel(ByVal chept As Cheptel, ByVal dtEffectif As Date, ByVal modeExtr As ModeExtractionEffectif)
			Dim effCat As Effectif = Effectif.Load(chept, dtEffectif, modeExtr.IdModeExtraction)

			If effCat Is Nothing Then
				effCat = New Effectif With {.NumeroCheptel = chept.NumeroCheptel, .DateEffectif = dtEffectif, .ModeExtraction = modeExtr}
			End If

			For Each eff As Effectif In _Effectifs
				' Duplicates are detected on herd number, date and mode code together. The same
				' herd may therefore appear once per date and mode combination.
				If (eff.NumeroCheptel.Equals(effCat.NumeroCheptel)) AndAlso
					(eff.DateEffectif = effCat.DateEffectif) AndAlso
					(eff.CodeModeExtraction = effCat.CodeModeExtraction) Then

					UserMessage.MessageWarning("Effectif déjà dans la liste !",
					 "L'effectif pour le cheptel '" & effCat.NumeroCheptel.ToString &
					 "' à la date du " & effCat.DateEffectif.ToShortDateString &
					 " par le mode '" & effCat.ModeExtraction.LibelleModeExtraction & "' est déjà présent dans la liste.")

					Exit Sub

				End If
			Next eff

			_Effectifs.Add(effCat)
		End Sub
		Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
			If Not _LockCompteElements Then

				MyBase.OnCompteElements(e)

				' Entry controls are usable only when at least one extraction mode was loaded.
				dtPick_DtEffectif.DateEnabled = (cmbModeExtraction.Count > 0)
				uChep_Cheptel.NumTiersEnabled = (cmbModeExtraction.Count > 0)
				Btn_Ajouter.Enabled = (cmbModeExtraction.Count > 0)

				If _Effectifs Is Nothing Then
					Call StatusSetInfo(FormIcons.Information, "Nb cheptels : {0}  -  Nb cheptels sélect. : {1}", 0, 0)

					Btn_CalcEffectifs.Enabled = False
					Btn_ExportXLS.Enabled = False
					Btn_Detail.Enabled = False
					MultiSelectCheptels.LinkedElementsCount = 0

					Exit Sub

				Else
					Call StatusSetInfo(FormIcons.Information, "Nb cheptels : {0}  -  Nb cheptels sélect. : {1}", _Effectifs.Count, _Effectifs.NombreTotalSelectionne)

					Btn_CalcEffectifs.Enabled = (_Effectifs.NombreTotalSelectionne <> 0)
					Btn_ExportXLS.Enabled = (_Effectifs.NombreTotalSelectionne <> 0)

					Dim eff As Effectif = CType(dBind_Effectifs.Current, Effectif)
					' Detail is available only for a current entry that has been extracted and
					' contains cattle, the same conditions ShowDetail checks.
					Btn_Detail.Enabled = (eff IsNot Nothing) AndAlso (eff.DateExtraction <> Date.MinValue) AndAlso (eff.NombreBovins > 0)
					MultiSelectCheptels.LinkedElementsCount = _Effectifs.Count

					Btn_Supprimer.Enabled = (_Effectifs.NombreTotalSelectionne > 0)
				End If

			End If
		End Sub

		Private Sub ClearListe()
			' A new collection is created rather than the old one being cleared. The binding
			' source must be pointed at it, and WithEvents moves the ListChanged handler to it.
			_Effectifs = EffectifCollection.NewInstance
			dBind_Effectifs.DataSource = _Effectifs
			dBind_Effectifs.ResetBindings(False)

			Call CompteElements()
		End Sub
		Private Function AskFileName() As String

			With dial_SaveXls
				' This assignment is overridden further down, where the last value, False, allows
				' a new file name to be chosen.
				.CheckFileExists = True
				.DefaultExt = "xls"
				' Slashes in the short dates are replaced with dashes because slashes are not
				' allowed in file names. Two spaces surround the dash separating the headcount
				' date from today's date.
				.FileName = "Comptages au " & dtPick_DtEffectif.Value.ToShortDateString.Replace("/", "-") & _
				  "  -  " & Date.Now.ToShortDateString.Replace("/", "-")
				.Filter = "Fichier Excel (*.xls)|*.xls"
				.InitialDirectory = GetFolderPath(SpecialFolder.Desktop)
				.CreatePrompt = False
				.CheckFileExists = False
				.Title = "Enregistrer le fichier Excel d'extraction sous ..."
			End With

			If dial_SaveXls.ShowDialog(Me) = DialogResult.OK Then
				Return dial_SaveXls.FileName
			Else
				' The empty string tells callers that the dialog was cancelled.
				Return String.Empty
			End If

		End Function
		Private Sub ShowDetail()
			Dim eff As Effectif = TryCast(dBind_Effectifs.Current, Effectif)

			If eff IsNot Nothing Then
				' Entries without cattle, or never extracted (DateExtraction still MinValue), open
				' no detail window.
				If eff.NombreBovins = 0 Then
					Exit Sub
				Else
					If eff.DateExtraction = Date.MinValue Then
						Exit Sub
					End If
				End If

				Me.CursorSetHourglass()
				' The cattle are reloaded from the database before the detail form is shown. The
				' hourglass cursor covers this load.
				eff.ForceLoadBovinsFromDatabase()
				Me.CursorSetDefaut()

				' Using disposes the modal detail form once it closes.
				Using effDet As New DetailEffectifCategorie(eff)
					effDet.ShowDialog(InitialFormPosition.Parent, Me)
				End Using
			End If
		End Sub
		Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
			MyBase.BeginExecQueryAction(e)

			' Called at the start of a query, such as the configuration load, to show a search
			' message in the status bar.
			Call StatusSetInfo(FormIcons.Loupe, "Recherche des effectifs ...")
		End Sub

		Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
			MyBase.BeginLoadDataAction(e)

			Call StatusSetInfo(FormIcons.Import, "Chargement des effectifs ...")
		End Sub

		Private Sub _Effectifs_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles _Effectifs.ListChanged
			' Any add, remove or item change refreshes the grid and then the counters.
			dBind_Effectifs.ResetBindings(False)
			Call CompteElements()
		End Sub

		Private Sub dBind_Effectifs_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBind_Effectifs.CurrentChanged
			' The Detail button depends on the current row, so moving the selection re-evaluates
			' it.
			Call CompteElements()
		End Sub
	End Class
End Namespace
