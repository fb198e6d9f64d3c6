' Order-form model for pig technical support. It performs no order-specific article update, and it
' maps its invoices to the miscellaneous auto-debit notice and receipt types.
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.DalteRio
Public NotInheritable Class BonAppuiTechPorcs
    Inherits ElevageDalteRioBonCommande

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        ' The invoice is not inspected; the miscellaneous types are used for every invoice.
        Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoDivers)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.DalteRio.RecuDivers)
    End Function
End Class
End Namespace
