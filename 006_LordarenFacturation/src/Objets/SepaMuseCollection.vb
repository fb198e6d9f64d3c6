Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' Collection de <see cref="SepaMuse" />.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class SepaMuseCollection
        Inherits BaseUpdatableDataEntityCollection(Of SepaMuse)

#Region " Constructeurs "

#Region " D'instance "

        ''' <summary>
        ''' Private, so instances are only made through NewInstance or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Custom de sérialisation "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Populates a <see cref="SerializationInfo"></see> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The <see cref="SerializationInfo"></see> to populate with data.</param>
        ''' <param name="context">The destination (see <see cref="StreamingContext"></see>) for this serialization.</param>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Partagé "

        Public Shared Function NewInstance() As SepaMuseCollection
            Return New SepaMuseCollection
        End Function

        ''' <summary>
        ''' Wraps the result of a query over SepaMuse items into a new collection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of SepaMuse)) As SepaMuseCollection
            Dim newSepaMuseCollection As SepaMuseCollection = SepaMuseCollection.NewInstance
            newSepaMuseCollection.InitializeCollection(queryResult)
            Return newSepaMuseCollection
        End Function

#End Region

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Retrieve the object update worker instance.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

#End Region

#Region " Chargements "

        ''' <summary>
        ''' Récupère les informations de la collection de titres de Muse associés à un numéro RUM.
        ''' </summary>
        ''' <param name="rum">Numéro RUM</param>
        ''' <returns>Collection de <see cref="SepaMuse" /></returns>
        Public Shared Function Load(ByVal rum As String) As SepaMuseCollection
            ' Passes Nothing as handler; use the overload below to follow the load.
            Return SepaMuseCollection.LoadRum(rum, Nothing)
        End Function

        Public Shared Function Load(ByVal rum As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SepaMuseCollection
            Return SepaMuseCollection.LoadRum(rum, handler)
        End Function

        ''' <summary>
        ''' Récupère les informations de la collection de titres de Muse associés à un numéro RUM donné.
        ''' </summary>
        ''' <param name="rum">Numéro RUM</param>
        ''' <returns>Collection de <see cref="SepaMuse" /></returns>
        Private Overloads Shared Function LoadRum(ByVal rum As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SepaMuseCollection
            Dim dbWrk As InterServicesDataWorker = Nothing
            Dim sepaCollection As SepaMuseCollection = Nothing
            Dim dataTbl As DataTable = Nothing
            Dim arrSqlParam As SqlParameter() = Nothing

            dbWrk = InterServicesDataWorker.NewInstance
            sepaCollection = SepaMuseCollection.NewInstance
            ' Events are connected before the query and disconnected after it, so the handler
            ' follows only this load.
            SepaMuseCollection.ConnectDataProcessingEvents(sepaCollection, dbWrk, handler)
            ' rum is not checked here. Nothing is passed through unchanged, whereas
            ' SepaMuse.LoadFirst throws on it.
            arrSqlParam = New SqlParameter() {New SqlParameter("@RefUniqueMandat" _
                                                               , rum)}
            dataTbl = dbWrk.GetDataTable(handler, CommandType.StoredProcedure _
                                         , "dbo.sp_getcol_FAC_MUSE_SEPA_Rum" _
                                         , arrSqlParam)
            ' Nothing is returned only when the worker returns no table; otherwise the collection
            ' is filled from that table.
            If dataTbl Is Nothing Then
                sepaCollection = Nothing
            Else
                sepaCollection.Fill(True, False, dataTbl)
            End If
            SepaMuseCollection.DisconnectDataProcessingEvents(sepaCollection, dbWrk, handler)

            Return sepaCollection
        End Function

#End Region

    End Class

End Namespace
