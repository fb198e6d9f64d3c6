' Holds the list of exit causes and loads it entirely from the Belterex database through a stored
' procedure. The two public Load overloads share LoadCause, which hooks the optional progress
' handler to the data worker and the collection while the query runs. It then fills the collection
' from the returned table and unhooks the handler.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex
    ''' <summary>
    ''' Collection de CauseSortie
    ''' </summary>
    <Serializable()> Public NotInheritable Class CauseSortieCollection
        Inherits BaseDataEntityCollection(Of CauseSortie)

#Region " CONSTRUCTEUR "

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Shadows Function NewInstance() As CauseSortieCollection
            Return New CauseSortieCollection
        End Function

        ''' <summary>
        ''' Creates an empty collection, then lets the base class populate it from queryResult.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of CauseSortie)) As CauseSortieCollection
            Dim col As CauseSortieCollection = CauseSortieCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region " LOAD "

        Public Overloads Shared Function Load() As CauseSortieCollection
            ' Nothing here means no progress handler is attached.
            Return LoadCause(Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CauseSortieCollection
            Return LoadCause(handler)
        End Function

        Private Overloads Shared Function LoadCause(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CauseSortieCollection

            Dim daw As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As CauseSortieCollection = CauseSortieCollection.NewInstance()
            ' The handler is connected before the query so it receives the events raised while
            ' GetDataTable runs, and it is disconnected afterwards.
            ConnectDataProcessingEvents(col, daw, handler)

            Dim dt As DataTable = daw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_RFSIPG")
            ' When the worker returns no table, the method returns Nothing rather than an empty
            ' collection, so callers must check for it.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(col, daw, handler)
            Return col

        End Function

#End Region

    End Class
End Namespace
