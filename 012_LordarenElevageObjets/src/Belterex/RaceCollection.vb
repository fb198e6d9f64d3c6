' Builds the list of breeds from the ref.sp_getcol_V_RACE stored procedure, optionally with the
' Race.ToutesRaces entry added in front of the loaded rows. The four public Load overloads only
' pick defaults (no extra entry, no handler) and all go to InternalLoad. InternalLoad creates a
' BelterexDataWorker, hooks the progress events, reads the table, fills the collection and unhooks
' the events. A Nothing result means the worker returned no table, and callers must check for it.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References


Namespace Belterex
<Serializable()> _
Public NotInheritable Class RaceCollection
    Inherits BaseDataEntityCollection(Of Race)

#Region "Constructeurs"

    ''' <summary>
    ''' Private so that instances come only from NewInstance or from the serialization constructor
    ''' below.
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

    Public Shared Function NewInstance() As RaceCollection
        Return New RaceCollection()
    End Function

    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Race)) As RaceCollection
        Dim obj As RaceCollection = RaceCollection.NewInstance()
        obj.InitializeCollection(queryResult)
        Return obj
    End Function

#End Region

#Region "Chargement"

    Public Shared Function Load() As RaceCollection
        Return RaceCollection.InternalLoad(False, Nothing)
    End Function

    Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RaceCollection
        Return RaceCollection.InternalLoad(False, handler)
    End Function

    Public Shared Function Load(ByVal avecToutesRaces As Boolean) As RaceCollection
        Return RaceCollection.InternalLoad(avecToutesRaces, Nothing)
    End Function

    Public Shared Function Load(ByVal avecToutesRaces As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RaceCollection
        Return RaceCollection.InternalLoad(avecToutesRaces, handler)
    End Function

    Private Shared Function InternalLoad(ByVal avecToutesRaces As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RaceCollection
        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim coll As RaceCollection = RaceCollection.NewInstance()
        RaceCollection.ConnectDataProcessingEvents(coll, wrk, handler)

        Dim dt As System.Data.DataTable = wrk.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "ref.sp_getcol_V_RACE")
        ' No table gives Nothing rather than an empty collection; the events are still
        ' disconnected below before returning.
        If dt Is Nothing Then
            coll = Nothing
        Else
            coll.Clear()
            ' The extra entry is added after Clear and before Fill, so it goes in ahead of the
            ' table rows unless Fill discards existing items.
            If avecToutesRaces Then
                coll.Add(Race.ToutesRaces)
            End If
            coll.Fill(False, dt)
        End If

        RaceCollection.DisconnectDataProcessingEvents(coll, wrk, handler)

        Return coll
    End Function

#End Region

End Class
End Namespace
