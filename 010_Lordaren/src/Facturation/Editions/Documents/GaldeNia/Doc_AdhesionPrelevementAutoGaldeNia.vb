' Word mail-merge document that fills the SEPA direct-debit mandate for a Tiers. Loading points to
' the organisme's template, and writing fills its form fields from the billing address. Both
' writing and reset mark the event handled.
Imports Lordaren.Core.Editions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Objets

Namespace Facturation.Editions.Documents.GaldeNia
	'Adhésion au prélèvement automatique SEPA
	Friend NotInheritable Class Doc_AdhesionPrelevementAutoGaldeNia
		Inherits LordarenWordDocument(Of Tiers)

		Public Sub New(nombreExemplaires As Integer)
			MyBase.New(nombreExemplaires)
		End Sub

		Public Overrides ReadOnly Property Description As String
			Get
				Return "Formulaire d'adhésion au prélèvement automatique SEPA (SYROREN Elevage)"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If
			MyBase.OnLoadingDocuments(e)
			' The template path is set after the base handler runs, under the Facturation folder
			' of ModeleDirectory.
			e.ModeleFileName = MyBase.ModeleDirectory & "\Facturation\CAIAE - Adhésion prélèvement automatique SEPA.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
			MyBase.OnDocumentBeginWriteData(e)
			Write(e)
			' Handled is set after Write even when Write has cancelled the element.
			e.Handled = True
		End Sub

		Private Shared Sub Write(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
			Dim tiers As Tiers = e.DataEntity
			Dim adresse As IAdresse = tiers.AdresseFacturation
			Dim numero As String = tiers.FormattedNumeroTiers
			' Only herd-type third parties are filled, and the herd number goes into both the
			' Cheptel and the Cheptel2 fields.
			If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
				Dim doc As WordDocument = e.Document
				doc.FormFieldSetValue("Cheptel", numero)
				doc.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				doc.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				doc.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
				doc.FormFieldSetValue("Cheptel2", numero)
				Return
			End If
			' Any other Tiers type skips filling and sets Cancel on the event.
			e.Cancel = True
		End Sub

		Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			e.Handled = True
		End Sub
	End Class

End Namespace
