Imports Lordaren.Core.Data

Namespace Lordaren.Data
    Public NotInheritable Class NewBelterexIpg2DataWorker
        Inherits NewLordarenDataWorker

        Private Sub New()

        End Sub

        ''' <summary>
        ''' The Home site uses the DEV database and every other site the TEST one. The worker
        ''' comes from the shared cache, so repeated calls return the same worker.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As NewLordarenDataWorker
            Dim dbName As String
            Select Case LordarenSqlServerWorker.Contexte.Site
                Case Progs.Objets.Security.SiteExecProg.Home
                    dbName = "BELTEREX_IPG2_DEV"
                Case Else
                    dbName = "BELTEREX_IPG2_TEST"
            End Select

            Return NewLordarenDataWorker.NewInstance(dbName, LordarenDatabases.BelterexIpg2)
        End Function
    End Class
End Namespace
