Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.QuareliaVolaille

Namespace Editions.GroupeDocuments.QuareliaVolaille

	''' <summary>
	''' Rappel de cotisation atm volaille Label Rouge pour les cotisations non payées (2010)
	''' </summary>
	Friend NotInheritable Class Grp_CotisationAtmVolailleLabel_Rappel : Inherits GrpBaseCotisation

		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)

			' Only 2010 adds a document, so any other year leaves the group empty. Annees below
			' offers 2010 alone, which matches this.
			Select Case annee
				Case 2010
					' This is the same document class as the non-Label reminder, which passes
					' NumeroModeleDocument.Aucun where this one passes Doc02.
					Using document As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.Doc02)
						Me.AddDocument(document)
					End Using
			End Select
		End Sub
		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 30102
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Volailles - Cotisation ATM Label - Rappel"
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.AppelCotisationVolaille
			End Get
		End Property
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				Return Annee.GetAnnees(2010, 2010)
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
				' The poultry organisation owns this group, not ServiceElevageQuarelia like the
				' direct-debit and bovine groups.
				Return Elevage.QuareliaGlobals.QuareliaVolaille
			End Get
		End Property
	End Class
End Namespace
