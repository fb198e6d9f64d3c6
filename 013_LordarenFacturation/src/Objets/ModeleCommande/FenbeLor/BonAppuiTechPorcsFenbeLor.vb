' Order form built on ElevageFenbeLorBonCommande that makes no article update of its own. It uses
' the AvisPrelevementAutoAppuiTechnique and RecuAppuiTechnique editions, which it shares with
' BonAppuiTechOvinsFenbeLor.
Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonAppuiTechPorcsFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoAppuiTechnique)
    End Function

    ''' <summary>
    ''' fact is ignored, so the same receipt type is returned for any invoice.
    ''' </summary>
    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuAppuiTechnique)
    End Function
End Class
End Namespace
