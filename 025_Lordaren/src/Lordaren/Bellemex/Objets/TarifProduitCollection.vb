' Holds the set of TarifProduit entities stored for one product, filled from a single
' stored-procedure result table. Instances are created only through the shared NewInstance and
' Load methods, because the constructor is private. Both Load overloads go through InternalLoad,
' which optionally wires a data-processing event handler to the worker around the query. The
' result is Nothing when the product is null or the query returns no table.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets
<Serializable()> Public NotInheritable Class TarifProduitCollection
    Inherits BaseDataEntityCollection(Of TarifProduit)

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the TarifProduitCollection class.
    ''' </summary>
    Private Sub New()

        MyBase.New()

    End Sub

#End Region

#Region "Serialization implementation"

    ''' <summary>
    ''' Initializes a new instance of the TarifProduitCollection class for serialization.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)

        MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region "Shared collection class data access methods"

    ''' <summary>
    ''' Returns an empty collection, which is the starting point for both the query-result overload
    ''' and InternalLoad.
    ''' </summary>
    Public Shared Function NewInstance() As TarifProduitCollection

        Return New TarifProduitCollection()

    End Function

    ''' <summary>
    ''' Wraps an existing sequence of entities, for example the output of a LINQ query over another
    ''' collection, without any database access.
    ''' </summary>
    Public Shared Function NewInstance(queryResult As IEnumerable(Of TarifProduit)) As TarifProduitCollection

        Dim result = NewInstance()
        result.InitializeCollection(queryResult)
        Return result

    End Function

    Public Shared Function Load(prd As Produit) As TarifProduitCollection

        Return InternalLoad(prd, Nothing)

    End Function

    Public Shared Function Load(prd As Produit, handler As EventHandler(Of DataProcessingEventArgs)) As TarifProduitCollection

        Return InternalLoad(prd, handler)

    End Function

    Private Shared Function InternalLoad(prd As Produit, handler As EventHandler(Of DataProcessingEventArgs)) As TarifProduitCollection

        ' A null product returns Nothing rather than an empty collection.
        If prd Is Nothing Then Return Nothing

        Dim worker = InterServicesDataWorker.NewInstance()
        Dim result = NewInstance()
        ' The handler is connected before the query so that progress events raised during
        ' GetDataTable reach it. The same handler is also passed to GetDataTable.
        ConnectDataProcessingEvents(result, worker, handler)

        Dim dTable = worker.GetDataTable(handler, CommandType.StoredProcedure,
                                         "octave.sp_getcol_TARIF_PRODUIT_Produit",
                                         {
                                                 New SqlParameter("@TpProduit", prd.IdProduit)
                                         })

        ' A missing table discards the empty collection, so callers get Nothing rather than an
        ' empty list.
        If dTable Is Nothing Then
            result = Nothing
        Else
            result.Fill(True, dTable)
        End If

        ' Disconnecting after the fill removes the handler link made above, so it is not left
        ' attached to the worker.
        DisconnectDataProcessingEvents(result, worker, handler)
        Return result
    End Function

#End Region

End Class
End Namespace
