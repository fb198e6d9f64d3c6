Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports System.Runtime.Serialization

Namespace Objets

    ''' <summary>
    ''' Collection of service offers, created only through NewInstance or Load. The offers loaded
    ''' here do not go through the OffreService cache.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class OffreServiceCollection
        Inherits BaseUpdatableDataEntityCollection(Of OffreService)

#Region "Constructeurs"

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Implémentations génériques"

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' Crée et retourne une nouvelle instance de la classe
        ''' </summary>
        Public Shared Function NewInstance() As OffreServiceCollection
            Return New OffreServiceCollection
        End Function

        ''' <summary>
        ''' Crée et retourne une nouvelle instance initialisée de la classe
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of OffreService)) As OffreServiceCollection
            Dim nu As OffreServiceCollection = NewInstance()
            nu.InitializeCollection(queryResult)
            Return nu
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des offres de service
        ''' </summary>
        Public Shared Function Load() As OffreServiceCollection
            Return LoadAll(Nothing)
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des offres de service
        ''' </summary>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OffreServiceCollection
            Return LoadAll(handler)
        End Function

        ''' <summary>
        ''' Recharge en mémoire les offres de service associée à un organisme
        ''' </summary>
        Public Shared Function Load(ByVal orga As Organisme) As OffreServiceCollection
            Return Load(orga, Nothing)
        End Function

        ''' <summary>
        ''' Recharge en mémoire les offres de service associée à un organisme
        ''' </summary>
        Public Shared Function Load(ByVal orga As Organisme, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OffreServiceCollection
            Return LoadOrga(orga, handler)
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des offres de service
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OffreServiceCollection
            Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim knownCol As OffreServiceCollection = NewInstance()
            ConnectDataProcessingEvents(knownCol, dbWorker, handler)

            Dim dTable As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                                                         "dbo.sp_getcol_FAC_OFFRE_SERVICE_All")
            If dTable Is Nothing Then
                knownCol = Nothing
            Else
                knownCol.Fill(True, False, dTable)
            End If

            DisconnectDataProcessingEvents(knownCol, dbWorker, handler)
            Return knownCol
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des offres de service associés à un organisme
        ''' </summary>
        Private Shared Function LoadOrga(ByVal orga As Organisme, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OffreServiceCollection
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            Return LoadOrga(orga.IdOrganisme, handler)
        End Function

        ''' <summary>
        ''' Recharge en mémoire l'ensemble des offres de service associés à un organisme
        ''' </summary>
        Private Shared Function LoadOrga(ByVal cdOrga As String, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OffreServiceCollection
            Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim knownCol As OffreServiceCollection = NewInstance()
            ConnectDataProcessingEvents(knownCol, dbWorker, handler)

            Dim dTable As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                                                         "dbo.sp_getcol_FAC_OFFRE_SERVICE_Organisme", _
                                                                                         New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", cdOrga))

            If dTable Is Nothing Then
                knownCol = Nothing
            Else
                knownCol.Fill(True, False, dTable)
            End If

            DisconnectDataProcessingEvents(knownCol, dbWorker, handler)
            Return knownCol
        End Function

#End Region

    End Class

End Namespace
