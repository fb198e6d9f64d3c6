' Order form built on ElevageFenbeLorBonCommande that makes no article update of its own. It
' points invoices to the AvisPrelevementAutoApiculture and RecuApiculture editions.
Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonApicultureFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    ''' <summary>
    ''' Left empty: no article or total changes when articles of this order type are updated.
    ''' </summary>
    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoApiculture)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuApiculture)
    End Function
End Class
End Namespace
