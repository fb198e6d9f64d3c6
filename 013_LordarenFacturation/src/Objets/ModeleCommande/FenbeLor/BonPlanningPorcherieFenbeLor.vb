' Builds the FenbeLor pig-housing planning order form from a BonCommande. It adds no per-article
' adjustment and uses the pig templates for direct debit notices and receipts.
Imports Lordaren.Elevage.Objets.Belterex

Namespace Objets.ModeleCommande.FenbeLor

    Public NotInheritable Class BonPlanningPorcherieFenbeLor
        Inherits ElevageFenbeLorBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub


        ''' <summary>
        ''' This override is empty, so changes to an order's articles trigger no totals
        ''' recalculation or update notification from this form.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        End Sub

#Region " Publipostage "

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.RecuPorcins)
        End Function

#End Region

    End Class

End Namespace
