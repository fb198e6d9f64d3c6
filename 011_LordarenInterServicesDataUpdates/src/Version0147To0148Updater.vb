Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Step 147 to 148. It clears the BellemexCleRdo and BellemexUserCreation links on every invoice
    ''' that is not of type 'O'.
    ''' </summary>
    Friend NotInheritable Class Version0147To0148Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 147, 148)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Retrait lien Bellemex sur les factures
            Enqueue("UPDATE dbo.FAC_FACTURE SET BellemexCleRdo=NULL WHERE TypeFacture<>'O';")
            ' Rows whose TypeFacture is NULL fail the <> 'O' test, so they keep their values.
            Enqueue("UPDATE dbo.FAC_FACTURE SET BellemexUserCreation=NULL WHERE TypeFacture<>'O';")
        End Sub
#End Region

    End Class
End Namespace
