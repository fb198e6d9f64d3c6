' Builds the yearly flat-rate contribution letter as a Word document from a Cotisation and its
' invoice, for the years 2007 to 2010. The Annee passed to the constructor drives both stages:
' OnLoadingDocuments picks that year's template file, then OnDocumentBeginWriteData dispatches to
' the matching WriteNNNN method, which fills the template's form fields or bookmarks. Archive mode
' cancels writing entirely. For any other year no template is assigned here and the event is not
' marked handled. Resetting written data is always marked handled once the base has run.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions

Namespace Editions.Documents.DalteRio
	Friend NotInheritable Class Doc_Lettre_Cotis_Forfait
		Inherits LordarenWordDocument(Of Facturation.Objets.Cotisation)

		' Champs
		ReadOnly _Annee As Annee

		' Constructeurs
		Public Sub New(nombreExemplaires As Integer, annee As Annee)
			MyBase.New(nombreExemplaires)

			' The year is required because Description and both overrides read _Annee without
			' further checks.
			If annee Is Nothing Then
				Throw New ArgumentNullException("annee")
			End If
			_Annee = annee
		End Sub
		' Propriétés
		Public Overrides ReadOnly Property Description As String
			Get
				' The description carries the four-digit year, so a 2009 instance reads "Lettre -
				' Appel Cotisation Forfaitaire - Année 2009".
				Return "Lettre - Appel Cotisation Forfaitaire - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
			End Get
		End Property
		' Méthodes
		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If
			' The base runs first, so the year-specific template assigned below takes precedence
			' over anything it set.
			MyBase.OnLoadingDocuments(e)

			' Sélection du modèle
			If _Annee = 2007 Then
				' Each template path must match the fields written by the same year's WriteNNNN
				' method. The 2009 and 2010 files follow a different naming pattern from 2007 and
				' 2008.
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2007\COTIS_FORFAIT_Courrier 2007.doc"
			ElseIf _Annee = 2008 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2008\COTIS_FORFAIT_Courrier 2008.doc"
			ElseIf _Annee = 2009 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2009\COTIS_GDS_FORFAIT_Courrier 2009.doc"
			ElseIf _Annee = 2010 Then
				e.ModeleFileName = ModeleDirectory & "\Cotisation\2010\COTIS_GDS_FORFAIT_Courrier 2010.doc"
			End If
		End Sub
		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If
			MyBase.OnDocumentBeginWriteData(e)

			' Traitement des données
			If e.ModeEdition = ModeEditionDocument.Archive Then
				' Archive mode writes nothing: the operation is cancelled and marked handled
				' whatever the year.
				e.Cancel = True
				e.Handled = True

			ElseIf _Annee = 2007 Then
				' Handled is set only for the four recognised years. Adding a year means extending
				' both this chain and the template chain in OnLoadingDocuments.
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
		''' Fills form fields. The invoice number is the order number at fixed width 4 followed by
		''' "-GDS" and the invoice's year code, and it is written to two fields.
		''' </summary>
		Private Shared Sub Write2007(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			Dim CotisForfait = e.DataEntity
			Dim Facture = CotisForfait.Facture
			Dim NumChptl = Facture.Tiers.FormattedNumeroTiers
			Dim NumFact = Facture.NumeroOrdre.ToNumberFixedString(4) & "-GDS" & Facture.CodeAnnee
			Dim Doc As WordDocument = e.Document

			If e.ModeEdition = ModeEditionDocument.Edition Then
				' Edition mode shows the date recorded in the edit history; every other mode shows
				' today's date.
				Doc.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
			Else
				Doc.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
			End If
			Doc.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)
			Doc.FormFieldSetValue("Annee2", Facture.Annee.Notation4Chiffres)
			Doc.FormFieldSetValue("DtEditLivre", CotisForfait.DateEditionLivreBovin.ToShortDateString)
			Doc.FormFieldSetValue("NumCheptel1", NumChptl)
			Doc.FormFieldSetValue("NumFact", NumFact)
			' The sector field is explicitly blanked when the invoice has no sector, rather than
			' left untouched.
			If Not String.IsNullOrEmpty(Facture.SecteurCL) Then
				Doc.FormFieldSetValue("Secteur", "Sect. : " & Facture.SecteurCL)
			Else
				Doc.FormFieldSetValue("Secteur", "")
			End If
			Doc.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			Doc.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			Doc.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			' The TTC net amount, with two decimals, is written to both Montant and Montant2.
			Doc.FormFieldSetValue("Montant", Facture.Net.Ttc.ToCurrencyString(2))
			Doc.FormFieldSetValue("DtLimite", Facture.DateLimitePaiement.ToShortDateString)
			Doc.FormFieldSetValue("NumCheptel", NumChptl)
			Doc.FormFieldSetValue("NumCheptel2", NumChptl)
			Doc.FormFieldSetValue("NomEleveur2", Facture.Destinataire1)
			Doc.FormFieldSetValue("NumFact2", NumFact)
			Doc.FormFieldSetValue("Montant2", Facture.Net.Ttc.ToCurrencyString(2))
		End Sub
		''' <summary>
		''' Unlike the other years, only MontantCotVariable is a form field; everything else is
		''' written to bookmarks.
		''' </summary>
		Private Shared Sub Write2008(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			Dim CotisForfait = e.DataEntity
			Dim Facture = CotisForfait.Facture
			Dim NumChptl = Facture.Tiers.FormattedNumeroTiers
			Dim NumFact = "{0}-GDS{1}".ToFormatInvariant(Facture.NumeroOrdre.ToNumberFixedString(4), Facture.CodeAnnee)
			Dim strCotisVariable As String = String.Empty
			Dim Doc As WordDocument = e.Document

			' The non-short-circuit And evaluates both flags. Neither part gives an empty text; a
			' single part gives one line; both give the FDSEA line, a newline, then the solidarity
			' line. The amounts are fixed text, not taken from the data.
			If Not CotisForfait.AvecPartCaisseSolidarite And CotisForfait.AvecPartFdsea Then
				strCotisVariable = ("- Cotisation F.D.S.E.A.               : " & vbTab & "0,50 €").ToFormatInvariant
			ElseIf CotisForfait.AvecPartCaisseSolidarite And Not CotisForfait.AvecPartFdsea Then
				strCotisVariable = ("- Caisse solidarité sanitaire        : " & vbTab & "1,35 € (voir document joint)").ToFormatInvariant
			ElseIf CotisForfait.AvecPartCaisseSolidarite And CotisForfait.AvecPartFdsea Then
				strCotisVariable = ("- Cotisation F.D.S.E.A.               : " & vbTab & "0,50 €").ToFormatInvariant
				strCotisVariable &= Environment.NewLine & ("- Caisse solidarité sanitaire        : " & vbTab & "1,35 € (voir document joint)").ToFormatInvariant
			End If
			' The trailing space keeps the value non-empty even when neither part applies.
			Doc.FormFieldSetValue("MontantCotVariable", strCotisVariable & " ")

			If e.ModeEdition = ModeEditionDocument.Edition Then
				Doc.BookmarkSetTexte("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
			Else
				Doc.BookmarkSetTexte("DtEdition", Date.Now.ToShortDateString)
			End If
			Doc.BookmarkSetTexte("Annee", Facture.Annee.Notation4Chiffres)
			Doc.BookmarkSetTexte("Annee1", Facture.Annee.Notation4Chiffres)
			Doc.BookmarkSetTexte("Annee2", Facture.Annee.Notation4Chiffres)
			Doc.BookmarkSetTexte("NumCheptel1", NumChptl)
			Doc.BookmarkSetTexte("NumFact", NumFact)
			Doc.BookmarkSetTexte("NomEleveur", Facture.Destinataire1)
			Doc.BookmarkSetTexte("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			Doc.BookmarkSetTexte("CPVille", Facture.CodePostalCommune)
			Doc.BookmarkSetTexte("Montant", Facture.Net.Ttc.ToCurrencyString(2))
			Doc.BookmarkSetTexte("DtLimite", Facture.DateLimitePaiement.ToShortDateString)
			Doc.BookmarkSetTexte("NumCheptel", NumChptl)
			Doc.BookmarkSetTexte("NumCheptel2", NumChptl)
			Doc.BookmarkSetTexte("NomEleveur2", Facture.Destinataire1)
			Doc.BookmarkSetTexte("NumFact2", NumFact)
			Doc.BookmarkSetTexte("Montant2", Facture.Net.Ttc.ToCurrencyString(2))
		End Sub
		Private Shared Sub Write2009(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			Dim CotisForfait = e.DataEntity
			Dim Facture = CotisForfait.Facture
			Dim NumChptl = Facture.Tiers.FormattedNumeroTiers
			Dim intNbPages As Integer = 1

			' Adds one page for the cover and letter, on top of the initial page.
			intNbPages += 1 ' La couv + Coup lettre

			' Adds half the livestock-book pages, rounded up. For example, 5 pages gives
			' truncate(2.5)+1 = 3, so the total is 5; 4 pages gives 2, so the total is 4; 0 pages
			' leaves the total at 2.
			If (CotisForfait.NombrePagesLivreBovins Mod 2) > 0 Then
				intNbPages += CInt(Math.Truncate(CotisForfait.NombrePagesLivreBovins / 2) + 1)
			Else
				intNbPages += CInt(Math.Truncate(CotisForfait.NombrePagesLivreBovins / 2))
			End If

			Dim Doc As WordDocument = e.Document

			Doc.FormFieldSetValue("Cheptel1", NumChptl)
			Doc.FormFieldSetValue("Categorie", CotisForfait.Categorie)
			Doc.FormFieldSetValue("Cheptel2", NumChptl)
			' The field shows the total with a prefix, for example "P: 5".
			Doc.FormFieldSetValue("NbPages", "P: {0}".ToFormatInvariant(intNbPages))
			Doc.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			Doc.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			Doc.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			If e.ModeEdition = ModeEditionDocument.Edition Then
				Doc.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
			Else
				Doc.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
			End If
		End Sub
		''' <summary>
		''' Writes only identification, address, date and herd size; no amount or invoice number
		''' appears in the 2010 template fields.
		''' </summary>
		Private Shared Sub Write2010(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			Dim CotisForfait = e.DataEntity
			Dim Facture = CotisForfait.Facture
			Dim NumChptl = Facture.Tiers.FormattedNumeroTiers

			Dim Doc As WordDocument = e.Document
			Doc.FormFieldSetValue("Cheptel1", NumChptl)
			Doc.FormFieldSetValue("Cheptel2", NumChptl)
			Doc.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			Doc.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			Doc.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			If e.ModeEdition = ModeEditionDocument.Edition Then
				Doc.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
			Else
				Doc.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
			End If
			' The number of animals is formatted with N2, which gives two decimal places.
			Doc.FormFieldSetValue("NbBovins", "{0:N2}".ToFormat(CotisForfait.NombreBovins))
		End Sub
		Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Cotisation, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			' Marked handled after the base call regardless of year or mode.
			e.Handled = True
		End Sub

	End Class
End Namespace
