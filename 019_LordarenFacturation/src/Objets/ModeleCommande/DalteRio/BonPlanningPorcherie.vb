' Pig planning order form for DalteRio. It keeps the inherited behaviour, makes no
' article-specific adjustment because its InternalMajArticleSpecifique is empty, and selects the
' pig direct-debit notice and receipt templates.
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.DalteRio

    Public NotInheritable Class BonPlanningPorcherie
        Inherits ElevageDalteRioBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub


        Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)
        End Sub

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.RecuPorcins)
        End Function

    End Class
End Namespace
