' Loads the sheep and goat census records of one herd as RecensementOC items. The four Load
' overloads differ only in taking a Cheptel or an IdentifiantCheptel, with or without a progress
' handler. Each one rejects Nothing and hands the herd identifier to InternalLoad. InternalLoad
' wires the handler to a fresh BelterexDataWorker, calls the stored procedure with the country
' code and herd number, fills the collection and unwires the handler. It returns Nothing when the
' worker produced no table.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References


Namespace Belterex
''' <summary>
''' All yearly sheep and goat censuses of one herd, read through belterex.sp_getcol_V_RECENSEMENT_OC.
''' </summary>
<Serializable()> _
Public NotInheritable Class RecensementOCCollection
    Inherits BaseDataEntityCollection(Of RecensementOC)

#Region "Constructeurs"

    ''' <summary>
    ''' Private: use NewInstance, or let the serializer call the info/context constructor.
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

    Public Shared Function NewInstance() As RecensementOCCollection
        Return New RecensementOCCollection()
    End Function

    ''' <summary>
    ''' Wraps an existing sequence of RecensementOC; no query is run.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RecensementOC)) As RecensementOCCollection
        Dim obj As RecensementOCCollection = RecensementOCCollection.NewInstance()
        obj.InitializeCollection(queryResult)
        Return obj
    End Function

#End Region

#Region "Chargement"

    Public Shared Function Load(ByVal chept As Cheptel) As RecensementOCCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        ' Only chept is checked; its NumeroCheptel is passed on as it is.
        Return RecensementOCCollection.InternalLoad(chept.NumeroCheptel, Nothing)
    End Function

    Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RecensementOCCollection
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        Return RecensementOCCollection.InternalLoad(chept.NumeroCheptel, handler)
    End Function

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As RecensementOCCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return RecensementOCCollection.InternalLoad(numeroCheptel, Nothing)
    End Function

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RecensementOCCollection
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return RecensementOCCollection.InternalLoad(numeroCheptel, handler)
    End Function

    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RecensementOCCollection
        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim coll As RecensementOCCollection = RecensementOCCollection.NewInstance()
        ' The events are wired before GetDataTable and Fill run, and the handler is also passed
        ' directly to GetDataTable.
        RecensementOCCollection.ConnectDataProcessingEvents(coll, wrk, handler)

        ' The parameter names must match those of the stored procedure: @CpCheptel gets CodePays
        ' and @Cheptel gets Numero.
        Dim dt As System.Data.DataTable = wrk.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_V_RECENSEMENT_OC", _
        New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
        New SqlParameter("@Cheptel", numeroCheptel.Numero))
        ' Callers must test for Nothing, because a missing table is not turned into an empty
        ' collection.
        If dt Is Nothing Then
            coll = Nothing
        Else
            coll.Fill(True, dt)
        End If

        ' Called on both branches and after Fill, so the handler stays attached for the whole
        ' load.
        RecensementOCCollection.DisconnectDataProcessingEvents(coll, wrk, handler)

        Return coll
    End Function

#End Region

End Class
End Namespace
