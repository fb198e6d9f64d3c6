Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Met à jour la base de données sans la toucher.
    ''' </summary>
    Friend NotInheritable Class SimpleVersionUpdater
        Inherits BaseSqlServerUpdater

#Region "Constructeur"
        ''' <summary>
        ''' Queues no SQL, so the step consists only of the oldVersion and newVersion given here;
        ''' the callers pass consecutive numbers, such as 7 and 8.
        ''' </summary>
        Public Sub New(ByVal oldVersion As Integer, ByVal newVersion As Integer)
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker(), oldVersion, newVersion)
        End Sub
#End Region

        ''' <summary>
        ''' Fournit les commandes SQL nécessaires pour mettre à jour
        ''' la base de données d'un niveau de révision à l'autre.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

        End Sub

    End Class
End Namespace
