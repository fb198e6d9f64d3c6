Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Core.Data
    Public Class NewLordarenDataWorker
        Inherits LordarenSqlServerWorker

        ''' <summary>
        ''' Workers keyed by "server|database", one per pair for the life of the process.
        ''' </summary>
        Private Shared ReadOnly _Workers As New Dictionary(Of String, NewLordarenDataWorker)
        Private Shared ReadOnly _Mylock As New Object

#Region " Constructeurs "
        ''' <summary>
        ''' Parameterless constructor for derived classes. It passes empty connection string and
        ''' database name to the base.
        ''' </summary>
        Protected Sub New()
            MyBase.New("", "")
        End Sub

        Private Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String)
            MyBase.New(sCnxString, sDatabaseName)
        End Sub

#End Region

#Region " Propriétés privées "

        Private _DbId As String

#End Region

#Region " Methodes "

        ''' <summary>
        ''' Set only by NewInstance, when the worker is first created.
        ''' </summary>
        Public Property DbId() As String
            Get
                Return _DbId
            End Get
            Private Set(ByVal Value As String)
                _DbId = Value
            End Set
        End Property

        ''' <summary>
        ''' Fonction qui cherche le nom de la propriété du paramètre de la DB contenant la version de la bdd
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            Return "DB_Version"
        End Function

        ''' <summary>
        ''' Fonction qui cherche le nom de la propriété du paramètre de la DB contenant la date d'update de la bdd
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return "DtMaj_Version"
        End Function

        Public Overloads Shared Function NewInstance(ByVal dbName As String, ByVal dbId As String) As NewLordarenDataWorker
            ' With no context or no server, the key starts with "[NO_DB_SERVER]". For example,
            ' server SRV1 and BELTEREX_IPG_TEST give the key "SRV1|BELTEREX_IPG_TEST".
            Dim server As String = If(Contexte Is Nothing OrElse Contexte.NewServeurSql Is Nothing, "[NO_DB_SERVER]", Contexte.NewServeurSql.ServerFullName)
            Dim workerKey As String = server & "|" & dbName

            SyncLock _Mylock
                Dim wrk As NewLordarenDataWorker = Nothing
                _Workers.TryGetValue(workerKey, wrk)

                ' dbId is only taken when the worker is created. A later call with the same key
                ' and another dbId returns the cached worker with its first DbId.
                If wrk Is Nothing Then
                    Dim cnxString As String = BuildConnectionStringFromContext(If(Contexte Is Nothing, Nothing, Contexte.NewServeurSql), dbName, "gestipg_v5", "<DB_PASSWORD>")
                    wrk = New NewLordarenDataWorker(cnxString, dbName) With {.DbId = dbId}
                    _Workers.Add(workerKey, wrk)
                End If

                Return wrk
            End SyncLock
        End Function
#End Region

    End Class
End Namespace
