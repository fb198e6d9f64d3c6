Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Step from schema version 146 to 147. It only rewrites invoice status codes and leaves the
    ''' table structure as it is.
    ''' </summary>
    Friend NotInheritable Class Version0146To0147Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 146, 147)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Ajustements des statuts de facture
            Maj_StatutFacture()
            ' These statements do not test Statut. On the rows they match, they overwrite whatever
            ' status the MF rename left.
            Update_FactBellemex()
        End Sub
#End Region

#Region "Mise à jour de la table FAC_FACTURE du statut MF"
        Private Sub Maj_StatutFacture()
            ' Renommage du statut "MF" en "AF" dans FAC_FACTURE
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='AF' WHERE Statut='MF';")

            ' Renommage du statut "MF" en "AF" dans REF_DIVERS
            Enqueue("UPDATE dbo.REF_DIVERS SET ValRef='AF' WHERE ValRef='MF' AND CodeRef='FASTAC';")
            ' Only the FASTAC and FASTAL reference lists are renamed. Any other CodeRef that holds
            ' 'MF' keeps it.
            Enqueue("UPDATE dbo.REF_DIVERS SET ValRef='AF' WHERE ValRef='MF' AND CodeRef='FASTAL';")
        End Sub
#End Region

#Region "Ajustement du statut pour les factures Bellemex"
        ''' <summary>
        ''' Only non-cancelled type 'O' invoices with NetTtc above zero are touched. The four
        ''' conditions are disjoint, so the order of the statements does not change the result.
        ''' </summary>
        Private Sub Update_FactBellemex()
            ' Sur les factures Bellemex en statut AF qui ont été marquées comme mises en facturation, on passe au nouveau statut "AO"
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='AF' WHERE TypeFacture='O' AND Annule=0 AND NetTtc>0 AND DtMiseEnFact IS NULL;")
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='AO' WHERE TypeFacture='O' AND Annule=0 AND NetTtc>0 AND DtMiseEnFact IS NOT NULL AND BellemexCleRdo IS NULL;")
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='AO' WHERE TypeFacture='O' AND Annule=0 AND NetTtc>0 AND DtMiseEnFact IS NOT NULL AND BellemexCleRdo IS NOT NULL AND CdDemandeFact IS NULL;")

            ' Sur les factures Bellemex en statut MF qui ont été enregistrées dans BELLEMEX : passage au nouveau statut "XO"
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='XO' WHERE TypeFacture='O' AND Annule=0 AND NetTtc>0 AND DtMiseEnFact IS NOT NULL AND BellemexCleRdo IS NOT NULL AND CdDemandeFact IS NOT NULL;")
        End Sub
#End Region
    End Class
End Namespace
