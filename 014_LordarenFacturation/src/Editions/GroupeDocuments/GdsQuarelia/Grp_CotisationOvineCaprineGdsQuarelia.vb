' Defines the GdsQuarelia Ovins/Caprins contribution call group for a year, built the same way as
' the bovine group. The constructor forwards the year to GrpBaseCotisation and adds the call
' document followed by its Facultatif companion. The overrides supply the model code, title,
' document type, year set, organisation and visibility.
Namespace Editions.GroupeDocuments.GdsQuarelia
    Friend NotInheritable Class Grp_CotisationOvineCaprineGdsQuarelia
        Inherits GrpBaseCotisation

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Same document pair and order as the bovine groups. Only the model code, title and
            ' document type set this group apart from them.
            Using doc As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia(1)
                MyBase.AddDocument(doc)
            End Using
            Using docFacultatif As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia_Facultatif(1)
                MyBase.AddDocument(docFacultatif)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Distinct from the bovine code 50101, which keeps the two species' groups apart.
                Return 51101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Ovins/Caprins - Cotisation GDS"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationOC
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
            Get
                Return GallaTor.Objets.References.Annee.GetAnnees(2015)
            End Get
        End Property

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
                Return Lordaren.Elevage.QuareliaGlobals.GdsQuarelia
            End Get
        End Property

    End Class
End Namespace
