' Builds collections of presented-bovine alerts, either from an in-memory sequence or by loading
' one animal's alerts from the database. The LoadAll, LoadActifs and LoadLevees overloads all go
' through InternalLoad. They differ only in the two filter flags sent to the stored procedure and
' in whether a progress handler is supplied. InternalLoad connects the handler's data-processing
' events between the collection and the data worker for the length of the query, then disconnects
' them.
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Objets.Core
Imports GallaTor.SqlServer

Namespace Objets.ManifElevage

    <Serializable()>
    Public NotInheritable Class AlerteBovinPresenteCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of AlerteBovinPresente)

#Region "Constructeurs (Public, Private, Shared)"

        ''' <summary>
        ''' The constructor is private, so instances come only from the NewInstance factories and
        ''' the loaders.
        ''' </summary>
        Private Sub New()
        End Sub


        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Implémentation de l'interface ISerializable"

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Création d'une collection"

        Public Shared Shadows Function NewInstance() As AlerteBovinPresenteCollection
            Return New AlerteBovinPresenteCollection()
        End Function

        ''' <summary>
        ''' Creates an empty collection, then fills it from the given query results.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of AlerteBovinPresente)) As AlerteBovinPresenteCollection
            Dim col As AlerteBovinPresenteCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region "Chargement de la collection"

        ''' <summary>
        ''' Renvoie toutes les alertes d'un bovin présenté.
        ''' </summary>
        ''' <param name="bov"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function LoadAll(ByVal bov As BovinPresente) As AlerteBovinPresenteCollection
            ' Passing both flags as True asks the procedure for active and lifted alerts alike.
            ' LoadActifs passes True and False, and LoadLevees passes False and True.
            Return InternalLoad(bov, True, True, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie toutes les alertes d'un bovin présenté.
        ''' </summary>
        ''' <param name="bov"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function LoadAll(ByVal bov As BovinPresente, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AlerteBovinPresenteCollection
            Return InternalLoad(bov, True, True, handler)
        End Function

        Public Shared Function LoadActifs(ByVal bov As BovinPresente) As AlerteBovinPresenteCollection
            Return InternalLoad(bov, True, False, Nothing)
        End Function

        Public Shared Function LoadActifs(ByVal bov As BovinPresente, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AlerteBovinPresenteCollection
            Return InternalLoad(bov, True, False, handler)
        End Function

        Public Shared Function LoadLevees(ByVal bov As BovinPresente) As AlerteBovinPresenteCollection
            Return InternalLoad(bov, False, True, Nothing)
        End Function

        Public Shared Function LoadLevees(ByVal bov As BovinPresente, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AlerteBovinPresenteCollection
            Return InternalLoad(bov, False, True, handler)
        End Function

        Private Shared Function InternalLoad(ByVal bov As BovinPresente, ByVal bActifs As Boolean, ByVal bLevees As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AlerteBovinPresenteCollection
            ' A missing animal is rejected up front, since its IdBovin is the query key.
            If bov Is Nothing Then
                Throw New ArgumentNullException("bov")
            End If
            Dim map As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As AlerteBovinPresenteCollection = NewInstance()
            ' Events are connected before the query so progress raised while reading reaches the
            ' handler. They are disconnected once filling is done.
            ConnectDataProcessingEvents(col, map, handler)
            Dim dTbl As DataTable = map.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_MANELV_ALERTES_Bovin", _
                                              New SqlParameter("@CdBovin", bov.IdBovin), _
                                              New SqlParameter("@bActifs", bActifs), _
                                              New SqlParameter("@bLevees", bLevees))
            ' When the worker returns no table the result is Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If dTbl Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTbl)
            End If
            DisconnectDataProcessingEvents(col, map, handler)
            Return col
        End Function

#End Region

    End Class

End Namespace
