Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Base for the Quarelia livestock forms. It fixes the cheque-return letter and title detail;
    ''' subclasses choose the notice and receipt.
    ''' </summary>
    Public MustInherit Class ElevageQuareliaBonCommande

        Inherits PublipostageBonCommande

        Protected Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        Protected Overrides Function LoadRenvoiCheque(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia)
        End Function

        Protected Overrides Function LoadDetailTitre(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.DetailTitre)
        End Function

    End Class

End Namespace
