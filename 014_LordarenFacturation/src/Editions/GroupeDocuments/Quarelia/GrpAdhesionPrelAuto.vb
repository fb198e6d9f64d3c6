' Two direct-debit enrolment groups owned by ServiceElevageQuarelia: one for the first enrolment
' and one for an amendment to it. Each constructor passes the year to its base and then adds three
' documents in a fixed order: a main form, an authorisation request and an information sheet. The
' order of the AddDocument calls sets the order of the documents in the group. Both groups are
' hidden from the list, allow reprinting, offer the years 2010 to 2013 and share the
' GestionPrelAuto document type. They differ by base class, model code, title and the documents
' they add.
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Editions.GroupeDocuments.Quarelia

	''' <summary>
	''' adhesion prelevement automatique pour les organismes d'Quarelia
	''' </summary>
	Friend NotInheritable Class Grp_AdhesionPrelAuto : Inherits GrpBaseTiers
		''' <summary>
		''' Unlike the amendment group, this one derives from GrpBaseTiers, and its authorisation
		''' request is the _Tiers variant.
		''' </summary>
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
			Using document As New Doc_AdhesionPrelevementAuto(1)
				Me.AddDocument(document)
			End Using
			Using document As New Doc_DemandeAutorisationPrelevementAuto_Tiers(1)
				Me.AddDocument(document)
			End Using
			Using document As New Doc_Info_AdhesionPrelevementAuto(1)
				Me.AddDocument(document)
			End Using
		End Sub
		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 29105
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Ch. Reg. - Adhesion Prélèvement Automatique"
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.GestionPrelAuto
			End Get
		End Property
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				' Starts at 2010, one year later than the direct-debit notice groups, which cover
				' 2009 to 2013.
				Return Annee.GetAnnees(2010, 2013)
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
	End Class

	''' <summary>
	''' Avenant à adhesion prelevement automatique pour les organismes d'Quarelia
	''' </summary>
	Friend NotInheritable Class Grp_AvenantPrelAuto : Inherits GrpBaseAdhesionPrelAuto

		''' <summary>
		''' The GrpBaseAdhesionPrelAuto constructor runs first with the year, before the three
		''' amendment documents below are added.
		''' </summary>
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
			Using document As New Doc_AvenantPrelevementAuto(1)
				Me.AddDocument(document)
			End Using
			' This authorisation request is the _AdhPrelAuto variant and takes a second argument,
			' True, which the enrolment group's _Tiers variant does not take.
			Using document As New Doc_DemandeAutorisationPrelevementAuto_AdhPrelAuto(1, True)
				Me.AddDocument(document)
			End Using
			Using document As New Doc_Info_AvenantPrelevementAuto(1)
				Me.AddDocument(document)
			End Using
		End Sub
		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 29106
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Ch. Reg. - Avenant à l'adhesion Prélèvement Automatique"
			End Get
		End Property
		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.GestionPrelAuto
			End Get
		End Property
		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				Return Annee.GetAnnees(2010, 2013)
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
	End Class

End Namespace
