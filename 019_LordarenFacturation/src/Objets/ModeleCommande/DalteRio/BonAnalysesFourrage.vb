' Order-form model for forage analyses. It performs no order-specific article update, and it links
' these invoices to the forage-analysis auto-debit notice and receipt types.
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.DalteRio
Public NotInheritable Class BonAnalysesFourrage
    Inherits ElevageDalteRioBonCommande

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        ' The invoice is not inspected; the same notice type is returned for any invoice.
        Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoAnalyseFourrage)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.DalteRio.RecuAnalyseFourrage)
    End Function
End Class
End Namespace
