Imports Lordaren.Core.Data

Namespace Lordaren.Data
    Public NotInheritable Class NewBelterexCpbDataWorker
        Inherits NewLordarenDataWorker

        Private Sub New()

        End Sub

        ''' <summary>
        ''' The Home site uses the DEV database and every other site the TEST one. The worker
        ''' comes from the shared cache in NewLordarenDataWorker.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As NewLordarenDataWorker
            Dim dbName As String
            Select Case LordarenSqlServerWorker.Contexte.Site
                Case Progs.Objets.Security.SiteExecProg.Home
                    dbName = "BELTEREX_CPB_DEV"
                Case Else
                    dbName = "BELTEREX_CPB_TEST"
            End Select

            Return NewLordarenDataWorker.NewInstance(dbName, LordarenDatabases.BelterexCpb)
        End Function
    End Class
End Namespace
