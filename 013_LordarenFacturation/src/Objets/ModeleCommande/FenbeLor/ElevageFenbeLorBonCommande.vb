' Shared base for the FenbeLor livestock order forms. It passes the BonCommande to
' PublipostageBonCommande and supplies the cheque return letter and title detail templates, which
' every subclass shown here inherits unchanged.
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.FenbeLor

    Public MustInherit Class ElevageFenbeLorBonCommande
        Inherits PublipostageBonCommande

        Protected Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub


#Region " Publipostage "

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.LettreRenvoiChequeFenbeLor)
        End Function

        Protected Overrides Function LoadDetailTitre(fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.DetailTitre)
        End Function
#End Region

    End Class

End Namespace
