Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    ''' <summary>
    ''' Pig order form for a manufacturer, per its title. One document, which receives the year,
    ''' unlike the invoice-group documents.
    ''' </summary>
    Friend NotInheritable Class GrpPorcinBonCommandeChevillot
        Inherits GrpBaseCommande


        ''' <summary>
        ''' Forwards the year to GrpBaseCommande, then builds one order-form document for that same
        ''' year and adds it. The Using block disposes d when the block ends, even if AddDocument
        ''' throws, so what the group keeps after that depends on AddDocument.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            Using d As New Doc_BonCommandePorcsChevillot(1, annee)
                Me.AddDocument(d)
            End Using
        End Sub

        ''' <summary>
        ''' Returns a fixed literal that never changes with the year passed to the constructor.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 2201
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Porcs - Bon de commande fabricant - Chevillot"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeFabricant
            End Get
        End Property

        ''' <summary>
        ''' The years come from Annee.GetAnnees(2007, 2008) rather than from the constructor's year;
        ''' whether both bounds are included is up to that method.
        ''' </summary>
        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                Return Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        ''' <summary>
        ''' Returns True unconditionally, whatever the year or document.
        ''' </summary>
        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                ' Kept out of the list like the other order and invoice groups.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The code is read from the shared DalteRioGlobals value, so changing that value also
        ''' changes what this group reports.
        ''' </summary>
        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

    End Class

End Namespace
