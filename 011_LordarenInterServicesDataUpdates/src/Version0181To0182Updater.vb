' Moves InterServicesData from 181 to 182 by adding the status 'AC' to the two status lists that
' V_FAC_FACTURE joins, FASTAC and FASTAL.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    '''<summary>
    ''' Updater de version de la base InterServiceData :
    '''   Passage de la version 0.18.1 à la version 0.18.2
    '''</summary>
    Friend NotInheritable Class Version0181To0182Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 181, 182)
        End Sub

#End Region

#Region "Private methods"

        Protected Overrides Sub FillSqlCommands()
            ' Both rows are needed, because V_FAC_FACTURE inner-joins Statut to each list. An
            ' invoice with Statut 'AC' stays hidden there until both rows exist.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','AC','CIE annulée');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','AC','CIE annulée suite transfert à l''ATM');")
        End Sub

#End Region

    End Class

End Namespace
