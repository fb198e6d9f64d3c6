Imports GallaTor.Data
Imports Lordaren.Core.Data

Namespace Lordaren.InterServices.Data

    ''' <summary>
    ''' Worker sur la base InterServices
    ''' </summary>
    <DebuggerStepThrough()>
    Public NotInheritable Class InterServicesDataWorker
        Inherits LordarenSqlServerWorker

#Region "Instance"

        Private Shared _Instance As InterServicesDataWorker
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Retour l'instance de InterServicesDataWorker ouverte sur le serveur SQl de le contexte actuel
        ''' </summary>
        Public Shared Function NewInstance() As InterServicesDataWorker

            ' The lock makes the test and the replacement of the shared worker one step, so
            ' concurrent callers never build two workers at once.
            SyncLock _Mylock
                Dim DBName = LordarenDatabases.InterServices

                ' Despite the name, the cached worker is reused. It is rebuilt only when none
                ' exists or when the context's server or the database name no longer match.
                If _Instance Is Nothing OrElse Contexte Is Nothing OrElse _Instance.ServerNameOrIp <> Contexte.OldServeurSql.ServerNameOrIp OrElse DirectCast(_Instance, DBWorker).DatabaseName <> DBName Then
                    Dim Cnx = LordarenSqlServerWorker.BuildConnectionStringFromContext(Contexte.OldServeurSql, DBName, "app_user", "<password>")
                    _Instance = New InterServicesDataWorker(Cnx, DBName)
                End If

                Return _Instance
            End SyncLock

        End Function

#End Region

#Region "Constructor, base class override, etc"

        Private Sub New(sCnxString As String, sDatabaseName As String)
            MyBase.New(sCnxString, sDatabaseName)
        End Sub

        ''' <summary>
        ''' Name of the database extended property that holds the schema version number.
        ''' </summary>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            Return "DB_Version"
        End Function

        ''' <summary>
        ''' Retoune le nom de la propriété d'Extended Properties de la base contenant l'info "Date de dernière mise à jour de la base"
        ''' </summary>
        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return "DtMaj_Version"
        End Function

#End Region

    End Class

End Namespace
