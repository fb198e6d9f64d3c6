' Typed collection of Liquidation entities, built through NewInstance factories, that can also
' load the revenue reductions linked to a Muse liquidation. Both public LoadDiminutionsRecette
' overloads lead to one private loader. That loader runs a stored procedure through an
' InterServicesDataWorker and fills a new collection from the returned table. The optional handler
' is connected to the collection and the worker for the length of the load and disconnected
' afterwards.
Imports Microsoft.Data.SqlClient

Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports GallaTor.Data

Namespace Lordaren.ComptaMuse.Objets

#Region " LiquidationCollection "

    <Serializable()> _
    Public NotInheritable Class LiquidationCollection : Inherits BaseDataEntityCollection(Of Liquidation)

#Region " Constructeurs privés "

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Creational "

        Public Overloads Shared Function NewInstance() As LiquidationCollection
            Return New LiquidationCollection()
        End Function

        Public Overloads Shared Function NewInstance(queryResult As IEnumerable(Of Liquidation)) As LiquidationCollection
            Dim result As LiquidationCollection = LiquidationCollection.NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

#End Region

#Region " Accès aux données "

        ''' <summary>Charge la collection des diminutions de recettes liées à une liquidation</summary>
        ''' <param name="titre">Liquidation à charger</param>
        Public Shared Function LoadDiminutionsRecette(titre As BaseLiquidationMuse) As LiquidationCollection
            ' Loads without progress reporting by passing Nothing as the handler.
            Return InternalLoadDiminutionsRecette(titre, Nothing)
        End Function

        Public Shared Function LoadDiminutionsRecette(titre As BaseLiquidationMuse, handler As EventHandler(Of DataProcessingEventArgs)) As LiquidationCollection
            Return InternalLoadDiminutionsRecette(titre, handler)
        End Function

        Private Shared Function InternalLoadDiminutionsRecette(titre As BaseLiquidationMuse, _
                                                               handler As EventHandler(Of DataProcessingEventArgs)) As LiquidationCollection
            ' Each call uses a fresh worker and a fresh collection, so nothing is shared between
            ' loads.
            If titre Is Nothing Then Throw New ArgumentNullException("titre")
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim result As LiquidationCollection = LiquidationCollection.NewInstance()
            ' Events are connected before the query so the handler can follow both the fetch and
            ' the fill; the disconnect below takes the same three arguments.
            ConnectDataProcessingEvents(result, worker, handler)
            ' The five parameters are taken from the liquidation: accounting code, establishment,
            ' Muse accounting code, exercice and mandate number.
            Dim dTable As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "muse.sp_getcol_MS_ENL_DiminutionsRecette", _
                                                          New SqlParameter("@CdComptabilite", titre.InternalCodeComptabilite), _
                                                          New SqlParameter("@COETAB", titre.CodeEtablissement), _
                                                          New SqlParameter("@COCOMP", titre.CodeComptabiliteMuse), _
                                                          New SqlParameter("@EXERCI", titre.ExerciceMuse), _
                                                          New SqlParameter("@REMAND", titre.NumeroMandat))
            ' A Nothing table makes the method return Nothing rather than an empty collection, so
            ' callers must test the result; an empty table still yields a collection.
            If dTable Is Nothing Then
                result = Nothing
            Else
                result.Fill(True, dTable)
            End If
            DisconnectDataProcessingEvents(result, worker, handler)
            Return result
        End Function

#End Region

    End Class

#End Region

End Namespace
