Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets.ModeleCommande

Namespace Objets.ModeleCommande.DalteRio

    ''' <summary>
    ''' Base for the DalteRio livestock order forms. It fixes the cheque return letter and title
    ''' detail shared by all of them; subclasses supply the other templates.
    ''' </summary>
    Public MustInherit Class ElevageDalteRioBonCommande
        Inherits PublipostageBonCommande

        Protected Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

        Protected Overrides Function LoadRenvoiCheque(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.LettreRenvoiCheque)
        End Function

        Protected Overrides Function LoadDetailTitre(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.DetailTitre)
        End Function

    End Class

End Namespace
