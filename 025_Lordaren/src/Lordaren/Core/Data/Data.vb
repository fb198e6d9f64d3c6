' Defines the abstract Oracle, PostgreSQL and SQL Server worker bases for the application, plus a
' single ODBC worker. Each base keeps its own shared ContexteExecution, so assigning it on one
' class leaves the others unchanged, and every subclass of a given base sees the same value. The
' SQL Server base also builds connection strings from a ServerInformation and splits its Serveur
' value into host and port. The builders write the same "host,port" form that ServerNameOrIp and
' ServerPort parse.
Imports GallaTor.Common
Imports GallaTor.Data.Oracle
Imports GallaTor.Data.PostgreSql
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Progs.Objets.Security

Namespace Lordaren.Core.Data

    <DebuggerStepThrough()>
    Public MustInherit Class LordarenOracleWorker : Inherits OracleWorker

#Region "Constructors"

        Protected Sub New(sCnxString As String, sDatabaseName As String, schema As String)
            MyBase.New(sCnxString, sDatabaseName, schema)
        End Sub

#End Region

#Region "Shared - Private"

        ''' <summary>
        ''' Shared by every Oracle worker subclass; it stays Nothing until a caller assigns
        ''' Contexte.
        ''' </summary>
        Private Shared _Contexte As ContexteExecution

#End Region

#Region "Shared - Properties"

        Public Shared Property Contexte As ContexteExecution
            Get
                Return _Contexte
            End Get
            Set(value As ContexteExecution)
                _Contexte = value
            End Set
        End Property

#End Region

    End Class

    <DebuggerStepThrough()>
    Public MustInherit Class LordarenPostgreSqlWorker : Inherits PostgreSqlWorker

#Region "Constructors"

        Protected Sub New(sCnxString As String, schema As String)
            MyBase.New(sCnxString, schema)
        End Sub

#End Region

#Region "Shared - Private"

        Private Shared _Contexte As ContexteExecution

#End Region

#Region "Shared - Properties"

        Public Shared Property Contexte As ContexteExecution
            Get
                Return _Contexte
            End Get
            Set(value As ContexteExecution)
                _Contexte = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Unlike the other two bases, this class has no DebuggerStepThrough attribute, so the debugger
    ''' steps into its members.
    ''' </summary>
    Public MustInherit Class LordarenSqlServerWorker : Inherits SqlServerWorker

#Region "Constructors"

        Protected Sub New(sCnxString As String, sDatabaseName As String, schema As String)
            MyBase.New(sCnxString, sDatabaseName, schema)
        End Sub

        Protected Sub New(sCnxString As String, sDatabaseName As String)
            MyBase.New(sCnxString, sDatabaseName, String.Empty)
        End Sub

#End Region

#Region "Shared - Private"

        Private Shared _Contexte As ContexteExecution

#End Region

#Region "Shared - Methods"

        ''' <summary>
        ''' Builds an integrated-security connection string. With ServerNameOrIp "srv" and
        ''' ServerPort 1433, the Server part becomes "srv,1433". A port of zero or less leaves only
        ''' the host, so no port is forced. The database name is inserted as given.
        ''' </summary>
        Public Shared Function BuildConnectionStringFromContext(serverInfo As ServerInformation, sDatabase As String) As String

            ' A missing server description is reported as InvalidOperationException, not
            ' ArgumentNullException.
            If serverInfo Is Nothing Then Throw New InvalidOperationException("Les information du serveur ne sont pas initialisées, ce qui empèche la connexion à une base de données.")

            If serverInfo.ServerPort > 0 Then
                Return "Server=" & serverInfo.ServerNameOrIp & "," & serverInfo.ServerPort.ToString() & ";Database=" & sDatabase & ";Trusted_Connection=True;Encrypt=True;TrustServerCertificate=True"
            End If

            Return "Server=" & serverInfo.ServerNameOrIp & ";Database=" & sDatabase & ";Trusted_Connection=True;Encrypt=True;TrustServerCertificate=True"

        End Function

        ''' <summary>
        ''' Uses the same layout as the integrated-security overload, but with SQL login credentials
        ''' and Trusted_Connection=False. User and password are inserted as given.
        ''' </summary>
        Public Shared Function BuildConnectionStringFromContext(serverInfo As ServerInformation, sDatabase As String, sUser As String, sPwd As String) As String

            If serverInfo Is Nothing Then Throw New InvalidOperationException("Les information du serveur ne sont pas initialisées, ce qui empèche la connexion à une base de données.")

            If serverInfo.ServerPort > 0 Then
                Return "Server=" & serverInfo.ServerNameOrIp & "," & serverInfo.ServerPort.ToString() & ";Database=" & sDatabase & ";User=" & sUser & ";Pwd=" & sPwd & ";Trusted_Connection=False;Encrypt=True;TrustServerCertificate=True"
            End If

            Return "Server=" & serverInfo.ServerNameOrIp & ";Database=" & sDatabase & ";User=" & sUser & ";Pwd=" & sPwd & ";Trusted_Connection=False;Encrypt=True;TrustServerCertificate=True"

        End Function

#End Region

#Region "Shared - Properties"

        Public Shared Property Contexte As ContexteExecution
            Get
                Return _Contexte
            End Get
            Set(value As ContexteExecution)
                _Contexte = value
            End Set
        End Property

#End Region

#Region "Properties"

        ''' <summary>
        ''' Parses Serveur in the "host,port" form, so "srv,1433" gives "srv". A value with no comma
        ''' is the server name itself.
        ''' </summary>
        Public ReadOnly Property ServerNameOrIp As String
            Get
                If String.IsNullOrEmpty(MyBase.Serveur) = True Then Return String.Empty
                If MyBase.Serveur.Contains(",") = False Then Return MyBase.Serveur
                Return MyBase.Serveur.Split(","c)(0)
            End Get
        End Property

        ''' <summary>
        ''' Reads the part after the first comma, so "srv,1433" gives 1433. An empty value or one
        ''' with no comma gives 0, and a non-numeric part after the comma makes Integer.Parse throw.
        ''' </summary>
        Public ReadOnly Property ServerPort As Integer
            Get
                If String.IsNullOrEmpty(MyBase.Serveur) = True Then Return 0
                If MyBase.Serveur.Contains(",") = False Then Return 0
                Return Integer.Parse(MyBase.Serveur.Split(","c)(1))
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' ODBC worker with no connection string of its own. The private constructor and NewInstance
    ''' make it a single instance for the whole process.
    ''' </summary>
    <DebuggerStepThrough()>
    Public NotInheritable Class MiscOdbcDataWorker : Inherits GallaTor.Data.Common.OdbcWorker

#Region "Constructors"

        Private Sub New()
            MyBase.New(String.Empty, "Diverses sources de données Odbc", String.Empty)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returning an empty name for both lookups means no version or update-date property name
        ''' is supplied to the base worker.
        ''' </summary>
        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            Return String.Empty
        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return String.Empty
        End Function

#End Region

#Region "Shared - Variables"

        'Déclarer une variable pour contenir l'instance
        Private Shared _Instance As MiscOdbcDataWorker

        'Déclarer un LOCK pour isoler le début
        '   de l'instance
        Private Shared ReadOnly _Mylock As New Object

#End Region

#Region "Shared - Methods"

        ''' <summary>
        ''' Despite its name, every call after the first returns the same object. The lock keeps two
        ''' threads from both seeing Nothing and creating separate instances.
        ''' </summary>
        Public Shared Function NewInstance() As MiscOdbcDataWorker

            'Vérifier si l'instance existe
            'si oui, rendre l'instance
            'si non, créer l'instance
            SyncLock _Mylock

                If _Instance Is Nothing Then
                    _Instance = New MiscOdbcDataWorker()
                End If

                Return _Instance

            End SyncLock

        End Function

#End Region

    End Class

End Namespace
