' Groups the documents for the list of ordered electronic ear tags. The constructor adds one
' Doc_ListeBouclesElectroniquesGaldeNia to the base group. The overridden properties fix template
' code 50901, the title, the category, the year set and the organisme, and the group is hidden
' from the list with no re-edition.
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Editions.Documents.GaldeNia
Imports Lordaren.Elevage.Objets.Vaches
Imports Lordaren.Elevage.Objets.Statistiques

Namespace Elevage.Editions.GroupeDocuments.GaldeNia

	Friend NotInheritable Class GrpListeBouclesElectroniques
		Inherits GrpBaseBilanBoucBovinElec

		Public Sub New(an As Annee)
			MyBase.New(an)
			' The document is built with 1 as its only argument and handed to the base group
			' inside a Using block, so it is disposed when the block ends.
			Using doc As New Doc_ListeBouclesElectroniquesGaldeNia(1)
				MyBase.AddDocument(doc)
			End Using
		End Sub

		Public Overrides ReadOnly Property CodeModele As Integer
			Get
				Return 50901
			End Get
		End Property

		Public Overrides ReadOnly Property Titre As String
			Get
				Return "Bovins - Liste des boucles électroniques commandées"
			End Get
		End Property

		Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
			Get
				Return TypeDocEdit.DiversBovin
			End Get
		End Property

		Public Overrides ReadOnly Property Annees As AnneeCollection
			Get
				Return Annee.GetAnnees(2021)
			End Get
		End Property

		Public Overrides ReadOnly Property HasReedition As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property ShowInList As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property CodeOrganisme As String
			Get
				Return GaldeNiaGlobals.ServiceElevageSyroren
			End Get
		End Property
	End Class

End Namespace
