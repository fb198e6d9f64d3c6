' Defines the GdsQuarelia cheque-return letter group for a year. It derives from GrpBaseFacture
' rather than GrpBaseCotisation and registers a single Doc_LettreRenvoiCheque_GdsQuarelia
' document. It overrides the model code, title, type, year set, organisation and visibility.
Namespace Editions.GroupeDocuments.GdsQuarelia
    Friend NotInheritable Class Grp_CourrierRenvoiChequeGdsQuarelia
        Inherits GrpBaseFacture

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Only one document is added, and it is disposed as soon as AddDocument returns. There
            ' is no Facultatif companion as in the contribution groups.
            Using doc As New Documents.GdsQuarelia.Doc_LettreRenvoiCheque_GdsQuarelia(1)
                MyBase.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Keeps the five-digit form of the other GdsQuarelia codes while staying distinct
                ' from the call codes 50101 and 51101.
                Return 59101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "GDS Quarelia - Courrier Renvoi Chèque"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                ' Typed RenvoiCheque, not a contribution call, even though it belongs to the GdsQuarelia
                ' organisation.
                Return TypeDocEdit.RenvoiCheque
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
                ' Hidden from the list, unlike the GdsQuarelia call and reminder groups.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Lordaren.Elevage.QuareliaGlobals.GdsQuarelia
            End Get
        End Property

    End Class
End Namespace
