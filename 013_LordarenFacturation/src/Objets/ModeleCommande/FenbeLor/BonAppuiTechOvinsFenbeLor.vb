' Order form built on ElevageFenbeLorBonCommande that makes no article update of its own. It uses
' the AvisPrelevementAutoAppuiTechnique and RecuAppuiTechnique editions, which it shares with
' BonAppuiTechPorcsFenbeLor.
Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonAppuiTechOvinsFenbeLor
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
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoAppuiTechnique)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuAppuiTechnique)
    End Function
End Class
End Namespace
