Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia


	''' <summary>
	'''     Document de lettre de renvoi de cheque de cotisations
	''' </summary>
	Friend NotInheritable Class Doc_Lettre_Renvoi_Cheque
		Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Facture)
		
#Region " Construction "
		''' <summary>
		'''     Crée une nouvelle instance de Lordaren.Facturation.Editions.Documents.Quarelia.Doc_Lettre_Renvoi_Cheque
		''' </summary>
		''' <param name="nombreExemplaires">Le nombre d'exemplaires prévu pour impression</param>
		Public Sub New(ByVal nombreExemplaires As Integer)
			MyBase.New(nombreExemplaires)
		End Sub
#End Region

#Region " Membres de LordarenWordDocument(Of Facture) "

		''' <summary>
		'''     Description textuelle du document
		''' </summary>
		Public Overrides ReadOnly Property Description() As String
			Get
				Return "Renvoi chèque - Chambre Régionale"
			End Get
		End Property

		''' <summary>
		'''     Appelée avant le chargement du modèle du document
		''' </summary>
		''' <param name="e"></param>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)

			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			e.ModeleFileName = Me.ModeleDirectory & "\Facturation\DALROLOR_Lettre renvoi cheque.doc"
		End Sub

		''' <summary>
		'''     Appelée avant l'écriture des données dans le document
		''' </summary>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			MyBase.OnDocumentBeginWriteData(e)

			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			Dim fact As Facture = e.DataEntity
			Dim dtEdit As Date
			Dim adresse As GallaTor.Objets.Core.IAdresse
			Dim num As String

			num = fact.Tiers.FormattedNumeroTiers
			adresse = fact.Tiers.AdresseCourrier
			' With no mailing address, the tiers itself provides the recipient, street and
			' postcode lines.
			If adresse Is Nothing Then
				adresse = fact.Tiers
			End If

			' Totals are recomputed before Net.Ttc is read into Montant.
			fact.RecalculTotaux()

			' Once an anomaly letter history exists, every print shows the date of its first
			' edition. Otherwise the letter is dated today.
			If fact.EditionLettreAnomalie Is Nothing Then
				dtEdit = Date.Now
			Else
				dtEdit = fact.EditionLettreAnomalie.SuiviInitial.DateHeureEdition
			End If

			' Enregistrement des données dans le document
			With e.Document
				.FormFieldSetValue("NumRecu", fact.LibelleNumeroOrdreComplet)
				.FormFieldSetValue("NumTiers", num)
				Dim commande As Commande = fact.Commande
				' An invoice without an order prints " - " so the field is never left blank.
				If commande Is Nothing Then
					.FormFieldSetValue("NumCommande", " - ")
				Else
					.FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
				End If
				.FormFieldSetValue("DtSaisie", fact.DateCreation.ToShortDateString)
				.FormFieldSetValue("DtEdition", dtEdit.ToShortDateString)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1())
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)

				.FormFieldSetValue("Montant", fact.Net.Ttc.ToCurrencyString(2))
			End With

			' Handled is set only after all fields are written. An exception above leaves it
			' False.
			e.Handled = True
		End Sub

		''' <summary>
		''' Appelée avant la supression des données écrites par Me.OnDocumentDataWritten
		''' </summary>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			e.Handled = True
		End Sub

#End Region
	End Class

End Namespace
