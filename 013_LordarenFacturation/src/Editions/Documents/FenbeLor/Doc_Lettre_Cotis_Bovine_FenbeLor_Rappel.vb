' Fills a Word template for a reminder letter about a bovine contribution, for the years 2013 to
' 2015. The year passed to the constructor picks the template in OnLoadingDocuments and decides in
' OnDocumentBeginWriteData whether Write2013_2015 runs. Write2013_2015 fills form fields from the
' contribution's invoice and from that invoice's edition history. The rank and date of the
' reminder come from the history being previewed or, for a new edition, from the next rank after
' the last recorded one. Title-mode editions are cancelled before any field is written.
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Editions.Documents.FenbeLor
Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_FenbeLor_Rappel
	Inherits LordarenWordDocument(Of Cotisation)

#Region "Propriétés"

	''' <summary>
	''' Any year outside 2013 to 2015 yields the marker text instead of a label, which makes an
	''' unsupported configuration visible.
	''' </summary>
	Public Overrides ReadOnly Property Description() As String
		Get
			Select Case _Annee
				Case 2013, 2014, 2015
					Return "Lettre - Rappel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee)
				Case Else
					Return "!! ERROR !!"
			End Select
		End Get
	End Property

#End Region

#Region "Constructeurs"

	Public Sub New( _
			ByVal nombreExemplaires As Integer, _
			ByVal annee As Annee)

		MyBase.New(nombreExemplaires)

		If annee Is Nothing Then Throw New ArgumentNullException("annee")
		_Annee = annee

	End Sub

#End Region

#Region "Méthodes d'instance"

	Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)

		If e Is Nothing Then Throw New ArgumentNullException("e")

		MyBase.OnLoadingDocuments(e)

		' For other years the template name is left as the base call set it.
		If _Annee = 2013 Then
			e.ModeleFileName = ModeleDirectory & "\Cotisation\2013\COTIS_RALLADOR_Courrier Bovins 2013 RAPPEL.doc"
		ElseIf _Annee = 2014 Then
			e.ModeleFileName = ModeleDirectory & "\Cotisation\2014\COTIS_RALLADOR_Courrier Bovins 2014 RAPPEL.doc"
		ElseIf _Annee = 2015 Then
			e.ModeleFileName = ModeleDirectory & "\Cotisation\2015\COTIS_RALLADOR_Courrier Bovins 2015 RAPPEL.doc"
		End If

	End Sub

	Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

		If e Is Nothing Then Throw New ArgumentNullException("e")

		MyBase.OnDocumentBeginWriteData(e)

		' Title mode is cancelled and marked handled, so no field is filled. For years outside
		' 2013 to 2015, e is left as the base call left it.
		If e.ModeEdition = ModeEditionDocument.Titre Then
			e.Cancel = True
			e.Handled = True
		ElseIf _Annee = 2013 Or _Annee = 2014 Or _Annee = 2015 Then
			Write2013_2015(e)
			e.Handled = True
		End If

	End Sub
	Private Shared Sub Write2013_2015(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

		Dim c As Cotisation = e.DataEntity
		Dim f As Facture = c.Facture
		' With no mailing address, the tiers itself is used as the address, and DirectCast throws
		' InvalidCastException if it does not implement IAdresse.
		Dim adr As IAdresse = If(c.Tiers.AdresseCourrier, DirectCast(c.Tiers, IAdresse))

		Dim tiers As String = f.Tiers.FormattedNumeroTiers

		' Both the rank and the list of earlier sendings are read from this history, so the letter
		' cannot be built without it.
		If f.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException( _
				"Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(f.IdFacture))

		Dim iRang As Byte
		Dim dtEdit As DateTime
		' A preview replays a recorded edition with its own date and rank. Any other mode produces
		' the next reminder, so a last follow-up of rank 1 gives iRang 2, dated now.
		If e.ModeEdition = ModeEditionDocument.Preview Then
			dtEdit = e.EditHistoView.DateHeureEdition
			iRang = e.EditHistoView.Rang
		Else
			dtEdit = Date.Now
			iRang = f.EditionAppelCotisation.DernierSuivi.Rang + 1
		End If

		With e.Document
			.FormFieldSetValue("Annee", f.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang", "{0}".ToFormatInvariant(iRang))
			' Rank 1 takes the suffix "er" and every other rank takes "ème", so iRang 2 prints as
			' 2 followed by "ème".
			If iRang = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			.FormFieldSetValue("Cheptel", tiers)
			.FormFieldSetValue("NomEleveur", adr.Destinataire1)
			.FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", adr.CodePostalCommune)
			.FormFieldSetValue("DtEdition", dtEdit.ToShortDateString)

			.FormFieldSetValue("Annee1", f.Annee.Notation4Chiffres)
			Dim toutesEdit As EditHistoSuiviFactCollection = f.EditionAppelCotisation.Suivis
			Dim textEdit As New Text.StringBuilder
			' Follow-ups are sorted by rank. Rank 0 gives the first sending date, rank 1 adds "
			' suivi d'un rappel le" and its date, and later ranks add " et le" and their date. The
			' loop stops after rank iRang-1, so for iRang 2 the text is "d0 suivi d'un rappel le
			' d1" even if a rank 2 entry exists.
			For Each suivi As IEditHistoSuivi In EditHistoSuiviFactCollection.NewInstance(
						From suiv As EditHistoSuiviFact In toutesEdit
						Order By suiv.Rang Ascending)
				If suivi.Rang = 0 Then
					textEdit.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					textEdit.Append(String.Concat(" suivi d'un rappel le ", suivi.DateHeureEdition.ToShortDateString))
				Else
					textEdit.Append(String.Concat(" et le ", suivi.DateHeureEdition.ToShortDateString))
				End If
				If suivi.Rang = iRang - 1 Then
					Exit For
				End If
			Next
			.FormFieldSetValue("ListeEnvois", textEdit.ToString)

			' Both deadline fields add the rank's payment delay from
			' Cotisation.DonneDelaiPaiementRappel to the edition date.
			.FormFieldSetValue("DtLimite1", dtEdit.AddDays( _
					Cotisation.DonneDelaiPaiementRappel(iRang)).ToShortDateString)
			.FormFieldSetValue("SommeAPayer", f.RestePayer.ToCurrencyString)
			.FormFieldSetValue("DtLimite2", dtEdit.AddDays( _
					Cotisation.DonneDelaiPaiementRappel(iRang)).ToShortDateString)

		End With

	End Sub
	Protected Overrides Sub OnDocumentResetWrittenData( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

		MyBase.OnDocumentResetWrittenData(e)

		' The reset is marked handled after the base reset has run.
		e.Handled = True

	End Sub

#End Region

#Region "Variables privées"

	''' <summary>
	''' Set once by the constructor and never Nothing. It drives the description, the template
	''' choice and the writing.
	''' </summary>
	Private ReadOnly _Annee As Annee

#End Region

End Class
End Namespace
