' A form for reviewing contribution invoices: the user picks a year, an organisme, an espèce and a
' selection mode, then chooses a contribution type from a list built from those inputs. The year,
' organisme and espèce change handlers all call LoadTypeCotisation, which refills the type list
' and then calls MajAffiche to set the button states. LoadFactures serves both the bilan button
' and the Excel export: it turns the selection mode into filter arguments and drops repeated
' invoice ids. The injected invoice worker is stored only so it can be passed to the detail
' window.
Imports Lordaren.Facturation.Process.Export
Imports GallaTor.Winforms.Core

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Public NotInheritable Class CotisationBilan
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	Private ReadOnly _FactureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker

	''' <summary>
	''' A null worker raises ArgumentNullException. The LoadTypeCotisation call here runs before
	''' For_Load fills cmbEspece, so unless that combo already has a selection, the type list ends
	''' up cleared.
	''' </summary>
	Public Sub New(ByVal factureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker)

		' Cet appel est requis par le concepteur.
		InitializeComponent()

		If factureUIWorker Is Nothing Then
			Throw New ArgumentNullException("factureUIWorker")
		Else
			_FactureUIWorker = factureUIWorker
		End If

		LoadTypeCotisation()
	End Sub

	Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		ctlAnnee.FillAnnees(2004)

		Dim AddCB As New GallaTor.UI.Specialized.StringComboItemCollection
		' Valeur ref = Sélection de toutes les factures
		AddCB.Add("TOUT", "Toutes les cotisations générées")
		' Valeur ref = Sélection de toutes les factures (mode Actif)
		AddCB.Add("ACTIF", "Toutes les cotisations actives")
		' Valeur ref = Sélection de toutes les factures payés
		AddCB.Add("PAYE", "Toutes les cotisations payées")
		' Valeur ref = Sélection de toutes les factures impayés
		AddCB.Add("IMPAYE", "Toutes les cotisations impayées")
		' Valeur ref = Sélection de toutes les factures annulés
		AddCB.Add("ANNULE", "Toutes les cotisations annulées")

		' These keys are the exact strings matched by the Select Case in LoadFactures. A key added
		' here without a matching Case falls to Case Else and yields an empty collection.
		cmbTypeSelection.Initialize(AddCB, "ACTIF")

		' Each combo item wraps a RefFacturationDivers. LoadTypeCotisation reads it back through
		' SelectedModel and uses its ValRef to load types.
		Dim Dic As Objets.DictionarySpecialized.CotisationEspeceDictionary = Objets.DictionarySpecialized.CotisationEspeceDictionary.NewInstance
		Dim EspeceCB As New GallaTor.UI.Specialized.RefDiversComboItemCollection
		For Each Obj As Facturation.Objets.RefFacturationDivers In Objets.RefFacturationDiversCollection.NewInstance(Dic.Values)
			EspeceCB.Add(Obj)
		Next
		cmbEspece.Initialize(EspeceCB)

	End Sub

	Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
		LoadTypeCotisation()
	End Sub

	''' <summary>
	''' Print and preview are always disabled here. The bilan button is enabled only while a
	''' TypeCotisation is selected. The Excel button is not touched and checks the selection itself.
	''' </summary>
	Private Sub MajAffiche()
		Btn_Print.Enabled = False
		Btn_Apercu.Enabled = False
		Dim Cot As Facturation.Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)
		btnBilan.Enabled = Cot IsNot Nothing
	End Sub

	Private Sub LoadTypeCotisation()
		' All three inputs are required. If any one is missing, control falls through to Clear.
		' For example, with a year and an espèce but no organisme, the list is emptied and bilan
		' is disabled.
		If ctlAnnee.Annee IsNot Nothing AndAlso ctlOrganisme.Organisme IsNot Nothing Then
			Dim Espece As Facturation.Objets.RefFacturationDivers = TryCast(cmbEspece.SelectedModel, Facturation.Objets.RefFacturationDivers)
			If Espece IsNot Nothing Then
				Dim ColCBIC As New GallaTor.UI.Specialized.IntegerComboItemCollection
				For Each TypeCOt As Facturation.Objets.TypeCotisation In Facturation.Objets.TypeCotisationCollection.Load(Espece.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
					ColCBIC.Add(TypeCOt.IdTypeCotisation, TypeCOt.Libelle, TypeCOt)
				Next
				' Count is used as a Boolean, so zero loaded types counts as False and leads to
				' the same clearing path as missing inputs.
				If ColCBIC IsNot Nothing AndAlso ColCBIC.Count Then
					cmbTypeCotisation.Initialize(ColCBIC)
					cmbTypeCotisation.SelectFirstItem()
					MajAffiche()
					Return
				End If
			End If
		End If
		cmbTypeCotisation.Clear()
		MajAffiche()
	End Sub

	Private Function LoadFactures() As Facturation.Objets.FactureCollection
		Dim CotisationSignalement As Facturation.Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)
		If CotisationSignalement Is Nothing Then
			Return Nothing
		End If

		Dim ColFact As Facturation.Objets.FactureCollection
		' The five modes differ only in the third and sixth TriState arguments. The third is
		' IsNull for TOUT, IsTrue for ANNULE and IsFalse otherwise. The sixth is IsTrue for PAYE,
		' IsFalse for IMPAYE and IsNull otherwise.
		Select Case cmbTypeSelection.SelectedValue.ToString
			Case "TOUT"
				ColFact = Facturation.Objets.FactureCollection.LoadCotisations(CotisationSignalement, Nothing, TriState.IsNull, TriState.IsTrue, TriState.IsNull, TriState.IsNull, True, True, True, True, AddressOf HandleBaseFormEvents)
			Case "ACTIF"
				ColFact = Facturation.Objets.FactureCollection.LoadCotisations(CotisationSignalement, Nothing, TriState.IsFalse, TriState.IsTrue, TriState.IsNull, TriState.IsNull, True, True, True, True, AddressOf HandleBaseFormEvents)
			Case "PAYE"
				ColFact = Facturation.Objets.FactureCollection.LoadCotisations(CotisationSignalement, Nothing, TriState.IsFalse, TriState.IsTrue, TriState.IsNull, TriState.IsTrue, True, True, True, True, AddressOf HandleBaseFormEvents)
			Case "IMPAYE"
				ColFact = Facturation.Objets.FactureCollection.LoadCotisations(CotisationSignalement, Nothing, TriState.IsFalse, TriState.IsTrue, TriState.IsNull, TriState.IsFalse, True, True, True, True, AddressOf HandleBaseFormEvents)
			Case "ANNULE"
				ColFact = Facturation.Objets.FactureCollection.LoadCotisations(CotisationSignalement, Nothing, TriState.IsTrue, TriState.IsTrue, TriState.IsNull, TriState.IsNull, True, True, True, True, AddressOf HandleBaseFormEvents)
			Case Else
				ColFact = Facturation.Objets.FactureCollection.NewInstance
		End Select
		' Keeps only the first invoice seen for each IdFacture and preserves the loaded order. For
		' example, ids 5, 7, 5 give a result of 5, 7.
		Dim ListIdFacture As New HashSet(Of Integer)
		Dim ColFluxFiltre As Facturation.Objets.FactureCollection = Facturation.Objets.FactureCollection.NewInstance
		For Each Fact As Facturation.Objets.Facture In ColFact
			If Not ListIdFacture.Contains(Fact.IdFacture) Then
				ColFluxFiltre.Add(Fact)
				ListIdFacture.Add(Fact.IdFacture)
			End If
		Next
		Return ColFluxFiltre
	End Function

	Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
		Me.Close()
	End Sub
	Private Sub PrintButtons_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Print.Click, Btn_Apercu.Click

	End Sub
	''' <summary>
	''' LoadFactures returns Nothing only when no type is selected. The Using block disposes the
	''' dialog once it closes.
	''' </summary>
	Private Sub btnBilan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBilan.Click
		Dim ColFact As Facturation.Objets.FactureCollection = LoadFactures()
		If ColFact IsNot Nothing Then
			Using NewForm As New Facturation.Winforms.Krypton.Forms.Compta.DetailLot(ColFact, True, _FactureUIWorker)
				NewForm.ShowDialog(InitialFormPosition.CenterParent, Me)
			End Using
		End If
	End Sub
	Private Sub btnExportExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportExcel.Click
		Dim Cotisation As Facturation.Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Facturation.Objets.TypeCotisation)
		If Cotisation IsNot Nothing Then
			StatusSetInfo(GallaTor.UI.Core.FormIcons.Disquette, "Choix du nom de fichier Excel ...")
			With ctlSaveXls
				' With organisme code "ABC", campaign notation "2010" and label "Base", the
				' suggested name is "ABC 2010 - Base.xlsx".
				.FileName = Cotisation.CodeOrganisme & " " & Cotisation.Campagne.Notation4Chiffres & " - " & Cotisation.Libelle & ".xlsx"
				.Title = "Choix de chemin de stockage du fichier Excel"
				.DefaultExt = "xlsx"
				.Filter = "Fichier Excel (*.xlsx)|*.xlsx"
				.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
				If .ShowDialog() = Windows.Forms.DialogResult.OK Then
					Dim NomFichierExcel As String = .FileName
					StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des cotisations ...")
					Dim ColFact As Objets.FactureCollection = LoadFactures()
					If ColFact Is Nothing Then Exit Sub
					Dim Export As New CotisationListeVersXls(NomFichierExcel, ColFact)
					' Connecting the export to the form's events lets its progress reach the
					' status handlers. The Finally block disconnects it and resets the status and
					' cursor even if CreateFile throws. In that case the exception also skips the
					' completion message.
					ConnectBaseFormEvents(Export)
					Try
						Export.CreateFile()
					Finally
						DisconnectBaseFormEvents(Export)
						ResetAllStatusInfo()
						CursorSetDefaut()
					End Try
					GallaTor.UI.Core.UserMessage.MessageInformation("Export vers Excel terminé !", "L'export des factures vers le fichier '{0}' est terminé.", NomFichierExcel)
				End If
			End With
			' Also runs when the save dialog is cancelled, so the "Choix du nom" status text does
			' not stay on screen.
			ResetAllStatusInfo()
			CursorSetDefaut()
		End If
	End Sub

	''' <summary>
	''' Changing the organisme rebuilds the type list, which may change or clear the current
	''' selection.
	''' </summary>
	Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrganisme.OrganismeChanged
		LoadTypeCotisation()
	End Sub

	Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEspece.ValueChanged
		LoadTypeCotisation()
	End Sub

	''' <summary>
	''' Only the button states depend on the type selection, so the list itself is not reloaded.
	''' </summary>
	Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeCotisation.ValueChanged
		MajAffiche()
	End Sub


#Region "Traitement des informations en cours"

	''' <summary>
	''' Calls the base behaviour first, then replaces the status text with a search message while a
	''' query runs.
	''' </summary>
	Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
		MyBase.BeginExecQueryAction(e)
		StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations extraites ...")
	End Sub

	''' <summary>
	''' Calls the base behaviour first, then shows a loading message while data is read.
	''' </summary>
	Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
		MyBase.BeginLoadDataAction(e)
		StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des données ...")
	End Sub

#End Region

End Class
End Namespace
