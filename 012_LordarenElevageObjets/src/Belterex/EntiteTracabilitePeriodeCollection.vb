' Loads all activity periods of one traceability entity with a single stored-procedure call and
' turns them into EntiteTracabilitePeriode items. Collections can only come from the shared
' factories, because both constructors are private. The two Load overloads differ only in whether
' a progress handler is passed along.
Imports Lordaren.Belterex.Data
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization
Imports Lordaren.Elevage.Objets.Belterex.EntiteTracabilite
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class EntiteTracabilitePeriodeCollection
        Inherits BaseDataEntityCollection(Of EntiteTracabilitePeriode)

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

        Public Shared Shadows Function NewInstance() As EntiteTracabilitePeriodeCollection
            Return New EntiteTracabilitePeriodeCollection()
        End Function

        ''' <summary>
        ''' Builds a collection from an existing sequence through InitializeCollection, with no
        ''' database access.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of EntiteTracabilitePeriode)) As EntiteTracabilitePeriodeCollection
            Dim col As EntiteTracabilitePeriodeCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        Public Shared Shadows Function Load(ByVal ent As EntiteTracabilite) As EntiteTracabilitePeriodeCollection
            Return InternalLoad(ent, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal ent As EntiteTracabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EntiteTracabilitePeriodeCollection
            Return InternalLoad(ent, handler)
        End Function

        ''' <summary>
        ''' The null check lives here, so both Load overloads are covered. Connect and Disconnect
        ''' bracket the query, so the handler only sees the worker's events for this one call. The
        ''' result is Nothing, not an empty collection, when GetDataTable returns no table.
        ''' </summary>
        Private Shared Shadows Function InternalLoad(ByVal ent As EntiteTracabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EntiteTracabilitePeriodeCollection
            If ent Is Nothing Then Throw New ArgumentNullException("ent")
            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As EntiteTracabilitePeriodeCollection = NewInstance()
            ConnectDataProcessingEvents(col, dataWorker, handler)
            ' The entity is identified by its country code and number, sent as @CpEntite and
            ' @Entite.
            Dim dtl As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_ENT", New SqlParameter("@CpEntite", ent.PaysEntite), New SqlParameter("@Entite", ent.NumEntite))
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
