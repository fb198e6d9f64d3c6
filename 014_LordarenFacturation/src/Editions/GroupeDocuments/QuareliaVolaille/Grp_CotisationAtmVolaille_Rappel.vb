Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.QuareliaVolaille

Namespace Editions.GroupeDocuments.QuareliaVolaille

	''' <summary>
	''' Rappel de cotisation atm volaille pour les cotisations non payées
	''' </summary>
	Friend NotInheritable Class Grp_CotisationAtmVolaille_Rappel : Inherits GrpBaseCotisation

		Public Sub New(ByVal annee As Annee)
			MyBase.new(annee)

			'a partir de 2012, ny a plus de différence entre le label rouge et les autres volailles. donc on ne fait plus que un modèle de document
			If annee > 2011 Then
				' This passes NumeroModeleDocument.Aucun, where the 2010 Label reminder passes
				' Doc02 to the same document class.
				Using document As New Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.Aucun)
					Me.AddDocument(document)
				End Using
			End If

		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 30103
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Volailles - Cotisation ATM - Rappel"
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.AppelCotisationVolaille
			End Get
		End Property
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				' This is called with one year, unlike the start/end ranges elsewhere, and starts
				' at 2012, the first year that gets a document from the constructor above.
				Return Annee.GetAnnees(2012)
			End Get
		End Property
		''' <summary>
		''' Indique que le gestionnaire d'édition permet de réimprimer les documents
		''' </summary>
		Public Overrides ReadOnly Property HasReedition() As Boolean
			Get
				Return True
			End Get
		End Property
		Public Overrides ReadOnly Property ShowInList() As Boolean
			Get
				Return True
			End Get
		End Property
		Public Overrides ReadOnly Property CodeOrganisme() As String
			Get
				Return Elevage.QuareliaGlobals.QuareliaVolaille
			End Get
		End Property

	End Class

End Namespace
