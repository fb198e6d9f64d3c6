' Writes the race "46" performance panel through the PerfLait base for animals in categories "VL",
' "GL" or "VT". Any other race or category is cancelled before the base writer runs.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Montbéliarde (avec performances)
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_46_PerfLait
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67_PerfLait


		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Bovin Montbéliarde (avec performances)"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Montbéliarde - Performances.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' Together with the "BP" presentation panel and the "VX" calf panel, this splits race
			' "46" by category. An animal in a fourth category, for example "XY", matches none of
			' the three.
			If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "46" AndAlso
				  (bp.CodeCategorie = "VL" Or bp.CodeCategorie = "GL" Or bp.CodeCategorie = "VT") Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				' Both flags are set and there is no base call, so this animal gets no performance
				' panel.
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
