' Prints the race "57" presentation panel for animals the performance panel rejects, limited to
' those with no NumeroOrdre. Matching animals go to the base writer and the rest are cancelled.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Vosgienne
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_57_Presentation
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

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Vosgienne - Présentation.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' The middle clause is the negation of the performance filter: a "VL" with type "XX"
			' passes, and a "BP" passes whatever its type. IsNullOrEmpty then drops any animal
			' that has a NumeroOrdre.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "57" AndAlso
				  ((bp.CodeCategorie <> "VL" And bp.CodeCategorie <> "GL") Or
				  bp.TypePerformanceLaitiere = "XX") AndAlso String.IsNullOrEmpty(bp.NumeroOrdre) Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
