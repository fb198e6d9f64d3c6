' Holds the list of entry causes and loads it whole from the Belterex database through a stored
' procedure. Both public Load overloads go through LoadCause, which wires the optional progress
' handler to the data worker and the collection for the duration of the query. It then fills the
' collection from the returned table and unwires the handler.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex
    ''' <summary>
    ''' Collection de CauseEntree
    ''' </summary>
    <Serializable()> Public NotInheritable Class CauseEntreeCollection
        Inherits BaseDataEntityCollection(Of CauseEntree)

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

        Public Shared Shadows Function NewInstance() As CauseEntreeCollection
            Return New CauseEntreeCollection
        End Function

        ''' <summary>
        ''' Starts from an empty collection and lets the base class fill it from queryResult.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of CauseEntree)) As CauseEntreeCollection
            Dim col As CauseEntreeCollection = CauseEntreeCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region " LOAD "

        Public Overloads Shared Function Load() As CauseEntreeCollection
            ' Passing Nothing means no progress handler is attached.
            Return LoadCause(Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CauseEntreeCollection
            Return LoadCause(handler)
        End Function

        Private Overloads Shared Function LoadCause(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CauseEntreeCollection

            Dim daw As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As CauseEntreeCollection = CauseEntreeCollection.NewInstance()
            ' The handler is connected before the query so that it receives the events raised
            ' during GetDataTable, and it is disconnected afterwards.
            ConnectDataProcessingEvents(col, daw, handler)

            Dim dt As DataTable = daw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_RFEIPG")
            ' A Nothing table makes the method return Nothing instead of an empty collection, so
            ' callers must test the result.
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
