' Holds article categories loaded either for all organisations or for one, with writes going
' through the same data worker as single categories. Both loaders follow one sequence: create an
' empty collection, connect the worker's processing events to the optional handler, fetch the
' table through a stored procedure, fill the collection, then disconnect the events. When no table
' comes back, the loader returns Nothing instead of a collection. The private constructor means
' instances come only from NewInstance or Load.
Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Objets

    <Serializable()>
    Public NotInheritable Class CategorieArticleCollection
        Inherits BaseUpdatableDataEntityCollection(Of CategorieArticle)

        Private Sub New()
            MyBase.New()
        End Sub

#Region " Accès aux données "

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As CategorieArticleCollection
            Return New CategorieArticleCollection()
        End Function
        ''' <summary>
        ''' The base InitializeCollection adds the given categories to a fresh collection.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of CategorieArticle)) As CategorieArticleCollection
            Dim col = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        Public Shared Function Load() As CategorieArticleCollection
            Return LoadAll(Nothing)
        End Function
        ''' <summary>
        ''' The handler receives processing events raised while the table is fetched.
        ''' </summary>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieArticleCollection
            Return LoadAll(handler)
        End Function
        Public Shared Function Load(ByVal orga As Organisme) As CategorieArticleCollection
            ' The organisation is required before any query is sent.
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            Return LoadOrganisme(orga, Nothing)
        End Function
        Public Shared Function Load(ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieArticleCollection
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            Return LoadOrganisme(orga, handler)
        End Function


#End Region ' Accès aux données 

#Region " Méthodes de chargement (privées) "
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieArticleCollection

            Dim w = InterServicesDataWorker.NewInstance()
            Dim col = NewInstance()

            ' Events are connected before the fetch so the handler sees its progress, and are
            ' disconnected after filling whether or not a table came back.
            ConnectDataProcessingEvents(col, w, handler)
            Dim dt As DataTable = _
                w _
                    .GetDataTable(handler, _
                                  CommandType.StoredProcedure, "dbo.sp_getcol_FAC_CATEGORIE_ARTICLE_All")

            ' A Nothing table yields Nothing, not an empty collection, so callers must test the
            ' result.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(col, w, handler)
            Return col

        End Function

        Private Shared Function LoadOrganisme(ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategorieArticleCollection

            Dim w = InterServicesDataWorker.NewInstance()
            Dim col = NewInstance()

            ConnectDataProcessingEvents(col, w, handler)
            ' Same sequence as LoadAll, with the organisation id as the only filter parameter.
            Dim dt As DataTable = _
                w _
                    .GetDataTable(handler, _
                                  CommandType.StoredProcedure, "dbo.sp_getcol_FAC_CATEGORIE_ARTICLE_Organisme", _
                                                               New SqlParameter("@CdOrganisme", orga.IdOrganisme))

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(col, w, handler)
            Return col

        End Function

#End Region ' Méthodes de chargement (privées) 

    End Class ' CategorieArticleCollection

End Namespace
