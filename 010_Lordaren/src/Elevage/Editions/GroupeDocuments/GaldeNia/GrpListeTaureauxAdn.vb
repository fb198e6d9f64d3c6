' Groups the documents for the list of bulls to DNA-test. The constructor forwards the year and
' follow-up behaviour to the herd base group and adds one Doc_ListeTaureauxAdn built from the
' year, mode and age limit. The properties fix template code 50201, the title, the category, the
' year set from GetAnnees(2016) and the organisme, and the group is shown in the list with no
' re-edition.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Editions.Documents.GaldeNia
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Namespace Elevage.Editions.GroupeDocuments.GaldeNia

	Friend NotInheritable Class GrpListeTaureauxAdn
		Inherits GrpBaseCheptel

		''' <summary>
		''' limiteAgeMois reaches the document unchanged; the ListeTaureauxAdn publipostage passes
		''' 24.
		''' </summary>
		Public Sub New(annee As Annee, mode As ModeEditionListeTaureauxAdn, limiteAgeMois As Integer, comportementSuivi As SuiviBehaviour)
			MyBase.New(annee, comportementSuivi)
			Using doc As New Doc_ListeTaureauxAdn(1, annee, mode, limiteAgeMois)
				MyBase.AddDocument(doc)
			End Using
		End Sub

		Public Overrides ReadOnly Property CodeModele As Integer
			Get
				Return 50201
			End Get
		End Property

		Public Overrides ReadOnly Property Titre As String
			Get
				Return "C.P.B - Liste des taureaux à analyser en ADN"
			End Get
		End Property

		Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
			Get
				Return TypeDocEdit.DiversBovin
			End Get
		End Property

		Public Overrides ReadOnly Property Annees As AnneeCollection
			Get
				Return Annee.GetAnnees(2016)
			End Get
		End Property

		Public Overrides ReadOnly Property HasReedition As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property ShowInList As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property CodeOrganisme As String
			Get
				Return GaldeNiaGlobals.ServiceElevageSyroren
			End Get
		End Property
	End Class

End Namespace
