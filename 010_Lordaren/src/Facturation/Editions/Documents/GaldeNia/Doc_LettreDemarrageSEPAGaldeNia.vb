Option Explicit On
Option Infer Off

Imports GallaTor.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports Lordaren.Core
Imports Lordaren.Elevage.Objets.Communs
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports Microsoft.VisualBasic
Imports Lordaren.Core.Editions
Imports GallaTor.Office.Interop

Namespace Facturation.Editions.Documents.GaldeNia

	''' <summary>
	''' Letter announcing SEPA direct debit. It prints only for invoices whose SEPA is the first
	''' one; other invoices are cancelled.
	''' </summary>
	Friend NotInheritable Class Doc_LettreDemarrageSEPAGaldeNia
		Inherits LordarenWordDocument(Of Facture)

		''' <summary>
		''' Créé un nouveau document
		''' </summary>
		''' <param name="nombreExemplaires">Nombre d'exemplaires (1 par défaut)</param>
		Public Sub New(ByVal nombreExemplaires As Int32)
			MyBase.New(nombreExemplaires)
		End Sub


		''' <summary>
		''' Groupe dans lequel est affiché le document
		''' </summary>
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Lettre d'information - Démarrage SEPA (SYROREN Elevage)"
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
			' This runs after the base call, so this fixed template replaces any model the base
			' chose.
			e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX_Lettre démarrage SEPA.doc"
		End Sub

		''' <summary>
		''' Ecriture d'un document dans Word
		''' </summary>
		''' <param name="e">Les données à écrire accompagnées de l'instance du document Word dans laquelle les écrire</param>
		''' <exception cref="InvalidOperationException">Données à écrire inexistantes dans l'instance qui a déclenchée l'événement.</exception>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			' There is no null check on e. A Nothing argument fails in the base call or in Write.
			MyBase.OnDocumentBeginWriteData(e)

			' Ecriture
			Write(e)

			' Document ok
			e.Handled = True
		End Sub

		Private Shared Sub Write(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))

			' Données nécessaires à l'impression
			Dim facture As Facture = e.DataEntity
			Dim listeTiers As String
			' Nothing by default, so a tiers that is not a herd falls back to the invoice address.
			Dim cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing

			' Sepa actuellement utilisé pour la cotisation
			Dim sepa As SepaMuse = facture.Sepa

			listeTiers = facture.Tiers.FormattedNumeroTiers
			' Récupération de l'adresse cheptel si facturation à un cheptel, sinon, de la facture au tiers
			If facture.Tiers.NumeroTiers.TypeTiers = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel Then
				' TryCast gives Nothing if the object is not a Cheptel despite its TypeTiers. The
				' invoice address is then used.
				cheptel = TryCast(facture.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
			End If
			' The invoice itself provides the IAdresse when no herd is found.
			Dim adresse As IAdresse = If(cheptel Is Nothing, facture, cheptel.AdresseCourrier)

			' Le bon à envoyer
			If (sepa IsNot Nothing AndAlso sepa.IsFirst) Then

				' A reprint keeps the date of the initial debit notice. Date.Now is used only when
				' no notice has been recorded.
				Dim dateCourrier As Date

				' Date d'édition de la lettre
				dateCourrier = If(facture.EditionAvisPrelevement Is Nothing, Date.Now, facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

				' Impression
				With e.Document
					' Adresse du tiers (avec retour ligne)
					.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
					.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
					.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
					' Date d'édition de la lettre
					.FormFieldSetValue("DtEdition", dateCourrier.ToShortDateString())
					' Code Cheptel/Numéro de tiers
					.FormFieldSetValue("Cheptel", listeTiers)

					' Code Octave
					.FormFieldSetValue("CodeOctave", facture.Tiers.CodeBellemex)

					' RUM = Reference Unique Mandat (du 1er envoi sepa pour la cotisation de l'élevage)
					.FormFieldSetValue("NumRUM", sepa.ReferenceUniqueMandat)

				End With
			Else
				' renvoi du sepa ou facture sans sepa : on saute
				e.Cancel = True
				' Cancel skips this invoice. The caller still sets Handled after Write returns.
				Return
			End If

		End Sub

		''' <summary>
		''' Nettoyage après écriture d'un document
		''' </summary>
		''' <param name="e">Les données à écrire accompagnées de l'instance du document Word dans laquelle les écrire</param>
		''' <exception cref="InvalidOperationException">Données à écrire inexistantes dans l'instance qui a déclenchée l'événement.</exception>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			' Rien à faire de particulier
			e.Handled = True
		End Sub

	End Class

End Namespace
