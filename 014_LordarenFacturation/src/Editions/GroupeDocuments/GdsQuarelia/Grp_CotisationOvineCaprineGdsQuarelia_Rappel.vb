' Defines the reminder counterpart of the Ovins/Caprins GdsQuarelia contribution group. The
' constructor forwards the year to GrpBaseCotisation and adds the same call and Facultatif
' documents as the first call. All overrides match Grp_CotisationOvineCaprineGdsQuarelia except
' Titre. The two classes must change together to stay consistent on documents, years and
' organisation.
Namespace Editions.GroupeDocuments.GdsQuarelia
    Friend NotInheritable Class Grp_CotisationOvineCaprineGdsQuarelia_Rappel
        Inherits GrpBaseCotisation

        Public Sub New(ByVal an As GallaTor.Objets.References.Annee)
            MyBase.New(an)

            ' The main document is added before the Facultatif one. Each is disposed when its
            ' Using block ends, just after AddDocument returns.
            Using doc As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia(1)
                MyBase.AddDocument(doc)
            End Using
            Using docFacultatif As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia_Facultatif(1)
                MyBase.AddDocument(docFacultatif)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Shared with Grp_CotisationOvineCaprineGdsQuarelia; the title is the only property
                ' that tells them apart.
                Return 51101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Ovins/Caprins - Cotisation GDS - Rappel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                ' Same AppelCotisationOC type as the first Ovins/Caprins call. The bovine pair
                ' uses AppelCotisationBovin instead.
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
