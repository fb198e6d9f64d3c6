' Builds the yearly cattle contribution-call group owned by ServiceElevageQuarelia. The
' constructor picks the set of documents for the given year and adds them in the order they will
' appear. The read-only properties describe the group to the edition manager. Only the years 2009
' to 2013 are handled, matching Annees, and any other year makes the constructor throw. Unlike the
' direct-debit groups, this group is shown in the list, and reprinting is enabled.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets, Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents.Quarelia

Namespace Editions.GroupeDocuments.Quarelia

	''' <summary>
	''' Groupe de cotisation bovine
	''' </summary>
	Friend NotInheritable Class Grp_CotisationBovine : Inherits GrpBaseCotisation

		''' <summary>
		''' Constructeur de la classe
		''' </summary>
		''' <param name="annee">annee</param>
		Public Sub New(ByVal annee As Annee)
			' The base constructor runs first with the year, and only then are the documents for
			' that year chosen by the cases below.
			MyBase.New(annee)
			' Each case adds a different number of documents: 10 for 2009, 7 for 2010, 2 for 2011,
			' and 3 each for 2012 and 2013.
			Select Case annee
				' For 2009, each document type comes in numbered variants: the four letters and
				' four recaps use Doc01 to Doc04, and the two calls use Doc01 and Doc02.
				Case 2009
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc01)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc02)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc03)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc04)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc01)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc02)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc03)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Doc04)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Doc01)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Doc02)
						Me.AddDocument(document)
					End Using
				' From 2010, the letter and the recap are built without a model number. The call
				' continues the numbering with Doc03, and four payment-method and direct-debit
				' enrolment documents follow.
				Case 2010
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Recap_Cotis_Bovine_Quarelia(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Doc03)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Cotis_ModaliteChequeVirement(1)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Cotis_ModalitePrelevementAuto(1)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Cotis_AdhesionPrelevementAuto(1)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_Cotis_DemandeAutorisationPrelevementAuto(1)
						Me.AddDocument(document)
					End Using
				' From 2011, the recap is no longer added, and the call is built with
				' NumeroModeleDocument.Aucun.
				Case 2011
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Aucun)
						Me.AddDocument(document)
					End Using
				' 2012 and 2013 add the same three documents, and the ones that take a year
				' receive that year.
				Case 2012
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_DetailRefacturationBoucleElecBovin(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Aucun)
						Me.AddDocument(document)
					End Using
				Case 2013
					Using document As New Doc_Lettre_Cotis_Bovine_Quarelia(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_DetailRefacturationBoucleElecBovin(1, annee)
						Me.AddDocument(document)
					End Using
					Using document As New Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Aucun)
						Me.AddDocument(document)
					End Using
				' Any year outside 2009 to 2013 stops construction here, and the message shows the
				' year through Notation4Chiffres.
				Case Else
					Throw New InvalidOperationException(
						"L'année {0} n'est pas gérée dans les appels de cotisation bovine.".ToFormatInvariant(annee.Notation4Chiffres))
			End Select
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 20101
			End Get
		End Property

		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Bovins - Appel Cotisation Annuelle"
			End Get
		End Property

		Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
			Get
				Return TypeDocEdit.AppelCotisationBovin
			End Get
		End Property

		Public Overrides ReadOnly Property Annees() As AnneeCollection
			Get
				' Keep this range in step with the Select Case in the constructor: a year offered
				' here but missing from the cases would throw when the group is built.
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

		''' <summary>
		''' True here, while the direct-debit notice and enrolment groups return False.
		''' </summary>
		Public Overrides ReadOnly Property ShowInList() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property CodeOrganisme() As String
			Get
				Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
			End Get
		End Property
	End Class

End Namespace
