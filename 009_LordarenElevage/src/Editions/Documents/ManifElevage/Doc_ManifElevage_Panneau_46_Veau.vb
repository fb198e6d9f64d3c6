' Writes the race "46" calf panel for category "VX" animals. All other animals are cancelled, and
' the template is chosen in OnLoadingDocuments.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Veau Montbéliarde
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_46_Veau
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Veau Montbéliarde"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Veau Montbéliarde.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' This test differs from the "BP" presentation test of race "46" only in the category,
			' so the two classes never accept the same animal. A missing RaceSujet is caught
			' before CodeRace is read.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "46" AndAlso
				  bp.CodeCategorie = "VX" Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				' Setting Cancel and Handled and skipping the base leaves this animal without a
				' panel.
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
