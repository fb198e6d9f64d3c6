Imports System.Runtime.Serialization
Imports System.Security
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets

Namespace Objets

    <Serializable()> _
    Public NotInheritable Class LotCdeCollection

        Inherits BaseUpdatableDataEntityCollection(Of LotCde)

#Region " Constructors, IscNotYetAvailable "

        ''' <summary>
        ''' The constructor is private, so instances come only from the NewInstance and Load
        ''' factories.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The runtime calls this when deserializing; the base class reads back all state.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Writes nothing of its own. Any field added to this class would have to be written here
        ''' and read back in the constructor above.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " BaseUpdatableDataEntityCollection Overrides "

        ''' <summary>
        ''' The base class uses this worker for updates. It is the same worker type that
        ''' LoadOrgaAnnee reads with.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

#End Region

#Region " Implementation of abstract ActiveFactory methods "

        ''' <summary>
        ''' Shadows hides the base factory, so callers get a typed, empty LotCdeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As LotCdeCollection
            Return New LotCdeCollection
        End Function

        ''' <summary>
        ''' Builds the collection from the given results without a database query.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of LotCde)) As LotCdeCollection
            ' The collection starts empty and is then filled in memory from queryResult.
            Dim coll As LotCdeCollection = NewInstance()

            coll.InitializeCollection(queryResult)

            Return coll
        End Function

#End Region

#Region " Public Shared Factories "

        Public Shared Function Load(ByVal orga As InterServices.Objets.Organisme, ByVal an As Annee) As LotCdeCollection
            ' Passing Nothing as the handler means no processing events are reported during the
            ' load.
            Return LoadOrgaAnnee(orga, an, Nothing)
        End Function

        Public Shared Function Load(ByVal orga As InterServices.Objets.Organisme, ByVal an As Annee, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LotCdeCollection
            Return LoadOrgaAnnee(orga, an, handler)
        End Function

        ''' <summary>
        ''' Both organisation and year are required. The year is sent as its two-digit notation.
        ''' </summary>
        Private Shared Function LoadOrgaAnnee(ByVal orga As InterServices.Objets.Organisme, ByVal an As Annee, _
                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LotCdeCollection
            ' A missing argument fails here, before any worker is created or the procedure runs.
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim col As LotCdeCollection = NewInstance()
            ' Connected before the query so that the handler gets the worker's processing events
            ' during GetDataTable. It is disconnected again afterwards.
            BaseDataEntityCollection(Of LotCde).ConnectDataProcessingEvents(col, worker, handler)

            ' The procedure receives the organisation's IdOrganisme and the year's
            ' Notation2Chiffres. Its rows become the collection's items.
            Dim dt As DataTable = _
            worker.GetDataTable(handler, _
                                CommandType.StoredProcedure, _
                                "dbo.sp_get_FAC_CDE_LOTCOMMANDES_AnneeOrga", _
                                New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                New SqlParameter("@Annee", an.Notation2Chiffres)
            )

            ' Returns Nothing, not an empty collection, when no table comes back. Callers must
            ' check for it.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Rows of dt become LotCde items through the base class's Fill.
                col.Fill(True, True, dt)
            End If
            ' When dt was Nothing, col is already Nothing here, so the disconnect receives Nothing
            ' for the collection.
            BaseDataEntityCollection(Of LotCde).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

#End Region

    End Class

End Namespace
