' Writes the performance panel for races other than "35", "46", "66" and "57", which have their
' own performance panels. It fills NomRace from the race label, then passes "VL", "GL" or "VT"
' animals to the PerfLait base writer and cancels the rest.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

	''' <summary>
	''' Panneau - Bovin Divers (avec performances)
	''' </summary>
	Friend NotInheritable Class Doc_ManifElevage_Panneau_TR_PerfLait
		Inherits Doc_ManifElevage_Base_PanneauxRaciaux67_PerfLait


		Public Sub New()
		End Sub
		Public Overrides ReadOnly Property Description As String
			Get
				Return "Panneau - Bovin Divers (avec performances)"
			End Get
		End Property

		Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau NonRacial - Performances.doc"
		End Sub

		Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If


			' On écrit que les veaux de la race
			Dim bp = e.DataEntity
			' With no RaceSujet the race stays "XX", which none of the four excluded codes
			' matches, so the animal continues and gets the "!! ERROR !!" title.
			Dim race = "XX"
			If (bp.RaceSujet IsNot Nothing) Then
				race = bp.RaceSujet.CodeRace
			End If
			If race = "35" OrElse race = "46" OrElse race = "66" OrElse race = "57" Then
				e.Cancel = True
				e.Handled = True
				Return
			End If


			Dim titreRace = "!! ERROR !!"
			If bp.RaceSujet IsNot Nothing Then
				titreRace = "RACE " & bp.RaceSujet.Libelle.ToUpperInvariant()
			End If
			' NomRace is written before the category test, so an animal that is later cancelled
			' still has it set. A label "Jersiaise" gives "RACE JERSIAISE".
			e.Document.FormFieldSetValue("NomRace", titreRace)


			If (bp.CodeCategorie = "VL" Or bp.CodeCategorie = "GL" Or bp.CodeCategorie = "VT") Then

				' Courant
				MyBase.OnDocumentBeginWriteData(e)
			Else
				e.Cancel = True
				e.Handled = True
			End If

		End Sub
	End Class

End Namespace
