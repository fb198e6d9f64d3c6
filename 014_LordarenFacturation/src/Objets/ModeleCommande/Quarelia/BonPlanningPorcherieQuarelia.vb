' Order form that adjusts no articles and adds no validation of its own. It only selects the
' AvisPrelevementAutoPorcins and RecuPorcins editions; the cheque-return letter and title detail
' come from ElevageQuareliaBonCommande.
Imports chc = Lordaren.Elevage.Objets.Belterex
Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    Public NotInheritable Class BonPlanningPorcherieQuarelia

        Inherits ElevageQuareliaBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        ''' <summary>
        ''' Empty, so quantities stay as entered.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As chf.Commande)
        End Sub

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.RecuPorcins)
        End Function

    End Class

End Namespace
