' Fills a Word reminder letter for an unpaid flat-rate Cotisation, using a template chosen by the
' year passed to the constructor. The framework first calls OnLoadingDocuments, which sets the
' template path for 2007 to 2010. It then calls OnDocumentBeginWriteData, which skips Verification
' mode and otherwise hands the event to the matching WriteYYYY method. Each writer derives an
' edition date and a reminder rank, either from the history entry being re-edited or from today
' and the invoice's last follow-up, and then fills the template's form fields. For any other year
' this class sets neither a template nor Handled, so the outcome is left to the base class.
Imports System.Text
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Common
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.Documents.DalteRio

	Friend NotInheritable Class Doc_Lettre_Cotis_Forfait_Rappel
		Inherits LordarenWordDocument(Of Cotisation)

		#Region " Champs "

		''' <summary>
		''' Year that selects both the template file and the writer; it is set once in the
		''' constructor and cannot be null after it.
		''' </summary>
		Private ReadOnly _Annee As Annee

		#End Region

		#Region " Constructeur "

		''' <summary>
		''' nombreExemplaires goes straight to the base class; a null annee is rejected here so that
		''' the year comparisons and Description can read _Annee without further checks.
		''' </summary>
		Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
			MyBase.New(nombreExemplaires)

			If annee Is Nothing Then Throw New ArgumentNullException("annee")
			_Annee = annee
		End Sub

		#End Region

		#Region " Propriétés "

		''' <summary>
		''' Label built from the four-digit year notation, so a 2009 year gives a description ending
		''' in "Année 2009".
		''' </summary>
		Public Overrides ReadOnly Property Description() As String
			Get
				Return "Lettre - Rappel Cotisation Forfaitaire - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
			End Get
		End Property

		#End Region

		#Region " Impression "

		''' <summary>
		''' Runs the base handling first, then replaces the template file name with the reminder
		''' model for the year under ModeleDirectory; the 2009 and 2010 files use a different naming
		''' pattern from the 2007 and 2008 files.
		''' </summary>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
			If e Is Nothing Then Throw New ArgumentNullException("e")
			MyBase.OnLoadingDocuments(e)

			' Only these four years are matched; for any other year ModeleFileName stays as the
			' base class left it.
			If _Annee = 2007 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2007\COTIS_FORFAIT_Courrier 2007 Rappel.doc"
			ElseIf _Annee = 2008 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2008\COTIS_FORFAIT_Courrier 2008 Rappel.doc"
			ElseIf _Annee = 2009 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_GDS_FORFAIT_Courrier 2009 Rappel.doc"
			ElseIf _Annee = 2010 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2010\COTIS_GDS_FORFAIT_Courrier 2010 Rappel.doc"
			End If
		End Sub

		''' <summary>
		''' The base handling runs first so its state is in place before this class decides whether
		''' to write anything.
		''' </summary>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			If e Is Nothing Then Throw New ArgumentNullException("e")
			MyBase.OnDocumentBeginWriteData(e)

			' In Verification mode nothing is written: the event is both cancelled and marked
			' handled, and the year dispatch below is never reached.
			If e.ModeEdition = ModeEditionDocument.Verification Then
				e.Cancel = True
				e.Handled = True
				Exit Sub
			End If

			' Handled is set only after a writer returns, so an exception from a writer, such as a
			' missing edition history, leaves the event unhandled.
			If _Annee = 2007 Then
				Write2007(e)
				e.Handled = True
			ElseIf _Annee = 2008 Then
				Write2008(e)
				e.Handled = True
			ElseIf _Annee = 2009 Then
				Write2009(e)
				e.Handled = True
			ElseIf _Annee = 2010 Then
				Write2010(e)
				e.Handled = True
			End If
		End Sub

		''' <summary>
		''' 2007 layout: letter header, reminder rank, list of prior mailings, remaining amount and
		''' herd size, then a second block that repeats the identifiers, rank, year and amount.
		''' </summary>
		Private Shared Sub Write2007(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim cotis As Cotisation = e.DataEntity
			Dim fact As Facture = cotis.Facture

			Dim numCheptel As String = fact.Tiers.FormattedNumeroTiers
			' The invoice number is NumeroOrdre in fixed-width form (width 4), followed by "-GDS"
			' and then the invoice's CodeAnnee.
			Dim numFact As String = fact.NumeroOrdre.ToNumberFixedString(4) & "-GDS" & fact.CodeAnnee

			' The letter needs the invoice's edition history both for the rank and for the list of
			' earlier mailings, so a missing history is raised as an error instead of producing
			' blank fields.
			If fact.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			Dim dtEdition As Date
			Dim rangEdition As Byte

			' A re-edition reproduces an earlier letter, so it reuses that entry's date and rank.
			' A new letter is dated now and takes the rank after the last recorded follow-up: a
			' last rank of 1 gives rank 2.
			If e.ModeEdition = ModeEditionDocument.ReEdition Then
				dtEdition = e.EditHistoView.DateHeureEdition
				rangEdition = e.EditHistoView.Rang
			Else
				dtEdition = Date.Now
				rangEdition = fact.EditionAppelCotisation.DernierSuivi.Rang + 1
			End If

			Dim wordDoc As WordDocument = e.Document
			wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)
			wordDoc.FormFieldSetValue("NumCheptel1", numCheptel)

			' The sector field is written as an empty string when SecteurCL is null or empty, so
			' the template field never keeps its default text.
			If Not String.IsNullOrEmpty(fact.SecteurCL) Then
				wordDoc.FormFieldSetValue("Secteur", "Sect. : " & fact.SecteurCL)
			Else
				wordDoc.FormFieldSetValue("Secteur", "")
			End If

			wordDoc.FormFieldSetValue("NumFact", numFact)
			wordDoc.FormFieldSetValue("NomEleveur", fact.Destinataire1)
			wordDoc.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
			wordDoc.FormFieldSetValue("CPVille", fact.CodePostalCommune)
			wordDoc.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
			wordDoc.FormFieldSetValue("Rang1", rangEdition.ToNumberString)
			' French ordinal suffix for the rank: rank 1 prints as "1er" and rank 2 as "2ème".
			If rangEdition = 1 Then
				wordDoc.FormFieldSetValue("Indice", "er")
			Else
				wordDoc.FormFieldSetValue("Indice", "ème")
			End If
			' The payment deadline is 21 days after the edition date, so a re-edition keeps the
			' deadline of the original letter.
			wordDoc.FormFieldSetValue("DtLimite", dtEdition.AddDays(21).ToShortDateString)

			' The follow-ups are re-sorted by rank because the loop relies on that order both to
			' build the sentence and to stop at the right entry.
			Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
			suivis = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
			Dim detailsEnvois As New StringBuilder
			' Rank 0 is the first call and is written as a bare date, rank 1 appends " suivi d'un
			' rappel le" plus its date, and higher ranks append " et le" plus their date. With
			' ranks 0, 1 and 2 and rangEdition 3, the text reads "d0 suivi d'un rappel le d1 et le
			' d2".
			For Each suivi As IEditHistoSuivi In suivis
				If suivi.Rang = 0 Then
					detailsEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					detailsEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					detailsEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If

				' The loop stops at the mailing just before the one being printed, so a re-edition
				' of rank 2 lists only ranks 0 and 1 even when later follow-ups exist.
				If suivi.Rang = rangEdition - 1 Then Exit For
			Next
			wordDoc.FormFieldSetValue("ListeEnvois", detailsEnvois.ToString)

			wordDoc.FormFieldSetValue("Montant", fact.RestePayer.ToCurrencyString(2))
			wordDoc.FormFieldSetValue("NbBovins", cotis.NombreBovins.ToNumberString(0))

			' These fields belong to the template's second block and repeat values already written
			' above, so both parts carry the same identifiers and amount.
			wordDoc.FormFieldSetValue("NumCheptel", numCheptel)
			wordDoc.FormFieldSetValue("NumCheptel2", numCheptel)
			wordDoc.FormFieldSetValue("NomEleveur2", fact.Destinataire1)
			wordDoc.FormFieldSetValue("NumFact2", numFact)
			wordDoc.FormFieldSetValue("Rang2", rangEdition.ToNumberString)
			wordDoc.FormFieldSetValue("Annee2", fact.Annee.Notation4Chiffres)
			wordDoc.FormFieldSetValue("Montant2", fact.RestePayer.ToCurrencyString(2))
		End Sub

		''' <summary>
		''' 2008 layout: the same fields as 2007, plus a line detailing the parts of the flat
		''' contribution.
		''' </summary>
		Private Shared Sub Write2008(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim cotis As Cotisation = e.DataEntity
			Dim fact As Facture = cotis.Facture

			Dim numCheptel As String = fact.Tiers.FormattedNumeroTiers
			Dim numFact As String = fact.NumeroOrdre.ToNumberFixedString(4) & "-GDS" & fact.CodeAnnee

			If fact.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			Dim dtEdition As Date
			Dim rangEdition As Byte

			If e.ModeEdition = ModeEditionDocument.ReEdition Then
				dtEdition = e.EditHistoView.DateHeureEdition
				rangEdition = e.EditHistoView.Rang
			Else
				dtEdition = Date.Now
				rangEdition = fact.EditionAppelCotisation.DernierSuivi.Rang + 1
			End If

			Dim wordDoc As WordDocument = e.Document
			wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)
			wordDoc.FormFieldSetValue("NumCheptel1", numCheptel)

			If Not String.IsNullOrEmpty(fact.SecteurCL) Then
				wordDoc.FormFieldSetValue("Secteur", "Sect. : " & fact.SecteurCL)
			Else
				wordDoc.FormFieldSetValue("Secteur", "")
			End If

			wordDoc.FormFieldSetValue("NumFact", numFact)
			wordDoc.FormFieldSetValue("NomEleveur", fact.Destinataire1)
			wordDoc.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
			wordDoc.FormFieldSetValue("CPVille", fact.CodePostalCommune)
			wordDoc.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
			wordDoc.FormFieldSetValue("Rang1", rangEdition.ToNumberString)
			If rangEdition = 1 Then
				wordDoc.FormFieldSetValue("Indice", "er")
			Else
				wordDoc.FormFieldSetValue("Indice", "ème")
			End If
			wordDoc.FormFieldSetValue("DtLimite", dtEdition.AddDays(21).ToShortDateString)

			Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
			suivis = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
			Dim detailsEnvois As New StringBuilder
			For Each suivi As IEditHistoSuivi In suivis
				If suivi.Rang = 0 Then
					detailsEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					detailsEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					detailsEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If

				If suivi.Rang = rangEdition - 1 Then Exit For
			Next
			wordDoc.FormFieldSetValue("ListeEnvois", detailsEnvois.ToString)

			Dim cotisForfait As Decimal = 16.2D
			' The base text always lists the IPG and GDS parts. The FDSEA and solidarity-fund
			' labels are appended according to the two flags: both true appends both labels, one
			' true appends only its own label, and neither appends nothing.
			Dim detailsCotisForfait As String = "- Cotisation IPG : 13,00 €  -  GDS : 3,20 €  "
			If (Not cotis.AvecPartCaisseSolidarite) And cotis.AvecPartFdsea Then
				cotisForfait += 0.5D
				detailsCotisForfait += "-  F.D.S.E.A. : 0,50 €"
			ElseIf cotis.AvecPartCaisseSolidarite And (Not cotis.AvecPartFdsea) Then
				cotisForfait += 1.35D
				detailsCotisForfait += "-  Caisse solidarité sanitaire : 1,35 €"
			ElseIf cotis.AvecPartCaisseSolidarite And cotis.AvecPartFdsea Then
				cotisForfait += 1.85D
				detailsCotisForfait += "-  F.D.S.E.A. : 0,50 €  -  Caisse solidarité sanitaire : 1,35 €"
			End If
			wordDoc.FormFieldSetValue("DetailCotisForfait", detailsCotisForfait & " ")

			wordDoc.FormFieldSetValue("Montant", fact.RestePayer.ToCurrencyString(2))
			wordDoc.FormFieldSetValue("NbBovins", cotis.NombreBovins.ToNumberString(0))

			wordDoc.FormFieldSetValue("NumCheptel", numCheptel)
			wordDoc.FormFieldSetValue("NumCheptel2", numCheptel)
			wordDoc.FormFieldSetValue("NomEleveur2", fact.Destinataire1)
			wordDoc.FormFieldSetValue("NumFact2", numFact)
			wordDoc.FormFieldSetValue("Rang2", rangEdition.ToNumberString)
			wordDoc.FormFieldSetValue("Annee2", fact.Annee.Notation4Chiffres)
			wordDoc.FormFieldSetValue("Montant2", fact.RestePayer.ToCurrencyString(2))
		End Sub

		''' <summary>
		''' 2009 layout: it has no invoice number, herd size or repeated second block; it adds
		''' Categorie and writes the cheptel number into both Cheptel1 and Cheptel2.
		''' </summary>
		Private Shared Sub Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim cotis As Cotisation = e.DataEntity
			Dim fact As Facture = cotis.Facture

			Dim numCheptel As String = fact.Tiers.FormattedNumeroTiers

			If fact.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			Dim dtEdition As Date
			Dim rangEdition As Byte

			If e.ModeEdition = ModeEditionDocument.ReEdition Then
				dtEdition = e.EditHistoView.DateHeureEdition
				rangEdition = e.EditHistoView.Rang
			Else
				dtEdition = Date.Now
				rangEdition = fact.EditionAppelCotisation.DernierSuivi.Rang + 1
			End If

			Dim wordDoc As WordDocument = e.Document
			wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)

			wordDoc.FormFieldSetValue("Cheptel2", numCheptel)
			wordDoc.FormFieldSetValue("Categorie", cotis.Categorie)

			wordDoc.FormFieldSetValue("Cheptel1", numCheptel)
			wordDoc.FormFieldSetValue("NomEleveur", fact.Destinataire1)
			wordDoc.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
			wordDoc.FormFieldSetValue("CPVille", fact.CodePostalCommune)
			wordDoc.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
			' The rank is written with invariant formatting here, instead of the ToNumberString
			' used for 2007 and 2008.
			wordDoc.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(rangEdition))
			If rangEdition = 1 Then
				wordDoc.FormFieldSetValue("Indice", "er")
			Else
				wordDoc.FormFieldSetValue("Indice", "ème")
			End If

			Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
			suivis = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
			Dim detailsEnvois As New StringBuilder
			For Each suivi As IEditHistoSuivi In suivis
				If suivi.Rang = 0 Then
					detailsEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					detailsEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					detailsEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If

				If suivi.Rang = rangEdition - 1 Then Exit For
			Next
			wordDoc.FormFieldSetValue("ListeEnvois", detailsEnvois.ToString)

			wordDoc.FormFieldSetValue("Montant", fact.RestePayer.ToCurrencyString(2))
			wordDoc.FormFieldSetValue("DtLimite", dtEdition.AddDays(21).ToShortDateString)
		End Sub

		''' <summary>
		''' 2010 layout: the same as 2009 without the Categorie field, so only the invoice is read
		''' from the Cotisation.
		''' </summary>
		Private Shared Sub Write2010(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim fact As Facture = e.DataEntity.Facture

			Dim numCheptel As String = fact.Tiers.FormattedNumeroTiers

			If fact.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			Dim dtEdition As Date
			Dim rangEdition As Byte

			If e.ModeEdition = ModeEditionDocument.ReEdition Then
				dtEdition = e.EditHistoView.DateHeureEdition
				rangEdition = e.EditHistoView.Rang
			Else
				dtEdition = Date.Now
				rangEdition = fact.EditionAppelCotisation.DernierSuivi.Rang + 1
			End If

			Dim wordDoc As WordDocument = e.Document
			wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)

			wordDoc.FormFieldSetValue("Cheptel2", numCheptel)

			wordDoc.FormFieldSetValue("Cheptel1", numCheptel)
			wordDoc.FormFieldSetValue("NomEleveur", fact.Destinataire1)
			wordDoc.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
			wordDoc.FormFieldSetValue("CPVille", fact.CodePostalCommune)
			wordDoc.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
			wordDoc.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(rangEdition))
			If rangEdition = 1 Then
				wordDoc.FormFieldSetValue("Indice", "er")
			Else
				wordDoc.FormFieldSetValue("Indice", "ème")
			End If

			Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
			suivis = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
			Dim detailsEnvois As New StringBuilder
			For Each suivi As IEditHistoSuivi In suivis
				If suivi.Rang = 0 Then
					detailsEnvois.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					detailsEnvois.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					detailsEnvois.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If

				If suivi.Rang = rangEdition - 1 Then Exit For
			Next
			wordDoc.FormFieldSetValue("ListeEnvois", detailsEnvois.ToString)

			wordDoc.FormFieldSetValue("Montant", fact.RestePayer.ToCurrencyString(2))
			wordDoc.FormFieldSetValue("DtLimite", dtEdition.AddDays(21).ToShortDateString)
		End Sub

		''' <summary>
		''' The reset is marked handled after the base call, and this class does no reset work of
		''' its own.
		''' </summary>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			e.Handled = True
		End Sub

		#End Region

	End Class

End Namespace
