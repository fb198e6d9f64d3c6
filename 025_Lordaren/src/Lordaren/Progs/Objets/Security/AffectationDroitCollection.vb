' Loads sets of right assignments from three stored procedures: all rows, the rows of one profile,
' or the rows of one right type within its application. Each public Load overload forwards to a
' private InternalLoad, passing Nothing when no handler is given. InternalLoad takes the shared
' worker and connects the handler's data-processing events to the collection and the worker. It
' then runs the query, fills the collection and disconnects the events. A query that returns no
' table yields Nothing rather than an empty collection.
Imports Lordaren.Progs.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace Lordaren.Progs.Objets.Security

    <Serializable()> _
    Public NotInheritable Class AffectationDroitCollection
        Inherits BaseProgsUpdatableDataEntityCollection(Of AffectationDroit)

#Region " Constructeurs "

        ''' <summary>
        ''' Private, so instances come only from NewInstance and the Load methods.
        ''' </summary>
        Private Sub New()

            MyBase.New()

        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        Public Shared Function NewInstance() As AffectationDroitCollection

            Return New AffectationDroitCollection

        End Function

        ''' <summary>
        ''' Builds a collection from entities already in memory; no query is run here.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of AffectationDroit)) As AffectationDroitCollection

            Dim col As AffectationDroitCollection = AffectationDroitCollection.NewInstance
            col.InitializeCollection(queryResult)
            Return col

        End Function

#End Region

        ''' <summary>
        ''' Without a handler, no progress events reach the caller.
        ''' </summary>
        Public Shared Function Load() As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(Nothing)

        End Function

        Public Shared Function Load(ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(handler)

        End Function

        Public Shared Function Load(ByVal prof As Profil) As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(prof, Nothing)

        End Function

        Public Shared Function Load(ByVal prof As Profil, ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(prof, handler)

        End Function

        Public Shared Function Load(ByVal typDroit As TypeDroit) As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(typDroit, Nothing)

        End Function

        Public Shared Function Load(ByVal typDroit As TypeDroit, ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            Return AffectationDroitCollection.InternalLoad(typDroit, handler)

        End Function

        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance
            Dim col As AffectationDroitCollection = AffectationDroitCollection.NewInstance

            ' Connected before GetDataTable so the handler receives the events raised while the
            ' query runs. The matching disconnect runs on both the empty and the filled path.
            BaseDataEntityCollection(Of AffectationDroit).ConnectDataProcessingEvents(col, worker, handler)
            Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_DROITAFFECTE_All")

            If dt Is Nothing Then
                col = Nothing
            Else
                ' The whole table is passed to Fill; all three loaders pass True in the same way.
                col.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of AffectationDroit).DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function
        Private Shared Function InternalLoad(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            ' A Nothing profile is rejected before any worker is taken. Only the profile's
            ' IdProfil is sent to the procedure.
            If prof Is Nothing Then Throw New ArgumentNullException("prof")

            Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance
            Dim col As AffectationDroitCollection = AffectationDroitCollection.NewInstance

            BaseDataEntityCollection(Of AffectationDroit).ConnectDataProcessingEvents(col, worker, handler)
            Dim prms() As SqlParameter = {New SqlParameter("@CdProfil", prof.IdProfil)}
            Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_DROITAFFECTE_Profil", prms)

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of AffectationDroit).DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function
        Private Shared Function InternalLoad(ByVal typDroit As TypeDroit, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationDroitCollection

            If typDroit Is Nothing Then Throw New ArgumentNullException("typDroit")

            Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance
            Dim col As AffectationDroitCollection = AffectationDroitCollection.NewInstance

            BaseDataEntityCollection(Of AffectationDroit).ConnectDataProcessingEvents(col, worker, handler)
            ' Both codes are sent because a right-type code identifies a right only within its
            ' application, as AffectationDroit's validation also assumes.
            Dim prms() As SqlParameter = { _
                                            New SqlParameter("@CdTypeDroit", typDroit.IdTypeDroit), _
                                            New SqlParameter("@CdApplication", typDroit.CodeApplication)}
            Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_DROITAFFECTE_TypeDroit", prms)

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of AffectationDroit).DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function

    End Class

End Namespace
