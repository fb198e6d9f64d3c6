' Defines the document group that prints the GdsQuarelia bovine contribution call for a year. The
' constructor passes the year to GrpBaseCotisation and registers two documents, the call and its
' Facultatif companion. The overridden properties give the group its model code, title, document
' type, year set, organisation and list visibility. The reminder group in the next file repeats
' all of this except the title.
Namespace Editions.GroupeDocuments.GdsQuarelia
    Friend NotInheritable Class Grp_CotisationBovineGdsQuarelia
        Inherits GrpBaseCotisation

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Documents are added in order, the main call before
            ' Doc_AppelCotisation_GdsQuarelia_Facultatif. Each instance is disposed when its Using
            ' block ends, right after AddDocument returns.
            Using doc As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia(1)
                MyBase.AddDocument(doc)
            End Using
            Using docFacultatif As New Documents.GdsQuarelia.Doc_AppelCotisation_GdsQuarelia_Facultatif(1)
                MyBase.AddDocument(docFacultatif)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 50101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation GDS"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        ''' <summary>
        ''' The same year set as the other GdsQuarelia groups.
        ''' </summary>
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
