Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.GaldeNia

Namespace Facturation.Editions.GroupeDocuments.GaldeNia

    ''' <summary>Service copy of the invoice behind a title.</summary>
    Friend NotInheritable Class GrpDetailTitre
        Inherits GrpBaseFactureGaldeNia

        Public Sub New(annee As Annee)
            MyBase.New(annee)
            ' This group holds a single document built with the argument 1. End Using disposes it
            ' once AddDocument returns.
            Using detail As New Doc_DetailTitreGaldeNia(1)
                AddDocument(detail)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' DetailTitre publication builds this group, and this code links it to the
                ' DetailTitreGaldeNia mail-merge model.
                Return IdPublipostage.DetailTitreGaldeNia
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "GaldeNia - Detail facture suite titre (usage exclusif du service)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.DetailTitre
            End Get
        End Property

    End Class

End Namespace
