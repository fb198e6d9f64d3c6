' Defines an order-form group for the Quarelia breeding service for a year. It derives from
' GrpBaseCommande and adds one order document built with both the argument 1 and the year. It
' overrides title, model code, document type, a bounded year set, organisation and list
' visibility.
Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_PorcinBonCommandeChevillot
        Inherits GrpBaseCommande

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Unlike the GdsQuarelia documents, this one also receives the year in its
            ' constructor. It is disposed when the Using block ends, after AddDocument returns.
            Using doc As New Documents.Quarelia.Doc_BonCommandePorcsChevillot(1, annee)
                MyBase.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Porcs - Bon de commande fabricant - Chevillot"
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 22201
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeFabricant
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
            Get
                ' Two-argument GetAnnees(2009, 2013), whereas the GdsQuarelia groups pass only
                ' 2015.
                Return GallaTor.Objets.References.Annee.GetAnnees(2009, 2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                ' Hidden from the list even though reprinting stays enabled.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

    End Class
End Namespace
