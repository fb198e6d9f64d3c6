' Defines the direct-debit enrolment group for the regional chamber. It is built on GrpBaseTiers,
' unlike the amendment group, and its constructor adds three documents for the given year, each
' with one copy. Its settings are fixed values: the model code, the title, the GestionPrelAuto
' type, years from 2013 onward, reprinting allowed, hidden from the list, and the shared organisme
' code.
Imports GallaTor.Objets.References
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Editions.GroupeDocuments.FenbeLor
    ''' <summary>
    ''' Représente le <see cref="GroupeDocuments">groupe de documents</see> Adhesion de Prélèvement Automatique - Chambre de Région
    ''' </summary>
    Friend NotInheritable Class Grp_AdhesionPrelAuto : Inherits GrpBaseTiers

        ''' <summary>
        ''' Documents are added in this order: the enrolment document, the tiers authorisation
        ''' request, then the information sheet.
        ''' </summary>
        Public Sub New(annee As Annee)
            MyBase.New(annee)
            Using doc As New Documents.FenbeLor.Doc_AdhesionPrelevementAuto(1, annee)
                MyBase.AddDocument(doc)
            End Using
            Using doc1 As New Documents.FenbeLor.Doc_DemandeAutorisationPrelevementAuto_Tiers(1, annee)
                MyBase.AddDocument(doc1)
            End Using
            Using doc2 As New Documents.FenbeLor.Doc_Info_AdhesionPrelevementAuto(1, annee)
                MyBase.AddDocument(doc2)
            End Using
        End Sub

        ''' <summary>
        ''' Differs from the amendment group's 49106, which shares the same document type.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 49105
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ch. Reg. Als. - Adhesion Prélèvement Automatique"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.GestionPrelAuto
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                Return Annee.GetAnnees(2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Returns False, so the group is not offered in the list, unlike the bovine contribution
        ''' groups.
        ''' </summary>
        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property
    End Class
End Namespace
