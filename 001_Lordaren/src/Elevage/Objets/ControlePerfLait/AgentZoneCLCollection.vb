Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait
    ''' <summary>
    ''' Collection of agent-zone assignments. It can only be created through NewInstance or the Load
    ''' overloads.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AgentZoneCLCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of AgentZoneCL)

#Region "Contructeur(s) "

        ''' <summary>
        ''' Constructeur privé restreignant la création d'une instance
        ''' de cette classe aux seules méthodes internes.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Custom serialization "

        ''' <summary>
        ''' Set the SerializationInfo object with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with serialization information.</param>
        ''' <param name="context">The destination context of the serialization. Can be null.</param>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData( _
            ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes de création d'instance "

        ''' <summary>
        ''' Crée une instance vide de cette classe.
        ''' </summary>
        Public Shared Function NewInstance() As AgentZoneCLCollection
            Return New AgentZoneCLCollection()
        End Function

        ''' <summary>
        ''' Crée une instance remplie par le résultat d'une requete.
        ''' </summary>
        ''' <param name="queryResult">Le résultat renvoyé par une requete.</param>
        Public Shared Function NewInstance( _
            ByVal queryResult As IEnumerable(Of AgentZoneCL)) As AgentZoneCLCollection

            Dim coll As AgentZoneCLCollection = NewInstance()
            coll.InitializeCollection(queryResult)
            Return coll
        End Function

#End Region

#Region " Méthodes de chargement "

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des 
        ''' <see cref="AgentZoneCL">affectations</see> d'agents sur les zones.
        ''' </summary>
        Public Shared Function Load() As AgentZoneCLCollection
            ' With a Nothing handler, no caller is attached to the data-processing events.
            Return InternalLoad(Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des 
        ''' <see cref="AgentZoneCL">affectations</see> d'agents sur les zones
        ''' en utilisant un gestionnaire d'événements branché sur l'accès aux données.
        ''' </summary>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AgentZoneCLCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des 
        ''' <see cref="AgentZoneCL">affectations</see> d'agents sur une zone.
        ''' </summary>
        ''' <param name="zone">La zone dont on veut récupérer les affectations.</param>
        Public Shared Function Load(ByVal zone As ZoneCL) As AgentZoneCLCollection
            Return InternalLoad(zone, Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des 
        ''' <see cref="AgentZoneCL">affectations</see> d'agents sur une zone
        ''' avec en utilisant un gestionnaire d'événements branché sur 
        ''' l'accès aux données.
        ''' </summary>
        ''' <param name="zone">La zone dont on veut récupérer les affectations.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load( _
            ByVal zone As ZoneCL, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AgentZoneCLCollection

            Return InternalLoad(zone, handler)
        End Function

#End Region

#Region " Méthodes de chargement internes "

        Private Shared Function InternalLoad( _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AgentZoneCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim coll As AgentZoneCLCollection = NewInstance()
            ' The events are connected before the query so the handler sees this load's
            ' processing. They are disconnected again below.
            ConnectDataProcessingEvents(coll, worker, handler)

            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "ede.sp_getcol_CL_AGTS_ZONES_All")

            ' A Nothing table gives a Nothing result, not an empty collection, so callers must
            ' test for it.
            If dTable Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dTable)
            End If

            ' Runs whether or not a table came back.
            DisconnectDataProcessingEvents(coll, worker, handler)
            Return coll

        End Function

        Private Shared Function InternalLoad( _
            ByVal zone As ZoneCL, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AgentZoneCLCollection

            ' The zone overloads of Load do not check for Nothing. This check is what protects the
            ' zone.IdZoneCL read below.
            If zone Is Nothing Then Throw New ArgumentNullException("zone")

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim coll As AgentZoneCLCollection = NewInstance()
            ConnectDataProcessingEvents(coll, worker, handler)

            ' Filters by zone id. The same Nothing-table rule applies as in the unfiltered load.
            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "ede.sp_getcol_CL_AGTS_ZONES_Zone", _
                New SqlParameter("@CdZone", zone.IdZoneCL))

            If dTable Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(coll, worker, handler)
            Return coll

        End Function

#End Region

    End Class
End Namespace
