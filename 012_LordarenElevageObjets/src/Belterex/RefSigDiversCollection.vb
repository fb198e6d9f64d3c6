' Loads all reference rows that share one parameter code into a collection of RefSigDivers. Both
' public Load overloads go through InternalLoad. InternalLoad attaches the optional handler
' between the data worker and the collection, runs the list stored procedure, fills the collection
' from the returned table and detaches the handler. NewInstance with a sequence builds a
' collection from entities already in memory instead.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class RefSigDiversCollection
        Inherits BaseDataEntityCollection(Of RefSigDivers)

#Region "Constructeurs"
        ''' <summary>
        ''' Private, so instances come only from the NewInstance factories and from Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Serialization"
        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Méthodes d'usine"
        Public Shared Function NewInstance() As RefSigDiversCollection
            Return New RefSigDiversCollection()
        End Function
        ''' <summary>
        ''' Builds the collection from entities already in memory through the base
        ''' InitializeCollection, without any database call.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RefSigDivers)) As RefSigDiversCollection
            Dim instance As RefSigDiversCollection = RefSigDiversCollection.NewInstance()
            instance.InitializeCollection(queryResult)
            Return instance
        End Function
#End Region

#Region "Load"

        Public Shared Function Load(ByVal codeParam As String) As RefSigDiversCollection
            Return RefSigDiversCollection.InternalLoad(codeParam, Nothing)
        End Function
        ''' <summary>
        ''' The handler is passed both to the event wiring and to GetDataTable. The one-argument
        ''' overload passes Nothing for it.
        ''' </summary>
        Public Shared Function Load(ByVal codeParam As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefSigDiversCollection
            Return RefSigDiversCollection.InternalLoad(codeParam, handler)
        End Function
        Private Shared Function InternalLoad(ByVal codeParam As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefSigDiversCollection
            Dim dataAccess As BelterexDataWorker = BelterexDataWorker.NewInstance

            Dim refSigDiversCol As RefSigDiversCollection = RefSigDiversCollection.NewInstance()
            ' Events are connected before the query and disconnected after the fill, so the
            ' handler is tied to this load only.
            BaseDataEntityCollection(Of RefSigDivers).ConnectDataProcessingEvents(refSigDiversCol, dataAccess, handler)
            Dim dTable As System.Data.DataTable = dataAccess.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_RFPADI", New Microsoft.Data.SqlClient.SqlParameter("@COPARA", codeParam))
            ' When the worker returns no table, the method returns Nothing rather than an empty
            ' collection.
            If dTable Is Nothing Then
                refSigDiversCol = Nothing
            Else
                refSigDiversCol.Fill(True, dTable)
            End If
            BaseDataEntityCollection(Of RefSigDivers).DisconnectDataProcessingEvents(refSigDiversCol, dataAccess, handler)

            Return refSigDiversCol
        End Function

#End Region

    End Class

End Namespace
