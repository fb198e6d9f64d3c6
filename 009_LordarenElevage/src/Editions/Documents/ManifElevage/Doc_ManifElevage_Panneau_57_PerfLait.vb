' Writes the race "57" performance panel for "VL" or "GL" animals whose TypePerformanceLaitiere is
' not "XX", cancelling the rest. The presentation panel of the same race takes the complementary
' animals when they have no NumeroOrdre.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Vosgienne (avec performances)
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_57_PerfLait
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67_PerfLait

		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Bovin Vosgienne (avec performances)"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Vosgienne - Performances.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' A Nothing TypePerformanceLaitiere compares as "" and so passes <> "XX". A "GL" with
			' type "XX" is cancelled here and accepted by the presentation panel if its
			' NumeroOrdre is empty.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "57" AndAlso
				  (bp.CodeCategorie = "VL" Or bp.CodeCategorie = "GL") AndAlso
				  bp.TypePerformanceLaitiere <> "XX" Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
