Option Explicit On
Option Infer Off

Imports GallaTor.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Core
Imports Lordaren.Elevage.Objets.Communs
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports Microsoft.VisualBasic
Imports Lordaren.Core.Editions
Imports GallaTor.Office.Interop

Namespace Facturation.Editions.Documents.GaldeNia

	''' <summary>
	''' Document Word : Lettre d’information relative au transfert de la C.V.O. de la C.A.I.A.E. à l'A.T.M (après la facture de force motrice), par année
	''' </summary>
	''' <remarks>Impression d'une lettre par client éligible, à l'année indiquée (C.I.E/C.V.O.)</remarks>
	<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Ne pas passer de littéraux en tant que paramètres localisés", Justification:="<EnAttente>")>
	Friend NotInheritable Class Doc_LettreAbandonCvoGaldeNia : Inherits BaseMultiDepartementWordDocument(Of Facture)

#Region "Champs privés"

		''' <summary>
		''' Year of the letter. The constructor rejects Nothing, so it is always set. Years up to
		''' 2017 use the C.V.O. wording and template, later years the C.I.E. ones.
		''' </summary>
		Private ReadOnly _Annee As Annee

#End Region

		''' <summary>
		''' Créé un nouveau document
		''' </summary>
		''' <param name="nombreExemplaires">Nombre d'exemplaires (1 par défaut)</param>
		''' <param name="annee">Année des données à imprimer</param>
		Public Sub New(ByVal nombreExemplaires As Int32, ByVal annee As Annee)
			MyBase.New(nombreExemplaires)
			' The null check comes after MyBase.New because a Visual Basic constructor must call
			' the base constructor first.
			If annee Is Nothing Then
				Throw New ArgumentNullException(NameOf(annee))
			End If
			Me._Annee = annee
		End Sub

		''' <summary>
		''' Groupe dans lequel est affiché le document
		''' </summary>
		Public Overrides ReadOnly Property Description As String
			Get
				' The year split must match the template choice in OnLoadingDocuments, or the
				' title and the printed letter will disagree.
				If Me._Annee <= 2017 Then
					Return "Lettre d'information - Transfert de la C.V.O à l'A.T.M - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
				End If
				Return "Lettre d'information - Transfert de la C.I.E à l'A.T.M - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
			End Get
		End Property

		''' <summary>
		''' Chargement du document
		''' </summary>
		''' <param name="e">Arguments de l'événement</param>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If
			MyBase.OnLoadingDocuments(e) ' Chargement automatique du premier modèle trouvé

			' Modèle distinct jusqu'en 2017 (C.V.O.) et à partir de 2018 (C.I.E.)
			If Me._Annee <= 2017 Then
				' This runs after the base call, so the path set here is the one that stays in
				' e.ModeleFileName.
				e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX - Lettre information - Transfert CVO à ATM.doc"
			Else
				e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX - Lettre information - Transfert C.I.E à ATM.doc"
			End If
		End Sub

		''' <summary>
		''' Ecriture d'un document dans Word
		''' </summary>
		''' <param name="e">Les données à écrire accompagnées de l'instance du document Word dans laquelle les écrire</param>
		''' <exception cref="ArgumentNullException"><paramref name="e" /> est <c>null</c> .</exception>
		''' <exception cref="InvalidOperationException">Données à écrire inexistantes dans l'instance qui a déclenchée l'événement.</exception>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If
			MyBase.OnDocumentBeginWriteData(e)

			Dim listeTiers As String
			Dim dateCourrier As Date
			Dim montantTotal As Decimal

			' Données nécessaires à l'impression
			Dim facture As Facture = e.DataEntity
			' The invoice must carry a ComplementCotisation with a type, a transfer contribution
			' and a tiers. If any of these is missing, a NullReferenceException is thrown here.
			Dim complementCot As Cotisation = e.DataEntity.ComplementCotisation
			Dim cvo As TypeCotisation = complementCot.TypeCotisation
			Dim cotTransfertAtm As Cotisation = complementCot.CotisationTransfertAtm
			' The postal address comes from the complement's tiers, while the herd number comes
			' from the invoice's tiers.
			Dim adresse As IAdresse = complementCot.Tiers.AdresseCourrier
			listeTiers = facture.Tiers.FormattedNumeroTiers

			' Recalcul des totaux nécessaire pour avoir le montant correctemnt arrondi au centime d'euro
			facture.RecalculTotaux()

			' Calcul du montant total net TTC (montants net total - cvo total)
			If facture.HasCvo Then
				' Example: net 250.00 TTC with 30.00 TTC of CVO gives 220.00.
				montantTotal = facture.Net.Ttc - facture.CvoTotal.Ttc
			Else
				montantTotal = facture.Net.Ttc
			End If

			' Date de l'édition
			dateCourrier = If(facture.EditionLettreAbandonCvo Is Nothing, Date.Now, facture.EditionLettreAbandonCvo.SuiviInitial.DateHeureEdition)

			' Détermination de l'espèce de la C.I.E concernée
			Dim espece As String
			' An unknown species code does not stop printing. The letter shows "#ERROR#" instead.
			Select Case cvo.Espece.ValRef
				Case "BO"
					espece = "bovine"
				Case "OC"
					espece = "ovine / caprine"
				Case Else
					espece = "#ERROR#"
			End Select

			' Date du 1er envoi courrier
			Dim dateEnvoi1 As String = String.Empty

			' Nombre de rappels
			' (0 ou 1 si seulement la 1er note, 2 si 1er et 2ème rappel, ...)
			Dim nbRappel As String = String.Empty

			' Date(s) du ou des mini-rappel(s)
			Dim dateRappel As String = String.Empty

			' Recherche de ces diverses données

			Dim dates As New Text.StringBuilder
			' Collection des éditions effectuées pour ce tiers : Tout l'historique enregistré
			For Each editHistoFact As EditHistoViewFact In facture.EditionAppelCotisation.EditHistoViewCollection.OrderBy(Function(ed) ed.Rang)
				' History is read in rank order. Rank 0 is the initial mailing; if several rows
				' have rank 0, the last one wins. Rank 1 is written with no separator and later
				' ranks get ", ". If there is no rank 1, the list starts with ", ".
				If editHistoFact.Rang = 0 Then
					' Courrier initial
					dateEnvoi1 = editHistoFact.DateHeureEdition.ToShortDateString()
				ElseIf editHistoFact.Rang = 1 Then
					' 1er rappel
					dates.Append(editHistoFact.DateHeureEdition.ToShortDateString())
				Else
					' Rappels suivants : ajouts par virgule
					dates.Append(", " & editHistoFact.DateHeureEdition.ToShortDateString())
				End If
			Next
			' This is empty when there is no reminder in the history.
			dateRappel = dates.ToString()
			' Suivis also counts the initial mailing, so 3 entries print "2". With no entries it
			' prints "-1". This count does not come from the history used for the dates, so the
			' two can differ.
			nbRappel = (facture.EditionAppelCotisation.Suivis.Count - 1).ToNumberString() ' Car il y a toujours l'initial

			With e.Document
				' Données de la facture en cours de traitement (avec l'espèce/cheptel/tiers concerné)
				.FormFieldSetValue("Cheptel", listeTiers)
				.FormFieldSetValue("Espece1", espece)
				.FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)
				' Adresse du tiers (avec retour ligne)
				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
				' Date d'édition de la lettre
				.FormFieldSetValue("DtEdition", dateCourrier.ToShortDateString())
				' Date du 1er courrier
				.FormFieldSetValue("DtEnvoiInit", dateEnvoi1)
				' Montants de la facture Force motrice
				.FormFieldSetValue("Espece2", espece)
				.FormFieldSetValue("Annee2", facture.Annee.Notation4Chiffres)
				' Complement plus transfer contribution, both TTC. Example: 40.00 + 30.00 prints
				' 70.00.
				.FormFieldSetValue("MontantCot", (complementCot.TotalTtc + cotTransfertAtm.TotalTtc).ToCurrencyString(2))
				.FormFieldSetValue("MontantCvo", cotTransfertAtm.TotalHT.ToCurrencyString(2))
				.FormFieldSetValue("MontantCvoTTC", cotTransfertAtm.TotalTtc.ToCurrencyString(2))
				' Nombre de rappels de l'envoi initial
				.FormFieldSetValue("NbRappel", nbRappel)
				' Date(s) du ou des mini-rappel(s) de l'envoi initial
				.FormFieldSetValue("DatesRappel", dateRappel)
				' Détails de la CVO à transférer mentionnée à l'ATM
				.FormFieldSetValue("Espece3", espece)
				.FormFieldSetValue("Annee3", facture.Annee.Notation4Chiffres)
				' The template uses the same net amount in two places.
				.FormFieldSetValue("Montant", montantTotal.ToCurrencyString(2))
				.FormFieldSetValue("Montant2", montantTotal.ToCurrencyString(2))
				' This uses CvoTotal of the transfer contribution, not its TotalTtc shown in
				' MontantCvoTTC.
				.FormFieldSetValue("MontantCvo2", cotTransfertAtm.CvoTotal.Ttc.ToCurrencyString(2))
			End With

			' Document ok
			e.Handled = True
		End Sub

		''' <summary>
		''' Nettoyage après écriture d'un document
		''' </summary>
		''' <param name="e">Les données à écrire accompagnées de l'instance du document Word dans laquelle les écrire</param>
		''' <exception cref="InvalidOperationException">Données à écrire inexistantes dans l'instance qui a déclenchée l'événement.</exception>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			' There is no null check here, unlike OnDocumentBeginWriteData.
			MyBase.OnDocumentResetWrittenData(e)
			' Rien à faire de particulier
			e.Handled = True
		End Sub

	End Class

End Namespace
