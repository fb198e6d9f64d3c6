' Creates and loads collections of TypeCotisationCoupDurVolailleDetail entities, each load
' covering a single cotisation type code. Every Load overload funnels into InternalLoad.
' InternalLoad opens an InterServices worker, hooks the optional progress handler to both the list
' and the worker, runs the collection procedure, fills the list from the returned table and then
' unhooks the handler. The collection saves through the same InterServices source as its items.
Imports System.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core

Namespace Objets
    ''' <summary>
    ''' Collection d'objets métiers <see cref="TypeCotisationCoupDurVolailleDetail"></see>
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TypeCotisationCoupDurVolailleDetailCollection
        Inherits BaseUpdatableDataEntityCollection(Of TypeCotisationCoupDurVolailleDetail)

#Region "Gestion de la collection"

        ''' <summary>
        ''' Private, so instances come only from NewInstance or the Load overloads.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Obtient la connexion de l'utilisateur aux données interservices afin de mettre à jour
        ''' les informations en base de données. Aucune autre source n'est actualisée
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' A new worker is returned on every access.
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ' This code is used for deserialization.
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ' This code is used for serialization.
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Méthodes de classe pour créer et charger une collection"

        Public Shared Function NewInstance() As TypeCotisationCoupDurVolailleDetailCollection
            Return New TypeCotisationCoupDurVolailleDetailCollection
        End Function

        ''' <summary>
        ''' Wraps entities already in memory, such as a query result, without reading the database.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of TypeCotisationCoupDurVolailleDetail)) As TypeCotisationCoupDurVolailleDetailCollection
            Dim col As TypeCotisationCoupDurVolailleDetailCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Chargement de la collection des à partir du type cotisation
        ''' </summary>
        ''' <param name="typeCot">Type cotisation</param>
        ''' <returns></returns>
        Public Shared Function Load(typeCot As Objets.TypeCotisation) As TypeCotisationCoupDurVolailleDetailCollection
            ' A Nothing cotisation type yields Nothing, not an exception and not an empty
            ' collection, so callers must test the result.
            If typeCot Is Nothing Then
                Return Nothing
            End If
            Return InternalLoad(typeCot.IdTypeCotisation, Nothing)
        End Function

        Public Shared Function Load(typeCot As Objets.TypeCotisation,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCoupDurVolailleDetailCollection
            If typeCot Is Nothing Then
                Return Nothing
            End If
            Return InternalLoad(typeCot.IdTypeCotisation, handler)
        End Function

        ''' <summary>
        ''' Etablissement de /'intégralité des lignes d'une cotisation de type coupure
        ''' </summary>
        ''' <param name="cdTypeCotisation">Type de Cotisation</param>
        Public Shared Function Load(cdTypeCotisation As Integer) As TypeCotisationCoupDurVolailleDetailCollection
            ' Unlike the object overloads, the code is passed on without any check; the result
            ' then depends only on what the procedure returns for it.
            Return InternalLoad(cdTypeCotisation, Nothing)
        End Function

        Public Shared Function Load(cdTypeCotisation As Integer,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCoupDurVolailleDetailCollection
            Return InternalLoad(cdTypeCotisation, handler)
        End Function

        Private Shared Function InternalLoad(cdTypeCotisation As Integer,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCoupDurVolailleDetailCollection
            Dim worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim list As TypeCotisationCoupDurVolailleDetailCollection = NewInstance()
            ' Events are connected before the query so the handler sees progress raised during
            ' GetDataTable and Fill. They are disconnected again before returning, on both
            ' branches.
            ConnectDataProcessingEvents(list, worker, handler)
            Dim dTable As DataTable = worker.GetDataTable(
                                            handler,
                                            CommandType.StoredProcedure,
                                            "dbo.sp_getcol_FAC_TYPE_COTISATION_DETAIL_CDVOL",
                                            New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", cdTypeCotisation))
            ' Only a Nothing table gives a Nothing result; a table without rows still gives a
            ' collection object.
            If dTable Is Nothing Then
                list = Nothing
            Else
                list.Fill(True, False, dTable)
            End If

            DisconnectDataProcessingEvents(list, worker, handler)
            Return list
        End Function

#End Region 'Méthodes de classe pour créer et charger une collection

    End Class 'TypeCotisationCoupDurVolailleDetailCollection

End Namespace 'Lordaren.Facturation.Objets
