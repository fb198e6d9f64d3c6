' Supplies one shared SQL Server worker for the Progs objects, bound to the EDE database on the
' server given by the shared context. NewInstance returns the cached worker under a lock. It
' builds a new worker only when none exists yet or when the context's server name differs from the
' cached one. Callers should therefore fetch it on each use rather than keep their own reference.
Imports Lordaren.Core.Data

Namespace Lordaren.Progs.Data

    <DebuggerStepThrough()> _
    Public NotInheritable Class ProgsDataWorker

        Inherits LordarenSqlServerWorker

#Region " Gestion du singleton "

        ''' <summary>
        ''' Shared by all threads; reading it and replacing it both happen inside _Mylock.
        ''' </summary>
        Private Shared _Instance As ProgsDataWorker
        Private Shared ReadOnly _Mylock As New Object

        Private Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String)

            MyBase.New(sCnxString, sDatabaseName)

        End Sub

        Public Shared Function NewInstance() As ProgsDataWorker

            SyncLock _Mylock

                Dim sDatabaseName As String = "EDE"

                ' Example: if the context's server changes from one host to another, the next call
                ' builds a fresh connection string and replaces the cached worker. References
                ' taken earlier still point to the previous worker.
                If _Instance Is Nothing OrElse _
                    Contexte Is Nothing OrElse _
                    _Instance.ServerNameOrIp <> Contexte.OldServeurSql.ServerNameOrIp OrElse _
                    _Instance.DatabaseName <> sDatabaseName Then

                    'Creation de la chaine de connexion It's not broken.. so don't fix it !!
                    Dim sCnxString As String = BuildConnectionStringFromContext(Contexte.OldServeurSql, sDatabaseName, "prog_gestipg", "PLACEHOLDER_PASSWORD")
                    _Instance = New ProgsDataWorker(sCnxString, sDatabaseName)

                End If
                Return _Instance

            End SyncLock

        End Function

#End Region

        ''' <summary>
        ''' Both overrides return an empty name, so this worker names no database version or
        ''' update-date property.
        ''' </summary>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String

            Return String.Empty

        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String

            Return String.Empty

        End Function

    End Class

End Namespace
