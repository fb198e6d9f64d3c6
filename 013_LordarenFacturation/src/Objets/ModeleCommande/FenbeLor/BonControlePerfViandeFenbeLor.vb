' Order form built on ElevageFenbeLorBonCommande that makes no article update of its own. It
' points invoices to the AvisPrelevementAutoControlePerfViande and RecuControlePerfViande
' editions.
Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonControlePerfViandeFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    ''' <summary>
    ''' fact is not read, so every invoice gets the same edition type.
    ''' </summary>
    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoControlePerfViande)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuControlePerfViande)
    End Function
End Class
End Namespace
