' Corrects single invoice records as the data update from version 63 to 64. The constructor gives
' the base updater a data worker, a checker and both version numbers, and FillSqlCommands queues
' fixed UPDATE statements keyed by invoice or order id.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0063To0064Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 63, 64)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' AnneeTitre is written as a quoted text value, while NumTitre below is numeric.
            MyBase.Enqueue("UPDATE dbo.FAC_FACTURE SET AnneeTitre='07' WHERE IdFacture=13410;")
            MyBase.Enqueue("UPDATE dbo.FAC_FACTURE SET NumTitre=920 WHERE IdFacture=45195;")

            ' The amounts agree with each other: 25 before tax plus 4.9 tax gives 29.9, which is
            ' also the paid total and the payment amount set below.
            MyBase.Enqueue("UPDATE dbo.FAC_FACTURE SET BrutHT=25, BrutTVA=4.9, BrutTTC=29.9, NetHT=25, NetTVA=4.9, NetTTC=29.9, TotalPaye=29.9  WHERE IdFacture=22104;")
            MyBase.Enqueue("UPDATE dbo.FAC_ARTICLE SET CdTarifArticle=80 WHERE CdFacture=22104;")
            ' Order 6191 is updated together with invoice 22104, as order 6192 is with invoice
            ' 22105 below.
            MyBase.Enqueue("UPDATE dbo.FAC_CDE_ARTICLE SET CdTarifArticle=80 WHERE CdCommande=6191;")
            MyBase.Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=29.9 WHERE CdFacture=22104;")

            MyBase.Enqueue("UPDATE dbo.FAC_FACTURE SET BrutHT=25, BrutTVA=4.9, BrutTTC=29.9, NetHT=25, NetTVA=4.9, NetTTC=29.9, TotalPaye=29.9  WHERE IdFacture=22105;")
            MyBase.Enqueue("UPDATE dbo.FAC_ARTICLE SET CdTarifArticle=80 WHERE CdFacture=22105;")
            MyBase.Enqueue("UPDATE dbo.FAC_CDE_ARTICLE SET CdTarifArticle=80 WHERE CdCommande=6192;")
            MyBase.Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye=29.9 WHERE CdFacture=22105;")

            MyBase.Enqueue("UPDATE dbo.FAC_FACTURE SET NumTitre=1366 WHERE IdFacture=24532;")

        End Sub

    End Class

End Namespace
