' Supplies a single shared connection worker for the EDE SQL Server database, and a checker that
' validates that database against a version string held in the resources. The checker's
' constructor gets its worker through NewInstance rather than building its own. NewInstance caches
' one worker under a lock. It replaces that worker whenever the current context's server or the
' database name no longer matches the cached instance.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Elevage.Data

Namespace Elevage.Data

    ''' <summary>Effectue les tests sur la base de données EDE</summary>
    Public NotInheritable Class EdeDataChecker
        Inherits BaseDatabaseChecker(Of EdeDataWorker)

#Region " Constructeurs "

        ''' <summary>
        ''' Hands the base checker the shared EDE worker and the expected version read from the
        ''' resources.
        ''' </summary>
        Public Sub New()

            MyBase.New(EdeDataWorker.NewInstance(), My.Resources.EdeDatabaseVersion)

        End Sub

#End Region ' Constructeurs

    End Class

    <DebuggerStepThrough()>
    Public NotInheritable Class EdeDataWorker
        Inherits Core.Data.LordarenSqlServerWorker

#Region " Constantes "

        ''' <summary>
        ''' Cached worker returned by NewInstance; it is replaced, not modified, when the target
        ''' server or database changes.
        ''' </summary>
        Private Shared _Instance As EdeDataWorker = Nothing
        ''' <summary>
        ''' Serialises NewInstance so that concurrent callers cannot each build a worker or read a
        ''' half-replaced cache.
        ''' </summary>
        Private Shared ReadOnly _Mylock As New Object

#End Region ' Constantes

#Region " Consructeurs "

        Private Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String)

            MyBase.New(sCnxString, sDatabaseName)

        End Sub

#End Region ' Constructeurs

#Region " Méthodes "

        ''' <summary>
        ''' Gives the base worker the resource-held name of the property that records the database
        ''' version.
        ''' </summary>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String

            Return My.Resources.DatabaseVersionPropertyName

        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String

            Return My.Resources.DatabaseDateMajPropertyName

        End Function

        Public Shared Function NewInstance() As EdeDataWorker

            SyncLock _Mylock
                Dim sDatabaseName As String = "EDE"
                ' Builds a new worker when there is no cache, no context, or the cached one points
                ' at a different server or database name; otherwise the existing worker is reused.
                If _Instance Is Nothing _
                    OrElse Core.Data.LordarenSqlServerWorker.Contexte Is Nothing _
                    OrElse _Instance.ServerNameOrIp <> Core.Data.LordarenSqlServerWorker.Contexte.OldServeurSql.ServerNameOrIp _
                    OrElse _Instance.DatabaseName <> sDatabaseName Then

                    Dim CnxString As String = Core.Data.LordarenSqlServerWorker.BuildConnectionStringFromContext(Core.Data.LordarenSqlServerWorker.Contexte.OldServeurSql,
                                                                                                                  sDatabaseName, "app_user", "<password>")

                    _Instance = New EdeDataWorker(CnxString, sDatabaseName)

                End If

                Return _Instance
            End SyncLock


        End Function

#End Region ' Méthodes

    End Class

End Namespace
