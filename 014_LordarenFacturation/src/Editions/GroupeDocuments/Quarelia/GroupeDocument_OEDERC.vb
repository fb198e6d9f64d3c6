Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.Quarelia
Imports Lordaren.Facturation.Objets

Namespace Editions.GroupeDocuments.Quarelia

	''' <summary>
	''' This is the shared base for direct-debit notice groups. Every subclass gets these two
	''' documents, years 2009 to 2013, list hiding, ServiceElevageQuarelia ownership and the notice
	''' type.
	''' </summary>
	Friend MustInherit Class Grp_BaseAvisPrelevementAuto : Inherits GrpBaseFacture
		Protected Sub New(ByVal annee As Annee)
			MyBase.New(annee)
			' The notice document is added before its Remise counterpart, and both are added for
			' every year.
			Using document As New Doc_AvisPrelevementAuto(1)
				Me.AddDocument(document)
			End Using
			Using document As New Doc_AvisPrelevementAuto_Remise(1)
				Me.AddDocument(document)
			End Using
		End Sub
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				Return Annee.GetAnnees(2009, 2013)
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
				Return False
			End Get
		End Property
		Public Overrides ReadOnly Property CodeOrganisme() As String
			Get
				Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.AvisPrelevement
			End Get
		End Property

	End Class


	''' <summary>
	''' The receipt base has the same years, owner and list setting as the notice base, but holds a
	''' single Doc_Recu and has type Recu.
	''' </summary>
	Friend MustInherit Class Grp_BaseRecu : Inherits GrpBaseFacture
		Protected Sub New(ByVal annee As Annee)
			MyBase.New(annee)
			Using document As New Doc_Recu(1)
				Me.AddDocument(document)
			End Using
		End Sub
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				Return Annee.GetAnnees(2009, 2013)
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
				Return False
			End Get
		End Property
		Public Overrides ReadOnly Property CodeOrganisme() As String
			Get
				Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.Recu
			End Get
		End Property
	End Class

End Namespace
