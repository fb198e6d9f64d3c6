Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Vosgienne
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_57_Presentation_AvecNumCatalogue
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Bovin Vosgienne"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Vosgienne - Présentation avec num catalogue.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' This uses the filter of Doc_ManifElevage_Panneau_57_Presentation without its limit
			' to an empty NumeroOrdre, so the animals that have a catalogue number print here too.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "57" AndAlso
				  ((bp.CodeCategorie <> "VL" And bp.CodeCategorie <> "GL") Or
				  bp.TypePerformanceLaitiere = "XX") Then


				' Courant
				MyBase.OnDocumentBeginWriteData(e)

				' 01/01/2024 - NumeroOrdre OBSOLETE mais ici on a besoin de le garder en ré-utiliser
				' pour un autre usage
#Disable Warning BC0301 ' Membre obsolète : 'Public Property NumeroOrdre As String'.
				' This runs after the base write, so N is filled on the document the base has just
				' written for this animal.
				With e.Document

					' An empty NumeroOrdre, or one equal to "XX", leaves N as two spaces instead
					' of showing the code.
					If String.IsNullOrEmpty(bp.NumeroOrdre) OrElse bp.NumeroOrdre = "XX" Then
						.FormFieldSetValue("N", "  ")
					Else
						.FormFieldSetValue("N", bp.NumeroOrdre)
					End If

				End With
#Enable Warning BC0301 ' Membre obsolète : 'Public Property NumeroOrdre As String'.
			Else
				' Cancel together with Handled skips the animal; the base write never runs for it.
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
