' Loads every end of gestation recorded for one mother through the V_RVG collection procedure and
' wraps the rows as FinGestationVosgienne items. Four public Load overloads accept either a
' BaseBovin, reduced to its Numero, or an IdentifiantBovin, each with or without a progress
' handler. Each overload checks its argument for null before funnelling into InternalLoad, which
' does no check of its own.
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class FinGestationVosgienneCollection
        Inherits BaseDataEntityCollection(Of FinGestationVosgienne)

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Shadows Function NewInstance() As FinGestationVosgienneCollection
            Return New FinGestationVosgienneCollection()
        End Function

        ''' <summary>
        ''' Builds a collection from an existing sequence through InitializeCollection, without
        ''' querying.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of FinGestationVosgienne)) As FinGestationVosgienneCollection
            Dim col As FinGestationVosgienneCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Overloads without a handler pass Nothing, so no progress events are wired.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal bov As BaseBovin) As FinGestationVosgienneCollection
            If bov Is Nothing Then Throw New ArgumentNullException("bov")
            Return InternalLoad(bov.Numero, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal bov As BaseBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FinGestationVosgienneCollection
            If bov Is Nothing Then Throw New ArgumentNullException("bov")
            Return InternalLoad(bov.Numero, handler)
        End Function

        Public Shared Shadows Function Load(ByVal bovin As IdentifiantBovin) As FinGestationVosgienneCollection
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")
            Return InternalLoad(bovin, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal bovin As IdentifiantBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FinGestationVosgienneCollection
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")
            Return InternalLoad(bovin, handler)
        End Function

        ''' <summary>
        ''' The identifier must be non-null, because only the public overloads check it. Handlers
        ''' are connected before the query and disconnected after it. The result is Nothing, not an
        ''' empty collection, when the worker returns no table.
        ''' </summary>
        Private Shared Shadows Function InternalLoad(ByVal bovin As IdentifiantBovin, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FinGestationVosgienneCollection
            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As FinGestationVosgienneCollection = FinGestationVosgienneCollection.NewInstance()
            ConnectDataProcessingEvents(col, dataWorker, handler)
            ' The mother is sent as @CpMere and @NumMere, from its country code and national
            ' number.
            Dim dtl As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_V_RVG_FG", New SqlParameter("@CpMere", bovin.CodePays), New SqlParameter("@NumMere", bovin.NumeroNational))
            If dtl Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dtl)
            End If
            DisconnectDataProcessingEvents(col, dataWorker, handler)
            Return col
        End Function

    End Class

End Namespace
