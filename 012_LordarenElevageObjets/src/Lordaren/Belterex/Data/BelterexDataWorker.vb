' Gives access to the Belterex database through one shared worker, which is rebuilt only when the
' SQL server in the context changes. The worker connects to a fixed database name. It also
' supplies the resource-held property names that its base uses for the database version and update
' date.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data

Namespace Global.Lordaren.Belterex.Data

    ''' <summary>
    ''' Shared worker for the Belterex database. Callers get it through NewInstance; the constructor
    ''' is private.
    ''' </summary>
    Public NotInheritable Class BelterexDataWorker : Inherits LordarenSqlServerWorker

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
        Private Shared _Instance As BelterexDataWorker
        Private Shared ReadOnly _Mylock As New Object

        Public Shared Function NewInstance() As BelterexDataWorker
            ' The lock keeps two threads from building and replacing the instance at the same
            ' time.
            SyncLock (_Mylock)
                Dim cptSufx As String = "EDE"
                ' The worker is rebuilt when none exists yet, when the context's old SQL server
                ' differs from the one the cached worker uses, or when its database name is not
                ' the fixed suffix. Otherwise every caller shares the cached instance.
                If (_Instance Is Nothing OrElse Contexte Is Nothing OrElse _Instance.ServerNameOrIp <> Contexte.OldServeurSql.ServerNameOrIp OrElse _Instance.DatabaseName <> cptSufx) Then
                    ' Connection string built from the context's old SQL server, the fixed
                    ' database name and this worker's own login.
                    Dim connstring As String = BuildConnectionStringFromContext(Contexte.OldServeurSql, cptSufx, "prog_gestipg", "<password>")
                    _Instance = New BelterexDataWorker(connstring, cptSufx)
                End If
                Return _Instance
            End SyncLock
        End Function
#End Region

    End Class

End Namespace
