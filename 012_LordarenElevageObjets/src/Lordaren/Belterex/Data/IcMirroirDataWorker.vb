' Provides a second shared worker on the same server and database as the Belterex worker. It
' differs only in the login its connection string uses and reports the same version and
' update-date property names. It follows the same lazy rebuild rule, so it too is replaced
' whenever the context's old SQL server changes.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data

Namespace Global.Lordaren.Belterex.Data
    ''' <summary>
    ''' Keeps the debugger from stepping into this class.
    ''' </summary>
    <DebuggerStepThrough()> _
    Friend NotInheritable Class IcMirroirDataWorker : Inherits LordarenSqlServerWorker

        Private Sub New(ByVal sCnxString As String, sDatabaseName As String)
            MyBase.New(sCnxString, sDatabaseName)
        End Sub

        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            Return My.Resources.BelterexDatabaseVersionPropertyName
        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return My.Resources.BelterexDatabaseDateMajPropertyName
        End Function

#Region "singleton"
        Private Shared _Instance As IcMirroirDataWorker
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Separate lock and instance from BelterexDataWorker, so the two workers never replace each
        ''' other.
        ''' </summary>
        Public Shared Function NewInstance() As IcMirroirDataWorker
            SyncLock (_Mylock)
                Dim cptSufx As String = "EDE"
                ' Same test as the Belterex worker: no instance yet, a different server in the
                ' context, or a database name other than the fixed suffix.
                If (_Instance Is Nothing OrElse Contexte Is Nothing OrElse _Instance.ServerNameOrIp <> Contexte.OldServeurSql.ServerNameOrIp OrElse _Instance.DatabaseName <> cptSufx) Then
                    ' Same server and database as the Belterex worker, but connects with a
                    ' separate login of its own.
                    Dim connstring As String = BuildConnectionStringFromContext(Contexte.OldServeurSql, cptSufx, "majic", "<password>")
                    _Instance = New IcMirroirDataWorker(connstring, cptSufx)
                End If
                Return _Instance
            End SyncLock
        End Function
#End Region

    End Class

End Namespace
