' Loads lists of Paiement entities through stored procedures, filtered by invoice, by bordereau,
' or by validation type and TypeCotisation. Each public Load overload forwards to one private
' loader, passing Nothing when no processing handler is given. A loader throws
' ArgumentNullException for a Nothing argument and returns Nothing for a key of 0 or less.
' Otherwise it attaches the handler, fills a fresh collection from the returned table and detaches
' the handler before returning. Instances are created only through NewInstance, since both
' constructors are private.
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace Objets
<Serializable()> _
Public NotInheritable Class PaiementCollection
    Inherits BaseUpdatableDataEntityCollection(Of Paiement)

#Region " Construction / Destruction de l'objet "
    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Implémentation des propriétés abstraites héritées "
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return InterServicesDataWorker.NewInstance()
        End Get
    End Property
#End Region

#Region " Shared - Méthode NewInstance() "
    Public Shared Function NewInstance() As PaiementCollection
        Return New PaiementCollection
    End Function

    ''' <summary>
    ''' Builds the collection from entities already in memory through InitializeCollection instead
    ''' of querying the database.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Paiement)) As PaiementCollection
        Dim col As PaiementCollection = PaiementCollection.NewInstance()
        col.InitializeCollection(queryResult)
        Return col
    End Function
#End Region

#Region " Shared - Méthode Load() "
    Public Shared Function Load(fact As Facture) As PaiementCollection
        Return LoadFact(fact, Nothing)
    End Function

    Public Shared Function Load(fact As Facture, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        Return LoadFact(fact, handler)
    End Function

    ''' <summary>
    ''' typeValidation is passed to the procedure as given; only typCot is checked.
    ''' </summary>
    Public Shared Function Load(ByVal typeValidation As String, typCot As TypeCotisation) As PaiementCollection
        Return LoadValidTypeCot(typeValidation, typCot, Nothing)
    End Function

    Public Shared Function Load(ByVal typeValidation As String, typCot As TypeCotisation, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        Return LoadValidTypeCot(typeValidation, typCot, handler)
    End Function

    Public Shared Function Load(bord As Bordereau) As PaiementCollection
        Return LoadBord(bord, Nothing)
    End Function

    Public Shared Function Load(bord As Bordereau, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        Return LoadBord(bord, handler)
    End Function

    Private Shared Function LoadFact(fact As Facture, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        If fact Is Nothing Then Throw New ArgumentNullException("fact")
        If fact.IdFacture <= 0 Then Return Nothing

        'Initialisation des objets de travail
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Dim col As PaiementCollection = PaiementCollection.NewInstance()
        ' The handler is connected before GetDataTable and Fill and disconnected after them, so it
        ' stays attached only for this load.
        BaseDataEntityCollection(Of Paiement).ConnectDataProcessingEvents(col, worker, handler)

        'Chargement de la collection des ID des objets Paiement
        Dim dTable As DataTable
        dTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_PAIEMENT_Facture", New Microsoft.Data.SqlClient.SqlParameter("@CdFacture", fact.IdFacture))

        'Chargement des objets de la collection
        If dTable Is Nothing Then
            ' A Nothing table gives a Nothing result rather than an empty collection, so callers
            ' must check for Nothing.
            col = Nothing
        Else
            col.Fill(True, False, dTable)
        End If

        BaseDataEntityCollection(Of Paiement).DisconnectDataProcessingEvents(col, worker, handler)
        Return col
    End Function

    Private Shared Function LoadValidTypeCot(ByVal typeValidation As String, typCot As TypeCotisation, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        If typCot Is Nothing Then Throw New ArgumentNullException("typCot")
        If typCot.IdTypeCotisation <= 0 Then Return Nothing

        'Initialisation des objets de travail
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Dim col As PaiementCollection = PaiementCollection.NewInstance()
        BaseDataEntityCollection(Of Paiement).ConnectDataProcessingEvents(col, worker, handler)

        'Chargement de la collection des ID des objets Paiement
        Dim dTable As DataTable
        ' Both filters go to the procedure as separate parameters, the second one taken from the
        ' TypeCotisation's id.
        dTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_PAIEMENT_ValideForBordereau",
                                     New Microsoft.Data.SqlClient.SqlParameter("@CdTypeValidation", typeValidation),
                                     New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation))

        'Chargement des objets de la collection
        If dTable Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, False, dTable)
        End If

        BaseDataEntityCollection(Of Paiement).DisconnectDataProcessingEvents(col, worker, handler)
        Return col
    End Function

    Private Shared Function LoadBord(bord As Bordereau, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PaiementCollection
        If bord Is Nothing Then Throw New ArgumentNullException("bord")
        If bord.IdBordereau <= 0 Then Return Nothing

        'Initialisation des objets de travail
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Dim col As PaiementCollection = PaiementCollection.NewInstance()
        BaseDataEntityCollection(Of Paiement).ConnectDataProcessingEvents(col, worker, handler)

        'Chargement de la collection des ID des objets Paiement
        Dim dTable As DataTable
        dTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_PAIEMENT_Bordereau", New Microsoft.Data.SqlClient.SqlParameter("@CdBordereau", bord.IdBordereau))

        'Chargement des objets de la collection
        If dTable Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, False, dTable)
        End If

        BaseDataEntityCollection(Of Paiement).DisconnectDataProcessingEvents(col, worker, handler)
        Return col
    End Function
#End Region

End Class
End Namespace
