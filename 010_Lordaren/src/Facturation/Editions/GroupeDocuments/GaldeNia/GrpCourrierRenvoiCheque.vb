Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.GaldeNia

Namespace Facturation.Editions.GroupeDocuments.GaldeNia

    ''' <summary>
    ''' Cheque return letter: the order letter and the contribution letter, each of which prints
    ''' only for the invoices of its kind.
    ''' </summary>
    Friend NotInheritable Class GrpCourrierRenvoiCheque
        Inherits GrpBaseFactureGaldeNia

        Public Sub New(annee As Annee)
            MyBase.New(annee)
            ' The order letter is added before the contribution letter, and both are built with
            ' the argument 1. End Using calls Dispose on each document as soon as AddDocument
            ' returns.
            Using commande As New Doc_Lettre_Renvoi_ChequeGaldeNia_Commande(1)
                AddDocument(commande)
            End Using
            Using cotisation As New Doc_Lettre_Renvoi_ChequeGaldeNia_Cotisation(1)
                AddDocument(cotisation)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Ties this group to the RenvoiChequeGaldeNia mail-merge model rather than to the
                ' title-detail model used by GrpDetailTitre.
                Return IdPublipostage.RenvoiChequeGaldeNia
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "GaldeNia - Courrier Renvoi Chèque"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' The cheque-return type sets this group apart from GrpDetailTitre, which shares
                ' the same base and year range.
                Return TypeDocEdit.RenvoiCheque
            End Get
        End Property

    End Class

End Namespace
