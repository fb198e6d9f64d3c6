' Produces the race "34" panel for "BP" animals only. OnLoadingDocuments names the template, and
' OnDocumentBeginWriteData either passes a matching BovinPresente to the base writer or cancels
' it.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Limousine
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_34_Presentation
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67


		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Bovin Limousine"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Limousine - Présentation.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' A missing RaceSujet stops the AndAlso chain before CodeRace is read. A "34" animal
			' in category "VX" fails here and is the case Doc_ManifElevage_Panneau_34_Veau accepts
			' instead.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "34" AndAlso
				  bp.CodeCategorie = "BP" Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
