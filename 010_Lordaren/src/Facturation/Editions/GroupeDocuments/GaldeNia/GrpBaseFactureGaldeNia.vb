Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments

Namespace Facturation.Editions.GroupeDocuments.GaldeNia

    ''' <summary>
    ''' Invoice group of the GaldeNia service, printed from 2016: reprinted from the history, not
    ''' offered in the list of documents.
    ''' </summary>
    Friend MustInherit Class GrpBaseFactureGaldeNia
        Inherits GrpBaseFacture

        ''' <summary>
        ''' Protected in a MustInherit class, so only derived groups such as GrpCourrierRenvoiCheque
        ''' and GrpDetailTitre build it, passing their year straight to GrpBaseFacture.
        ''' </summary>
        Protected Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Neither derived group overrides Annees, so both cover the same years that
                ' Annee.GetAnnees(2016) returns.
                Return Annee.GetAnnees(2016)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                ' Every derived group reports this one organisme code, so their editions are all
                ' filed under the same service.
                Return Elevage.GaldeNiaGlobals.ServiceElevageSyroren
            End Get
        End Property

    End Class

End Namespace
