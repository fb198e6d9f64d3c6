' Loads the complete list of agent sectors into a collection of Secteur. Both Load overloads call
' InternalLoad, which attaches the optional handler, runs the parameterless list procedure, fills
' the collection from the returned table and detaches the handler. The shared lookup dictionary
' inside Secteur is built from the parameterless Load.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Belterex

    ''' <summary>
    ''' Représente la collection non modifiable des secteurs AVEC ou SANS adhérents.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class SecteurCollection
        Inherits BaseDataEntityCollection(Of Secteur)

#Region "Constructeurs"
        ''' <summary>
        ''' Private, so instances come only from NewInstance and Load.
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
        Public Shared Function NewInstance() As SecteurCollection
            Return New SecteurCollection()
        End Function
        ''' <summary>
        ''' Builds the collection from sectors already in memory through the base
        ''' InitializeCollection, with no database call.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Secteur)) As SecteurCollection
            Dim instance As SecteurCollection = SecteurCollection.NewInstance()
            instance.InitializeCollection(queryResult)
            Return instance
        End Function
#End Region

#Region "Load"

        Public Shared Function Load() As SecteurCollection
            Return SecteurCollection.InternalLoad(Nothing)
        End Function
        ''' <summary>
        ''' The handler is passed to both the event wiring and GetDataTable. The parameterless
        ''' overload passes Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurCollection
            Return SecteurCollection.InternalLoad(handler)
        End Function
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurCollection
            Dim dataAccess As BelterexDataWorker = BelterexDataWorker.NewInstance

            Dim secteurCol As SecteurCollection = SecteurCollection.NewInstance()
            ' The handler is attached before the query and detached after Fill, so it is tied only
            ' to this load.
            BaseDataEntityCollection(Of Secteur).ConnectDataProcessingEvents(secteurCol, dataAccess, handler)
            Dim dTable As System.Data.DataTable = dataAccess.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_CL_AGTS")
            ' No table from the worker gives Nothing rather than an empty collection. Secteur's
            ' dictionary loader passes this result straight to its constructor.
            If dTable Is Nothing Then
                secteurCol = Nothing
            Else
                secteurCol.Fill(True, dTable)
            End If
            BaseDataEntityCollection(Of Secteur).DisconnectDataProcessingEvents(secteurCol, dataAccess, handler)

            Return secteurCol
        End Function

#End Region

    End Class

End Namespace
