' Defines the direct-debit amendment group for the regional chamber, built on
' GrpBaseAdhesionPrelAuto rather than GrpBaseTiers. Its constructor adds three one-copy documents
' for the year. It reuses the enrolment group's settings for type, years, reprinting, visibility
' and organisme code, and differs from it in model code and title.
Imports GallaTor.Objets.References
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets


Namespace Editions.GroupeDocuments.FenbeLor
    ''' <summary>
    ''' Représente le <see cref="GroupeDocuments">groupe de documents</see> Avenant Adhesion de Prélèvement Automatique - Chambre de Région
    ''' </summary>
    Friend NotInheritable Class Grp_AvenantPrelAuto : Inherits GrpBaseAdhesionPrelAuto

        ''' <summary>
        ''' Documents are added in this order: the amendment, the authorisation request (its third
        ''' argument is True), then the information sheet.
        ''' </summary>
        Public Sub New(annee As Annee)
            MyBase.New(annee)
            Using doc As New Documents.FenbeLor.Doc_AvenantPrelevementAutoFenbeLor(1, annee)
                MyBase.AddDocument(doc)
            End Using
            Using doc1 As New Documents.FenbeLor.Doc_DemandeAutorisationPrelevementAuto_AdhPrelAuto(1, annee, True)
                MyBase.AddDocument(doc1)
            End Using
            Using doc2 As New Documents.FenbeLor.Doc_Info_AvenantPrelevementAuto(1, annee)
                MyBase.AddDocument(doc2)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 49106
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ch. Reg. Als. - Avenant à l'adhesion Prélèvement Automatique"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.GestionPrelAuto
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Only a start year is given, so the group covers 2013 and the years after it,
                ' like the enrolment group.
                Return Annee.GetAnnees(2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Kept out of the list, as with the enrolment group.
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
