' Loads TarifArticle rows into a typed collection by calling SQL Server stored procedures through
' InterServicesDataWorker. The public Load overloads only pick a private loader by filter: all
' rows, active at a date, by category, reference or organisme, with or without a progress handler.
' The loaders that take an object check it for Nothing and either re-enter the code-based
' overloads or read the codes straight from the object. Each loader that queries runs the same
' sequence: new worker, empty collection, connect events, fetch a DataTable, fill, disconnect. A
' missing table gives Nothing rather than an empty collection, so callers must test the result.
Imports System.Runtime.Serialization

Imports GallaTor.Data
Imports GallaTor.Objets.Core

Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Imports Microsoft.Data.SqlClient

Namespace Objets

  ''' <summary>
  ''' Collection d'objets <see cref="TarifArticle"/>.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class TarifArticleCollection
      Inherits BaseUpdatableDataEntityCollection(Of TarifArticle)

#Region "Constructeurs"

    ''' <summary>
    ''' Private so that instances come only from NewInstance, which every loader uses to get its
    ''' empty starting collection.
    ''' </summary>
    Private Sub New()
      ' Constructeur privé pour initialisation par la factory NewInstance();
    End Sub

    ''' <summary>
    ''' Gives the base collection the same worker type that every loader below reads with, creating
    ''' a new instance each time the property is read.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
      Get
        Return InterServicesDataWorker.NewInstance
      End Get
    End Property


#End Region

#Region "Sérialisation"

    ''' <summary>
    ''' Deserialization constructor; all state is restored by the base collection, as this class
    ''' declares no fields of its own.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Writes nothing beyond the base data, matching the constructor above that reads only base
    ''' data.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region


#Region "Méthodes de classe"

    Public Shared Function NewInstance() As TarifArticleCollection
      Return New TarifArticleCollection()
    End Function

    ''' <summary>
    ''' Builds a collection from items already in memory, such as a query result, without any
    ''' database access.
    ''' </summary>
    Public Shared Function NewInstance(queryResult As IEnumerable(Of TarifArticle)) As TarifArticleCollection
      Dim col As TarifArticleCollection = NewInstance()

      col.InitializeCollection(queryResult)

      Return col
    End Function

    ''' <summary>
    ''' No parameters are sent, so the procedure returns tariffs without any date or code filter.
    ''' </summary>
    Public Shared Function Load() As TarifArticleCollection
      Return LoadAll(Nothing)
    End Function

    Public Shared Function Load(handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadAll(handler)
    End Function

    Public Shared Function Load(dtActif As Date) As TarifArticleCollection
      Return LoadActif(dtActif, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActif(dtActif, handler)
    End Function

    ''' <summary>
    ''' Takes the category code from the object; a Nothing category raises ArgumentNullException
    ''' before any query is made.
    ''' </summary>
    Public Shared Function Load(dtActif As Date, cat As CategorieArticle) As TarifArticleCollection
      Return LoadActifCat(dtActif, cat, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, cat As CategorieArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifCat(dtActif, cat, handler)
    End Function

    Public Shared Function Load(dtActif As Date, cdCategorie As String) As TarifArticleCollection
      Return LoadActifCat(dtActif, cdCategorie, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, cdCategorie As String, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifCat(dtActif, cdCategorie, handler)
    End Function

    ''' <summary>
    ''' The reference supplies both its category code and its own id, so the query filters on date,
    ''' category and reference together.
    ''' </summary>
    Public Shared Function Load(dtActif As Date, ref As ReferenceArticle) As TarifArticleCollection
      Return LoadActifRef(dtActif, ref, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, ref As ReferenceArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifRef(dtActif, ref, handler)
    End Function

    Public Shared Function Load(dtActif As Date, cdCategorie As String, cdReference As String) As TarifArticleCollection
      Return LoadActifRef(dtActif, cdCategorie, cdReference, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, cdCategorie As String, cdReference As String, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifRef(dtActif, cdCategorie, cdReference, handler)
    End Function

    ''' <summary>
    ''' With TriState.Null the cotisation flag is not filtered; True or False limits the result to
    ''' cotisation or non-cotisation articles, as worked out in LoadActifOrga.
    ''' </summary>
    Public Shared Function Load(dtActif As Date, orga As Organisme, filterArticleCotisation As TriState) As TarifArticleCollection
      Return LoadActifOrga(dtActif, orga, filterArticleCotisation, Nothing)
    End Function

    Public Shared Function Load(dtActif As Date, orga As Organisme, filterArticleCotisation As TriState, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifOrga(dtActif, orga, filterArticleCotisation, handler)
    End Function

    ''' <summary>
    ''' No date is sent, so the result is not limited to tariffs active on a given day; the
    ''' organisme code comes from the category itself.
    ''' </summary>
    Public Shared Function Load(cat As CategorieArticle) As TarifArticleCollection
        Return LoadCat(cat, Nothing)
    End Function

    Public Shared Function Load(cat As CategorieArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadCat(cat, handler)
    End Function

    Public Shared Function Load(ref As ReferenceArticle) As TarifArticleCollection
      Return LoadRef(ref, Nothing)
    End Function

    Public Shared Function Load(ref As ReferenceArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadRef(ref, handler)
    End Function

    ''' <summary>
    ''' Charge les tarifs actifs de type forfait CIE pour un organisme.
    ''' </summary>
    ''' <param name="dtActif"></param>
    ''' <param name="orga"></param>
    ''' <returns></returns>
    Public Shared Function LoadForfaitCIE(dtActif As Date, orga As Organisme) As TarifArticleCollection
      ' Returns Nothing when the organisme query yields no table, and an empty collection when no
      ' tariff qualifies.
      Return LoadActifForfaitCIE(dtActif, orga, Nothing)
    End Function

    Public Shared Function LoadForfaitCIE(dtActif As Date, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Return LoadActifForfaitCIE(dtActif, orga, handler)
    End Function


    Private Shared Function LoadAll(handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As TarifArticleCollection = NewInstance

      ' Events are connected before the query so that the handler can receive processing
      ' notifications raised while the table is fetched.
      ConnectDataProcessingEvents(col, worker, handler)
      Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_All")
      ' A Nothing table stands for a failed or absent read; the method returns Nothing, while a
      ' table with zero rows gives an empty collection.
      If tblCol Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, tblCol)
      End If
      DisconnectDataProcessingEvents(col, worker, handler)

      Return col
    End Function

    Private Shared Function LoadActif(dtActif As Date, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As TarifArticleCollection = NewInstance

      ConnectDataProcessingEvents(col, worker, handler)
      Dim params() As SqlParameter = {
        New SqlParameter("@Dt", dtActif)
      }
      Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_Actif", params)
      If tblCol Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, tblCol)
      End If
      DisconnectDataProcessingEvents(col, worker, handler)

      Return col
    End Function

    Private Shared Function LoadActifCat(dtActif As Date, cat As CategorieArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      If cat Is Nothing Then
        Throw New ArgumentNullException("cat")
      End If
      ' Re-enters the public Load overloads with the category code and the same handler, so the
      ' query logic exists only in the code-based loader.
      Return Load(dtActif, cat.IdCategorie, handler)
    End Function

    Private Shared Function LoadActifCat(dtActif As Date, cdCategorie As String, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As TarifArticleCollection = NewInstance

      ConnectDataProcessingEvents(col, worker, handler)
      Dim params() As SqlParameter = {
        New SqlParameter("@Dt", dtActif),
        New SqlParameter("@CdCategorie", cdCategorie)
      }
      ' Filters on both the active date and the category code.
      Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorie", params)
      If tblCol Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, tblCol)
      End If
      DisconnectDataProcessingEvents(col, worker, handler)

      Return col
    End Function

    Private Shared Function LoadActifRef(dtActif As Date, ref As ReferenceArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      If ref Is Nothing Then
        Throw New ArgumentNullException("ref")
      End If
      ' Uses CodeCategorie and IdReference from the reference, so a Nothing reference must be
      ' rejected first to avoid a NullReferenceException.
      Return Load(dtActif, ref.CodeCategorie, ref.IdReference, handler)
    End Function

    Private Shared Function LoadActifRef(dtActif As Date, cdCategorie As String, cdReference As String, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As TarifArticleCollection = NewInstance

      ConnectDataProcessingEvents(col, worker, handler)
      Dim params() As SqlParameter = {
        New SqlParameter("@Dt", dtActif),
        New SqlParameter("@CdCategorie", cdCategorie),
        New SqlParameter("@CdReference", cdReference)
      }
      Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorieReference", params)
      If tblCol Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, tblCol)
      End If
      DisconnectDataProcessingEvents(col, worker, handler)

      Return col
    End Function


    ''' <summary>
    ''' The organisme is checked here because LoadActifForfaitCIE also reaches this method directly.
    ''' </summary>
    Private Shared Function LoadActifOrga(dtActif As Date, orga As Organisme, filterArticleCotisation As TriState, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      If orga Is Nothing Then
        Throw New ArgumentNullException("orga")
      End If

      Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As TarifArticleCollection = NewInstance

      ConnectDataProcessingEvents(col, worker, handler)
      Dim testCotis As Boolean
      Dim estArticleCotisation As Boolean
      ' Converts the three-state filter into two flags. Null gives test False and flag False;
      ' False gives test True and flag False; any other value, such as True, gives test True and
      ' flag True.
      If filterArticleCotisation = TriState.Null Then
        testCotis = False
        estArticleCotisation = False
      Else
        testCotis = True
        estArticleCotisation = (filterArticleCotisation <> TriState.False)
      End If
      ' Both flags are always sent. When the filter is Null, @TestEstArticleCotisation is False
      ' and @EstArticleCotisation is False as well.
      Dim params() As SqlParameter = {
        New SqlParameter("@Dt", dtActif),
        New SqlParameter("@CdOrganisme", orga.IdOrganisme),
        New SqlParameter("@TestEstArticleCotisation", testCotis),
        New SqlParameter("@EstArticleCotisation", estArticleCotisation)
      }
      Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifOrganisme", params)
      If tblCol Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, tblCol)
      End If
      DisconnectDataProcessingEvents(col, worker, handler)

      Return col
    End Function


    ''' <summary>
    ''' Unlike LoadActifCat, this sends no date, and it adds the category's own organisme code as a
    ''' second filter.
    ''' </summary>
    Private Shared Function LoadCat(cat As CategorieArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
        If cat Is Nothing Then
            Throw New ArgumentNullException("cat")
        End If

        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
        Dim col As TarifArticleCollection = NewInstance

        ConnectDataProcessingEvents(col, worker, handler)
        Dim params() As SqlParameter = {
          New SqlParameter("@CdCategorie", cat.IdCategorie),
          New SqlParameter("@CdOrganisme", cat.CodeOrganisme)
        }
        Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganisme", params)
        If tblCol Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, False, tblCol)
        End If
        DisconnectDataProcessingEvents(col, worker, handler)

        Return col
    End Function


    ''' <summary>
    ''' Sends three codes, all read from the reference, and no date, so tariffs from every validity
    ''' period can be returned.
    ''' </summary>
    Private Shared Function LoadRef(ref As ReferenceArticle, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
        If ref Is Nothing Then
            Throw New ArgumentNullException("ref")
        End If

        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
        Dim col As TarifArticleCollection = NewInstance

        ConnectDataProcessingEvents(col, worker, handler)
        Dim params() As SqlParameter = {
          New SqlParameter("@CdCategorie", ref.CodeCategorie),
          New SqlParameter("@CdReference", ref.IdReference),
          New SqlParameter("@CdOrganisme", ref.CodeOrganisme)
        }
        Dim tblCol As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganismeReference", params)
        If tblCol Is Nothing Then
            col = Nothing
        Else
            col.Fill(True, False, tblCol)
        End If
        DisconnectDataProcessingEvents(col, worker, handler)

        Return col
    End Function


    ''' <summary>
    ''' Uses TriState.True so that only cotisation articles are fetched, then keeps those flagged
    ''' IsForfaitCIE. The filtering is done in memory, not in the query.
    ''' </summary>
    Private Shared Function LoadActifForfaitCIE(dtActif As Date, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) As TarifArticleCollection
      Dim colTarifs As TarifArticleCollection = LoadActifOrga(dtActif, orga, TriState.True, handler)
      ' Propagates the Nothing result of a failed read rather than returning an empty collection.
      If colTarifs Is Nothing Then
        Return Nothing
      End If

      ' Instanciation d'une nouvelle collection d'articles
      Dim col As TarifArticleCollection = NewInstance

      ' On recherche les tarifs "Forfaits CIE"
      For Each item As TarifArticle In colTarifs
        ' Items that are not CIE forfaits are dropped. The items kept are the ones read from
        ' colTarifs, which is not returned.
        If item.IsForfaitCIE Then
          col.Add(item)
        End If
      Next

      Return col
    End Function

#End Region

  End Class

End Namespace
