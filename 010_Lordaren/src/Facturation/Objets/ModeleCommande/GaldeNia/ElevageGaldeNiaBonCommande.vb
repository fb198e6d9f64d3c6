' Shared base for these order forms: it hands the BonCommande to PublipostageBonCommande and fixes
' the cheque-return letter and title-detail editions, which subclasses inherit unless they
' override them.
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    Public MustInherit Class ElevageGaldeNiaBonCommande
        Inherits PublipostageBonCommande

        Protected Sub New(bon As BonCommande)
            MyBase.New(bon)
        End Sub

        Protected Overrides Function LoadRenvoiCheque(fact As Facture) As Type
            Return GetType(LettreRenvoiChequeGaldeNia)
        End Function

        Protected Overrides Function LoadDetailTitre(fact As Facture) As Type
            Return GetType(DetailTitre)
        End Function

    End Class
End Namespace
