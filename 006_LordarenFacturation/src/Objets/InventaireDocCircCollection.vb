' Loads every row of the circulation document inventory view into a collection of
' InventaireDocCirc, and fetches the remaining stock as one decimal, both through stored
' procedures on a new InterServices data worker. Each public overload forwards to a private
' method, with or without a progress handler. That method attaches the handler to the worker, and
' to the collection when loading, before the database call and detaches it afterwards. Instances
' come only from NewInstance, because the constructor is private.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data

Namespace Objets

  Public NotInheritable Class InventaireDocCircCollection
    Inherits BaseUpdatableDataEntityCollection(Of InventaireDocCirc)

#Region " Ctor "

    Private Sub New()
      MyBase.New()
    End Sub

#End Region

#Region " Properties "

    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        Return InterServicesDataWorker.NewInstance
      End Get
    End Property

#End Region

#Region " Shared Constructors "

    Shadows Shared Function NewInstance() As InventaireDocCircCollection
      Return New InventaireDocCircCollection
    End Function

    Public Shadows Shared Function NewInstance(ByVal queryResult As IEnumerable(Of InventaireDocCirc)) As InventaireDocCircCollection
      Dim col As InventaireDocCircCollection = InventaireDocCircCollection.NewInstance()
      ' The empty collection from the factory is filled from the sequence by the base
      ' InitializeCollection.
      col.InitializeCollection(queryResult)
      Return col
    End Function

#End Region

#Region " Chargement des données "

    Public Overloads Shared Function Load() As InventaireDocCircCollection
      ' The overloads without a parameter pass Nothing as the handler to the same private method;
      ' GiveStockRestant does the same.
      Return InventaireDocCircCollection.InternalLoad(Nothing)
    End Function

    Public Overloads Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As InventaireDocCircCollection
      Return InventaireDocCircCollection.InternalLoad(handler)
    End Function

    Public Overloads Shared Function GiveStockRestant() As Decimal
      Return InternalGiveStockRestant(Nothing)
    End Function

    Public Overloads Shared Function GiveStockRestant(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As Decimal
      Return InternalGiveStockRestant(handler)
    End Function

    Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As InventaireDocCircCollection
      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As InventaireDocCircCollection = InventaireDocCircCollection.NewInstance
      'Connecte la collection et le worker à l'event handler de chargement des données
      BaseDataEntityCollection(Of InventaireDocCirc).ConnectDataProcessingEvents(col, wrk, handler)

      ' The whole view is read by one stored procedure with no filter; a Nothing table makes the
      ' method return Nothing rather than an empty collection.
      Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_V_INVENTAIRE_DOC_CIRC")
      If dt Is Nothing Then
        col = Nothing
      Else
        Call col.Fill(True, False, dt)
      End If
      'Déconecte la collection et le worker à l'event handler de chargement des données
      BaseDataEntityCollection(Of InventaireDocCirc).DisconnectDataProcessingEvents(col, wrk, handler)

      Return col
    End Function

    Private Overloads Shared Function InternalGiveStockRestant(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As Decimal
      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance

      'Connecte le worker à l'event handler de chargement des données
      BaseDataEntityCollection(Of InventaireDocCirc).ConnectDataProcessingEvents(wrk, handler)

      ' The stock comes back as one scalar, with the handler attached only around this call, as in
      ' InternalLoad.
      Dim obj As Object = wrk.ExecuteScalar(handler, CommandType.StoredProcedure, "dbo.sp_Give_StockRestant_V_INVENTAIRE_DOC_CIRC")
      'Déconecte le worker à l'event handler de chargement des données
      BaseDataEntityCollection(Of InventaireDocCirc).DisconnectDataProcessingEvents(wrk, handler)
      ' A Nothing or database NULL result from the scalar call gives a stock of 0.
      If obj Is Nothing OrElse obj Is DBNull.Value Then
        Return 0D
      Else
        ' CDec converts the scalar, so a value that is not numeric throws InvalidCastException
        ' here.
        Return CDec(obj)
      End If

    End Function

#End Region

  End Class

End Namespace
