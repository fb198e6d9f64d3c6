Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Data.DataTables
Imports GallaTor.Extensions.Types
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient


Namespace Elevage.Objets.Gds
    ''' <summary>
    ''' Collection des Asda de cheptels.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CheptelAsdaCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of CheptelAsda)
#Region "Constructor"

        ''' <summary>
        ''' Crée une nouvelle instance de la classe <see cref="CheptelAsdaCollection"/>.
        ''' </summary>
        Private Sub New()
            ' Private so that instances are only created through NewInstance or one of the Load
            ' functions.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Crée une nouvelle instance à partir des données sérialisées de la collection.
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo pour manipuler les données sérialisées.</param>
        ''' <param name="context">Contexte source de la sérialisation.</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Deserialization constructor needed by ISerializable; it only hands the data to the
            ' base collection.
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Serialization"
        ''' <summary>
        ''' Sérialise les données de l'instance pour la sérialisation.
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo pour manipuler les données sérialisées.</param>
        ''' <param name="context">Contexte source de la sérialisation.</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The collection adds no fields of its own, so everything is written by the base
            ' class.
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Initializer"
        ''' <summary>
        ''' Nouvelle instance vide de la collection.
        ''' </summary>
        ''' <returns>Une nouvelle instance vide de la collection.</returns>
        Public Shared Shadows Function NewInstance() As CheptelAsdaCollection
            Return New CheptelAsdaCollection()
        End Function

        ''' <summary>
        ''' Initialise une nouvelle instance <see cref="CheptelAsdaCollection"/> avec les
        ''' données provenant d'une requête.
        ''' </summary>
        ''' <param name="queryResult"> Collection d'Asda de cheptels provenant d'une requete </param>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of CheptelAsda)) As CheptelAsdaCollection
            ' Shadows the base NewInstance(queryResult) so that callers get a
            ' CheptelAsdaCollection rather than the base type.
            Dim col As CheptelAsdaCollection = Lordaren.Elevage.Objets.Gds.CheptelAsdaCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
#End Region

#Region "Chargement des données"
        ''' <summary>
        ''' Charge la collection pour un cheptel donné.
        ''' </summary>
        ''' <param name="chept">Cheptel</param>
        Public Shared Function Load(chept As Belterex.Cheptel) As CheptelAsdaCollection
            If chept Is Nothing Then
                Throw New ArgumentNullException(NameOf(chept))
            End If

            ' A cheptel whose NumeroCheptel is Nothing does not throw here; LoadCheptel returns
            ' Nothing for it.
            Return LoadCheptel(chept.NumeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection pour un cheptel donné.
        ''' </summary>
        ''' <param name="chept">Cheptel</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(chept As Belterex.Cheptel, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            If chept Is Nothing Then
                Throw New ArgumentNullException(NameOf(chept))
            End If

            Return LoadCheptel(chept.NumeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge la collection pour un cheptel donné.
        ''' </summary>
        ''' <param name="numeroCheptel">Numero de cheptel</param>
        Public Shared Function Load(numeroCheptel As Belterex.IdentifiantCheptel) As CheptelAsdaCollection
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException(NameOf(numeroCheptel))
            End If

            Return LoadCheptel(numeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection pour un cheptel donné.
        ''' </summary>
        ''' <param name="numeroCheptel">Numero de cheptel</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(numeroCheptel As Belterex.IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException(NameOf(numeroCheptel))
            End If

            Return LoadCheptel(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge la collection complète de tous les Asda, filtrée par les "actifs"
        ''' </summary>
        ''' <param name="bOnlyActif">Ne conserve que les actifs</param>
        Public Shared Function Load(bOnlyActif As Boolean) As CheptelAsdaCollection
            Return LoadAll(bOnlyActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection complète de tous les Asda, filtrée par les "actifs"
        ''' </summary>
        ''' <param name="bOnlyActif">Ne conserve que les actifs</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(bOnlyActif As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            Return LoadAll(bOnlyActif, handler)
        End Function

        ''' <summary>
        ''' Charge la collection complète de tous les Asda d'un certain type et pour une certaine date.
        ''' </summary>
        ''' <param name="typAsda">le type d'Asda recherché</param>
        ''' <param name="dtRech">la date de recherche</param>
        Public Shared Function Load(typAsda As String, dtRech As Date) As CheptelAsdaCollection
            ' Only Nothing is rejected; an empty type string is passed on to the stored procedure
            ' unchanged.
            If typAsda Is Nothing Then
                Throw New ArgumentNullException(NameOf(typAsda))
            End If
            Return LoadTypeDate(typAsda, dtRech, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection complète de tous les Asda d'un certain type et pour une certaine date.
        ''' </summary>
        ''' <param name="typAsda">le type d'Asda recherché</param>
        ''' <param name="dtRech">la date de recherche</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(typAsda As String, dtRech As Date, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            If typAsda Is Nothing Then
                Throw New ArgumentNullException(NameOf(typAsda))
            End If
            Return LoadTypeDate(typAsda, dtRech, handler)
        End Function

        Private Shared Function LoadCheptel(numeroCheptel As Belterex.IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            ' Returns Nothing instead of throwing; the public overloads that take an identifier
            ' have already rejected Nothing.
            If numeroCheptel Is Nothing Then
                Return Nothing
            End If

            Dim dWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim myCol As CheptelAsdaCollection = CheptelAsdaCollection.NewInstance()
            ' Events are connected before the query so that the handler receives progress from
            ' both the worker and the fill.
            BaseDataEntityCollection(Of CheptelAsda).ConnectDataProcessingEvents(myCol, dWorker, handler)

            ' The handler is also passed to the worker, so it gets messages during the query as
            ' well as during the fill.
            Dim dTable As DataTable = dWorker.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_GDS_CHEPTEL_ASDA_Cheptel",
                                                           New SqlParameter("@Cheptel", numeroCheptel.Numero))

            ' A Nothing table gives a Nothing result, not an empty collection, so callers must
            ' test for Nothing.
            If (dTable Is Nothing) Then
                myCol = Nothing
            Else
                myCol.Fill(True, False, dTable)
            End If

            ' Pairs with the connect call above and is called even when myCol has been set to
            ' Nothing.
            BaseDataEntityCollection(Of CheptelAsda).DisconnectDataProcessingEvents(myCol, dWorker, handler)

            Return myCol
        End Function

        Private Shared Function LoadAll(bOnlyActif As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            Dim dWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim myCol As CheptelAsdaCollection = CheptelAsdaCollection.NewInstance()
            BaseDataEntityCollection(Of CheptelAsda).ConnectDataProcessingEvents(myCol, dWorker, handler)

            ' With bOnlyActif False the procedure is asked for every row, active or not.
            Dim dTable As DataTable = dWorker.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_GDS_CHEPTEL_ASDA",
                                                           New SqlParameter("@OnlyActif", bOnlyActif))

            If (dTable Is Nothing) Then
                myCol = Nothing
            Else
                myCol.Fill(True, False, dTable)
            End If

            BaseDataEntityCollection(Of CheptelAsda).DisconnectDataProcessingEvents(myCol, dWorker, handler)

            Return myCol
        End Function

        Private Shared Function LoadTypeDate(typAsda As String, dtRech As Date, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAsdaCollection
            Dim dWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim myCol As CheptelAsdaCollection = CheptelAsdaCollection.NewInstance()
            BaseDataEntityCollection(Of CheptelAsda).ConnectDataProcessingEvents(myCol, dWorker, handler)

            ' dtRech is sent exactly as given, including any time of day it carries.
            Dim dTable As DataTable = dWorker.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_GDS_CHEPTEL_ASDA_TypeAsdaDtRech",
                                                           {New SqlParameter("@TypeAsda", typAsda),
                                                            New SqlParameter("@DtRech", dtRech)})

            ' Same rule as the other loaders: a Nothing table gives Nothing.
            If (dTable Is Nothing) Then
                myCol = Nothing
            Else
                myCol.Fill(True, False, dTable)
            End If

            BaseDataEntityCollection(Of CheptelAsda).DisconnectDataProcessingEvents(myCol, dWorker, handler)

            Return myCol
        End Function

#End Region

    End Class
End Namespace
