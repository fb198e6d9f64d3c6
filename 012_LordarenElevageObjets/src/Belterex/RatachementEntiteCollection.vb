' Loads all RatachementEntite rows for one herd. Each Load overload checks its argument for
' Nothing and passes a herd identifier to InternalLoad; the Cheptel overloads take it from
' chept.NumeroCheptel. InternalLoad connects the optional progress handler to a new
' BelterexDataWorker, runs the stored procedure with the herd's country code and number, fills the
' collection from the returned table and disconnects the handler. When no table comes back, the
' result is Nothing rather than an empty collection.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Belterex
''' <summary>
''' All entity links of one herd, read through belterex.sp_getcol_RAT.
''' </summary>
<Serializable()> _
Public NotInheritable Class RatachementEntiteCollection
    Inherits BaseDataEntityCollection(Of RatachementEntite)

#Region "Constructeurs"

    ''' <summary>
    ''' Private so that instances come only from NewInstance or from deserialization.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region "Instanciateurs"

    Public Shared Function NewInstance() As RatachementEntiteCollection
        Return New RatachementEntiteCollection()
    End Function

    ''' <summary>
    ''' Builds a collection from an existing sequence without a database call.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RatachementEntite)) As RatachementEntiteCollection
        Dim obj As RatachementEntiteCollection = RatachementEntiteCollection.NewInstance()
        obj.InitializeCollection(queryResult)
        Return obj
    End Function

#End Region

#Region "Chargement"

    Public Shared Function Load(ByVal chept As Cheptel) As RatachementEntiteCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        ' chept.NumeroCheptel itself is not checked here; InternalLoad reads its CodePays and
        ' Numero directly.
        Return RatachementEntiteCollection.InternalLoad(chept.NumeroCheptel, Nothing)
    End Function

    Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RatachementEntiteCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        Return RatachementEntiteCollection.InternalLoad(chept.NumeroCheptel, handler)
    End Function

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As RatachementEntiteCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return RatachementEntiteCollection.InternalLoad(numeroCheptel, Nothing)
    End Function

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RatachementEntiteCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return RatachementEntiteCollection.InternalLoad(numeroCheptel, handler)
    End Function

    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RatachementEntiteCollection
        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim coll As RatachementEntiteCollection = RatachementEntiteCollection.NewInstance()
        RatachementEntiteCollection.ConnectDataProcessingEvents(coll, wrk, handler)

        ' @CpCheptel takes the country code and @Cheptel the herd number. Together they identify
        ' the herd and match the CpCheptel/Cheptel columns that RatachementEntite reads back.
        Dim dt As System.Data.DataTable = wrk.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_RAT", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero))
        If dt Is Nothing Then
            coll = Nothing
        Else
            ' Fill is called with True here, unlike RaceCollection, which passes False and may add
            ' an entry first.
            coll.Fill(True, dt)
        End If

        ' Runs on both branches, so the handler is detached whether or not a table was returned.
        RatachementEntiteCollection.DisconnectDataProcessingEvents(coll, wrk, handler)

        Return coll
    End Function

#End Region

End Class
End Namespace
