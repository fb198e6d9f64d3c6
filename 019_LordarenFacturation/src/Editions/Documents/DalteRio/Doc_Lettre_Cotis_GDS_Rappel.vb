' Builds a Word reminder letter for a contribution invoice: it picks a template file for the year
' and fills its form fields with values taken from the invoice and its edition history. The year
' and template number are fixed at construction. OnLoadingDocuments uses them to set the template
' path, and OnDocumentBeginWriteData uses them to choose one WriteYYYY method, which fills the
' fields. Each writer works out the edition date and reminder rank, and builds a sentence listing
' the earlier sendings. Years other than 2007 to 2014 get no template path and no data written by
' this class.
Option Explicit On

Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop.WordDocument
Imports System.Text
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions


Namespace Editions.Documents.DalteRio
''' <summary> document : courrier rappel cotisation</summary>
Friend NotInheritable Class Doc_Lettre_Cotis_GDS_Rappel
	Inherits LordarenWordDocument(Of Cotisation)

	''' <summary> année concernée</summary>
	Private ReadOnly _Annee As Annee
	''' <summary>
	''' Template variant, consulted only for 2007: N1 is the first-reminder template, N2 the
	''' template for the second reminder and later, and Write2007 cancels the letter when the rank
	''' does not match.
	''' </summary>
	Private ReadOnly _NumModele As NumeroModeleDocument

	''' <summary>
	''' The year is required and checked for Nothing; numModele is stored unchecked because only the
	''' 2007 branches read it.
	''' </summary>
	Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee, ByVal numModele As GallaTor.Objets.Editions.NumeroModeleDocument)
		MyBase.New(nombreExemplaires)
		If annee Is Nothing Then Throw New ArgumentNullException("annee")
		Me._Annee = annee
		Me._NumModele = numModele
	End Sub

	Public Overrides ReadOnly Property Description() As String
		Get
			' The year is shown in its four-digit notation, for example "Année 2012".
			Return "Lettre - Rappel Cotisation G.D.S - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
		End Get
	End Property

	''' <summary>
	''' Runs the base handler first, then replaces e.ModeleFileName with a year-specific path under
	''' ModeleDirectory. For 2007 with a template number other than N1 or N2, or for a year outside
	''' 2007 to 2014, no path is assigned here, so whatever the base left in ModeleFileName is kept.
	''' </summary>
	Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
		' The null check comes before the base call, so a missing argument fails here rather than
		' inside the base class.
		If e Is Nothing Then Throw New ArgumentNullException("e")
		MyBase.OnLoadingDocuments(e)
		' Only 2007 has two templates, chosen by _NumModele; every later year has a single
		' reminder template for all ranks.
		If Me._Annee = 2007 Then
			If Me._NumModele = NumeroModeleDocument.N1 Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2007\COTIS_GDS_Courrier 2007 Rappel.doc"
			ElseIf Me._NumModele = NumeroModeleDocument.N2 Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2007\COTIS_GDS_Courrier 2007 Rappel 2 et plus.doc"
			End If
		ElseIf Me._Annee = 2008 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2008\COTIS_GDS_Courrier 2008 Rappel.doc"
		ElseIf Me._Annee = 2009 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_GDS_Courrier 2009 Rappel.doc"
		ElseIf Me._Annee = 2010 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2010\COTIS_GDS_Courrier 2010 Rappel.doc"
		ElseIf Me._Annee = 2011 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2011\COTIS_GDS_Courrier 2011 Rappel.doc"
		ElseIf Me._Annee = 2012 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2012\COTIS_GDS_Courrier 2012 Rappel.doc"
		ElseIf Me._Annee = 2013 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2013\COTIS_GDS_Courrier 2013 Rappel.doc"
		ElseIf Me._Annee = 2014 Then
			e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2014\COTIS_GDS_Courrier 2014 Rappel.doc"
		End If
	End Sub

	''' <summary>
	''' In template mode nothing is written: the event is cancelled and marked handled so the
	''' template stays as it is. Otherwise the year selects exactly one writer, and Handled is set
	''' after it returns, even if that writer set Cancel itself.
	''' </summary>
	Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		If e Is Nothing Then Throw New ArgumentNullException("e")
		MyBase.OnDocumentBeginWriteData(e)
		' This return skips the year dispatch below, so no writer runs and the edition history is
		' not read in this mode.
		If e.ModeEdition = ModeEditionDocument.Modele Then
			e.Cancel = True
			e.Handled = True
			Return
		End If
		If Me._Annee = 2007 Then
			' Write2007 is called as an instance method because it reads _NumModele; the other
			' writers are Shared and depend only on the event data.
			Me.Write2007(e)
			e.Handled = True
		ElseIf Me._Annee = 2008 Then
			Write2008(e)
			e.Handled = True
		ElseIf Me._Annee = 2009 Then
			Write2009(e)
			e.Handled = True
		ElseIf Me._Annee = 2010 Then
			Write2010(e)
			e.Handled = True
		ElseIf Me._Annee = 2011 Then
			Write2011(e)
			e.Handled = True
		ElseIf Me._Annee = 2012 Then
			Write2012(e)
			e.Handled = True
		ElseIf Me._Annee = 2013 Then
			Write2013(e)
			e.Handled = True
		ElseIf Me._Annee = 2014 Then
			Write2014(e)
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Writes the 2007 letter. Besides the fields common to all years, it writes a composed invoice
	''' number, an optional sector, an optional FDSEA line, the number of animals and a second block
	''' that repeats the key identifiers.
	''' </summary>
	Private Sub Write2007(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Cotisation = e.DataEntity
		Dim Facture As Facture = o.Facture
		Dim Cheptel As String = Facture.Tiers.FormattedNumeroTiers
		' The order number is formatted by ToNumberFixedString(4), followed by "-GDS" and the year
		' code of the invoice.
		Dim NumFacture As String = Facture.NumeroOrdre.ToNumberFixedString(4) & "-GDS" & Facture.CodeAnnee
		' The edition history is required because both the rank and the list of earlier sendings
		' come from it; the exception is raised before any field is written.
		If Facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(Facture.IdFacture))
		Dim DateEdition As Date
		Dim RangEdition As Byte
		' In Edition mode the date and rank come from the recorded history entry, so a reprint
		' shows the original values. In any other mode the date is now and the rank is one past
		' the last follow-up: if the last follow-up has Rang 2, the letter is a rank-3 reminder.
		' CByte throws if that sum exceeds 255.
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(Facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		' A rank-1 letter is written only with template N1, and a rank greater than 1 only with
		' N2. For example, rank 3 with N1 sets Cancel and returns before any field is touched.
		Dim DoWriteData As Boolean = False
		If RangEdition = 1 And _NumModele = NumeroModeleDocument.N1 Then
			DoWriteData = True
		ElseIf RangEdition > 1 And _NumModele = NumeroModeleDocument.N2 Then
			DoWriteData = True
		End If
		If DoWriteData = False Then
			e.Cancel = True
			Return
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("NumCheptel1", Cheptel)
			' The field is explicitly set to an empty string when there is no sector, so the
			' template never keeps its placeholder text.
			If String.IsNullOrEmpty(Facture.SecteurCL) = False Then
				.FormFieldSetValue("Secteur", "Sect. : " & Facture.SecteurCL)
			Else
				.FormFieldSetValue("Secteur", "")
			End If
			.FormFieldSetValue("NumFact", NumFacture)
			.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", RangEdition.ToNumberString)
			' Sets the French ordinal suffix shown next to the rank: "er" for 1 ("1er") and "ème"
			' for every other rank ("2ème").
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			' The 2007 to 2011 letters give a fixed payment deadline of 21 days after the edition
			' date; from 2012 onward the delay comes from Cotisation.DonneDelaiPaiementRappel.
			.FormFieldSetValue("DtLimite", DateEdition.AddDays(21).ToShortDateString)
			Dim ListeSuivis As EditHistoSuiviFactCollection = Facture.EditionAppelCotisation.Suivis
			' The follow-ups are copied into a new collection sorted by Rang, so the sentence
			' below lists them in rank order whatever order the history stores them in.
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			' Rank 0 is the initial call and gives only its date, rank 1 adds " suivi d'un rappel
			' le <date>", and each higher rank adds " et le <date>". The loop stops after the
			' follow-up whose rank is one below the letter's rank. For example, with RangEdition 3
			' and follow-ups ranked 0 to 3, it gives "d0 suivi d'un rappel le d1 et le d2", and
			' rank 3 is left out. If no follow-up has that rank, all of them are listed.
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			' The FDSEA line, with its rate text, appears only when the contribution includes the
			' FDSEA part; otherwise the field is emptied.
			If o.AvecPartFdsea Then
				.FormFieldSetValue("MontantCotFDSEA", "- Cotisation F.D.S.E.A.  par animal :   0,15 €")
			Else
				.FormFieldSetValue("MontantCotFDSEA", "")
			End If

			' The amount printed is what remains to be paid on the invoice, not the invoice total.
			.FormFieldSetValue("Montant", Facture.RestePayer.ToCurrencyString(2))

			.FormFieldSetValue("NbBovins", o.NombreBovins.ToNumberString(0))

			' The herd number is written under several field names, because each place it appears
			' in the template has its own field; the fields ending in 2 repeat the identifiers and
			' the amount in a second block.
			.FormFieldSetValue("NumCheptel", Cheptel)

			.FormFieldSetValue("NumCheptel2", Cheptel)
			.FormFieldSetValue("NomEleveur2", Facture.Destinataire1)
			.FormFieldSetValue("NumFact2", NumFacture)
			.FormFieldSetValue("Rang2", RangEdition.ToNumberString)
			.FormFieldSetValue("Annee2", Facture.Annee.Notation4Chiffres)
			.FormFieldSetValue("Montant2", Facture.RestePayer.ToCurrencyString(2))
		End With
	End Sub

	''' <summary>
	''' Writes the 2008 letter. Unlike 2007 it has no template or rank filter, and it shows a
	''' per-animal rate built from the optional parts.
	''' </summary>
	Private Shared Sub Write2008(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Cotisation = e.DataEntity
		Dim Facture As Facture = o.Facture
		Dim Cheptel As String = Facture.Tiers.FormattedNumeroTiers
		Dim NumFacture As String = "{0}-GDS{1}".ToFormatInvariant(Facture.NumeroOrdre.ToNumberFixedString(4), Facture.CodeAnnee)

		Dim RangEdition As Byte
		' The base rate is 1.15. FDSEA alone adds 0.15, giving 1.30; the solidarity fund alone
		' adds 0.50, giving 1.65; both add 0.65, giving 1.80, with both text lines joined by a
		' line break. With neither option the rate stays at 1.15 and the text stays empty.
		Dim Montant As Decimal = 115D / 100D
		Dim txtMontantVariable As String = ""
		If (o.AvecPartCaisseSolidarite = False) And (o.AvecPartFdsea = True) Then
			Montant = Montant + 15D / 100D
			txtMontantVariable = "- Cotisation F.D.S.E.A.{0}:{0}0,15 €".ToFormatInvariant(vbTab)
		ElseIf (o.AvecPartCaisseSolidarite = True) And (o.AvecPartFdsea = False) Then
			Montant = Montant + 5D / 10D
			txtMontantVariable = "- Caisse solidarité sanitaire{0}:{0}0,50 €".ToFormatInvariant(vbTab)
		ElseIf (o.AvecPartCaisseSolidarite = True) And (o.AvecPartFdsea = True) Then
			Montant = Montant + 65D / 100D
			txtMontantVariable = "- Cotisation F.D.S.E.A.{0}:{0}0,15 €".ToFormatInvariant(vbTab)
			txtMontantVariable += Environment.NewLine
			txtMontantVariable += "- Caisse solidarité sanitaire{0}:{0}0,50 €".ToFormatInvariant(vbTab)
		End If
		' The history check comes after the rate is computed but still before anything is written
		' to the document.
		If Facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(Facture.IdFacture))
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(Facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If


		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("NumCheptel1", Cheptel)
			.FormFieldSetValue("NumFact", NumFacture)
			.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = Facture.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			' A trailing space is appended, so the value written is never an empty string even
			' when there are no optional parts.
			.FormFieldSetValue("MontantCotVariable", txtMontantVariable & " ")

			' The animal count is written twice because the template uses it under two field
			' names.
			.FormFieldSetValue("NbBovins", o.NombreBovins.ToNumberString(0))
			.FormFieldSetValue("NbBovins1", o.NombreBovins.ToNumberString(0))
			' MontantUnit is the per-animal rate computed above, while Montant is the remaining
			' amount due on the invoice.
			.FormFieldSetValue("MontantUnit", Montant.ToCurrencyString(2))
			.FormFieldSetValue("Montant", Facture.RestePayer.ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(21).ToShortDateString)

			.FormFieldSetValue("NumCheptel", Cheptel)

			.FormFieldSetValue("NumCheptel2", Cheptel)
			.FormFieldSetValue("NomEleveur2", Facture.Destinataire1)
			.FormFieldSetValue("NumFact2", NumFacture)
			.FormFieldSetValue("Rang2", RangEdition.ToNumberString)
			.FormFieldSetValue("Annee2", Facture.Annee.Notation4Chiffres)
			.FormFieldSetValue("Montant2", Facture.RestePayer.ToCurrencyString(2))
		End With
	End Sub

	''' <summary>
	''' Writes the 2009 letter: it drops the composed invoice number, the rate lines and the second
	''' block of 2007 and 2008, and adds the contribution category. The herd number goes into fields
	''' named Cheptel1 and Cheptel2.
	''' </summary>
	Private Shared Sub Write2009(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Cotisation = e.DataEntity
		Dim Facture As Facture = o.Facture
		Dim Cheptel As String = Facture.Tiers.FormattedNumeroTiers
		If Facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(Facture.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(Facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Categorie", o.Categorie)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = Facture.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			.FormFieldSetValue("Montant", Facture.RestePayer.ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(21).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' Writes the 2010 letter, which has the same fields as 2009 minus the category. Here o holds
	''' the invoice rather than the contribution, because no contribution value is needed.
	''' </summary>
	Private Shared Sub Write2010(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Facture = e.DataEntity.Facture
		Dim Cheptel As String = o.Tiers.FormattedNumeroTiers
		If o.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(o.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(o.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", o.Destinataire1)
			.FormFieldSetValue("Adresse", o.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", o.CodePostalCommune)
			.FormFieldSetValue("Annee", o.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = o.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			.FormFieldSetValue("Montant", o.RestePayer.ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(21).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' Writes the 2011 letter, filling the same fields in the same way as 2010, with a 21-day
	''' deadline and the remaining amount due.
	''' </summary>
	Private Shared Sub Write2011(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Facture = e.DataEntity.Facture
		Dim Cheptel As String = o.Tiers.FormattedNumeroTiers
		If o.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(o.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(o.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", o.Destinataire1)
			.FormFieldSetValue("Adresse", o.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", o.CodePostalCommune)
			.FormFieldSetValue("Annee", o.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = o.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			.FormFieldSetValue("Montant", o.RestePayer.ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(21).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' Writes the 2012 letter. It has the same fields as 2011, but the deadline delay depends on
	''' the reminder rank.
	''' </summary>
	Private Shared Sub Write2012(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Facture = e.DataEntity.Facture
		Dim Cheptel As String = o.Tiers.FormattedNumeroTiers
		If o.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(o.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(o.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", o.Destinataire1)
			.FormFieldSetValue("Adresse", o.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", o.CodePostalCommune)
			.FormFieldSetValue("Annee", o.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = o.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			.FormFieldSetValue("Montant", o.RestePayer.ToCurrencyString(2))

			' The number of days comes from Cotisation.DonneDelaiPaiementRappel for the current
			' rank, so a later reminder can carry a different deadline than the first one.
			.FormFieldSetValue("DtLimite", DateEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(RangEdition)).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' Writes the 2013 letter. It takes its amounts from the contribution instead of the invoice
	''' balance, and shows the optional part separately.
	''' </summary>
	Private Shared Sub Write2013(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Cotisation = e.DataEntity
		Dim Facture As Facture = o.Facture
		Dim Cheptel As String = Facture.Tiers.FormattedNumeroTiers
		If Facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(Facture.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(Facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = Facture.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			' Montant holds the total without the optional part, MontantFNB holds the optional
			' part alone, and MontantTotalFNB holds their sum. For example, 120.00 and 15.00 give
			' 135.00.
			.FormFieldSetValue("Montant", o.TotalTtcSansFacultatif.ToCurrencyString(2))

			.FormFieldSetValue("MontantFNB", o.TotalTtcFacultatifSeul.ToCurrencyString(2))

			.FormFieldSetValue("MontantTotalFNB", (o.TotalTtcSansFacultatif + o.TotalTtcFacultatifSeul).ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(RangEdition)).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' Writes the 2014 letter with the same fields as 2013, except for the amounts: a single amount
	''' is printed.
	''' </summary>
	Private Shared Sub Write2014(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		Dim o As Cotisation = e.DataEntity
		Dim Facture As Facture = o.Facture
		Dim Cheptel As String = Facture.Tiers.FormattedNumeroTiers
		If Facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(Facture.IdFacture))
		Dim RangEdition As Byte
		Dim DateEdition As Date
		If e.ModeEdition = ModeEditionDocument.Edition Then
			DateEdition = e.EditHistoView.DateHeureEdition
			RangEdition = e.EditHistoView.Rang
		Else
			DateEdition = Date.Now
			RangEdition = CByte(Facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
		End If

		With e.Document

			.FormFieldSetValue("DtEdition", DateEdition.ToShortDateString)

			.FormFieldSetValue("Cheptel2", Cheptel)
			.FormFieldSetValue("Cheptel1", Cheptel)
			.FormFieldSetValue("NomEleveur", Facture.Destinataire1)
			.FormFieldSetValue("Adresse", Facture.AdresseSeuleFormatted.ToPrintString)
			.FormFieldSetValue("CPVille", Facture.CodePostalCommune)
			.FormFieldSetValue("Annee", Facture.Annee.Notation4Chiffres)

			.FormFieldSetValue("Rang1", "{0}".ToFormatInvariant(RangEdition))
			If RangEdition = 1 Then
				.FormFieldSetValue("Indice", "er")
			Else
				.FormFieldSetValue("Indice", "ème")
			End If

			Dim ListeSuivis As EditHistoSuiviFactCollection = Facture.EditionAppelCotisation.Suivis
			Dim OrderedSuivis As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(ListeSuivis.OrderBy(Function(suiv) suiv.Rang))
			Dim SbListeEnvoisGlobal As New StringBuilder
			Dim suivi As IEditHistoSuivi
			For Each suivi In OrderedSuivis
				If suivi.Rang = 0 Then
					SbListeEnvoisGlobal.Append(suivi.DateHeureEdition.ToShortDateString)
				ElseIf suivi.Rang = 1 Then
					SbListeEnvoisGlobal.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
				Else
					SbListeEnvoisGlobal.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
				End If
				If suivi.Rang = (RangEdition - 1) Then Exit For
			Next
			.FormFieldSetValue("ListeEnvois", SbListeEnvoisGlobal.ToString)

			' The amount is the contribution's full total including tax, not the invoice's
			' remaining balance and not split into parts.
			.FormFieldSetValue("Montant", o.TotalTtc.ToCurrencyString(2))

			.FormFieldSetValue("DtLimite", DateEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(RangEdition)).ToShortDateString)

		End With
	End Sub

	''' <summary>
	''' After the base reset, the event is marked handled; this class clears no field itself.
	''' </summary>
	Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
		MyBase.OnDocumentResetWrittenData(e)
		e.Handled = True
	End Sub

End Class
End Namespace
