' Defines two invoice-side document groups on GrpBaseFacture for the ServiceElevage67 organism.
' Each adds one document whatever the year, and the year only goes to the base constructor. Both
' allow reprinting and both are kept out of the list. They differ in model code, title, document
' type and year span.
Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    Friend NotInheritable Class GrpCourrierRenvoiCheque
        Inherits GrpBaseFacture


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' No year test: the returned-cheque letter is the only document, whatever the year.
            Using d As New Doc_Lettre_Renvoi_Cheque(1)
                Me.AddDocument(d)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 9103
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "EDE - Courrier Renvoi Chèque"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.RenvoiCheque
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                ' Offered for 2007–2009, one year shorter than the detail group below.
                Return Annee.GetAnnees(2007, 2009)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                ' False keeps the group out of the list, while HasReedition still returns True.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

    End Class


    Friend NotInheritable Class GrpDetailTitre
        Inherits GrpBaseFacture


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Same single-document pattern; the only document is the invoice detail.
            Using d As New Doc_DetailTitre(1)
                Me.AddDocument(d)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 9102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Detail facture suite titre (usage exclusif du service)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                ' Typed DetailTitre, whereas the cheque letter is typed RenvoiCheque.
                Return TypeDocEdit.DetailTitre
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                ' Starts at 2006, one year earlier than the cheque group.
                Return Annee.GetAnnees(2006, 2009)
            End Get
        End Property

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
                Return Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

    End Class

End Namespace
