Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' <para>Collection d'objets <see cref="ReferenceArticle"/>.</para>
    ''' </summary>
    <Serializable> _
    Public NotInheritable Class ReferenceArticleCollection
        Inherits BaseUpdatableDataEntityCollection(Of ReferenceArticle)

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ReferenceArticleCollection"/> class.
        ''' </summary>
        Private Sub New()
            ' Private so that instances come only from NewInstance or one of the Load functions.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Récupère le <see cref="DBWorker"/> utilisé pour la sauvegarde dans la base de données.
        ''' </summary>
        ''' <value>
        ''' L'objet <see cref="DBWorker"/> utilisé pour la sauvegarde dans la base de données.
        ''' </value>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Each save gets a new worker from InterServicesDataWorker.NewInstance. The
                ' collection keeps no worker of its own.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#Region " Fonctions de sérialisation "

        ''' <summary>
        ''' The runtime calls this constructor by reflection during deserialization, so its
        ''' signature must stay as it is.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Only delegates to the base. The collection adds no field of its own to the serialized
        ''' data.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " NewInstance "

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="ReferenceArticleCollection"/>.
        ''' </summary>
        ''' <returns>
        ''' Un objet <see cref="ReferenceArticleCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance() As ReferenceArticleCollection
            Return New ReferenceArticleCollection()
        End Function

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="ReferenceArticleCollection"/> à partir
        ''' d'un résultat de requête.
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête contenant les objets
        ''' <see cref="ReferenceArticle"/> à enregistrer dans l'objet <see cref="ReferenceArticleCollection"/>.</param>
        ''' <returns>
        ''' Un objet <see cref="ReferenceArticleCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of ReferenceArticle)) As ReferenceArticleCollection
            ' Goes through NewInstance so that both the in-memory path and the loaders build the
            ' collection with the same constructor.
            Dim _VirtualCollection As ReferenceArticleCollection = NewInstance()
            _VirtualCollection.InitializeCollection(queryResult)
            Return _VirtualCollection
        End Function

#End Region

#Region " Load (Tous) "

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle
        ''' </summary>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load() As ReferenceArticleCollection
            ' Nothing means no event handler is attached during the load.
            Return LoadAll(Nothing)
        End Function

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle
        ''' </summary>
        ''' <param name="handler">Le gestionnaire d'&#233;v&#233;nements &#224; utiliser pendant les op&#233;rations de chargement.</param>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection
            Return LoadAll(handler)
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty collection, when the worker gives back no DataTable. An
        ''' empty table gives an empty collection. Callers must test for both.
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _VirtualCollection As ReferenceArticleCollection = ReferenceArticleCollection.NewInstance()

            ' The handler is connected before the read so that it sees the events raised by
            ' GetDataTable and by Fill.
            ConnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            ' Lecture des données
            Dim _dTable As DataTable = _DataWorker.GetDataTable( _
                handler, _
                CommandType.StoredProcedure, _
                "dbo.sp_getcol_FAC_REFERENCE_ARTICLES_All")

            If (_dTable Is Nothing) Then
                _VirtualCollection = Nothing
            Else
                ' The Fill flags are the same in the three loaders of this class. Keep them in
                ' step.
                _VirtualCollection.Fill(True, False, _dTable)
            End If

            ' When no table came back, this line runs with _VirtualCollection already set to
            ' Nothing.
            DisconnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            Return _VirtualCollection

        End Function

#End Region

#Region " Load (Par organisme) "

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle affect&#233;es &#224; un organisme
        ''' </summary>
        ''' <param name="orga">L'organisme concern&#233;.</param>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load(ByVal orga As InterServices.Objets.Organisme) As ReferenceArticleCollection
            ' Checked here because LoadOrganisme reads orga.IdOrganisme without testing it.
            If (orga Is Nothing) Then Throw New ArgumentNullException("orga")
            Return LoadOrganisme(orga, Nothing)
        End Function

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle affect&#233;es &#224; un organisme
        ''' </summary>
        ''' <param name="orga">L'organisme concern&#233;.</param>
        ''' <param name="handler">Le gestionnaire d'&#233;v&#233;nements &#224; utiliser pendant les op&#233;rations de chargement.</param>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load(ByVal orga As InterServices.Objets.Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection
            If (orga Is Nothing) Then Throw New ArgumentNullException("orga")
            Return LoadOrganisme(orga, handler)
        End Function

        Private Shared Function LoadOrganisme(ByVal orga As InterServices.Objets.Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _VirtualCollection As ReferenceArticleCollection = ReferenceArticleCollection.NewInstance()

            ConnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            ' Lecture des données
            Dim _dTable As DataTable = _DataWorker.GetDataTable( _
                handler, _
                CommandType.StoredProcedure, _
                "dbo.sp_getcol_FAC_REFERENCE_ARTICLES_Organisme", _
                New SqlParameter("@CdOrganisme", orga.IdOrganisme))

            If (_dTable Is Nothing) Then
                _VirtualCollection = Nothing
            Else
                _VirtualCollection.Fill(True, False, _dTable)
            End If

            DisconnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            Return _VirtualCollection

        End Function

#End Region

#Region " Load (Par organisme/cat&#233;gorie) "

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle de l'organisme et de la cat&#233;gorie fournis.
        ''' </summary>
        ''' <param name="cat">La cat&#233;gorie d'article concern&#233;e</param>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load(ByVal cat As CategorieArticle) As ReferenceArticleCollection
            ' The organism comes from cat.Organisme, not from the caller, so the category is
            ' always paired with its own organism.
            If (cat Is Nothing) Then Throw New ArgumentNullException("cat")
            Return LoadOrganismeCategorie(cat.Organisme, cat, Nothing)
        End Function

        ''' <summary>
        ''' Charge une collection contenant toutes les entités ReferenceArticle de l'organisme et de la cat&#233;gorie fournis.
        ''' </summary>
        ''' <param name="cat">La cat&#233;gorie d'article concern&#233;e</param>
        ''' <param name="handler">Le gestionnaire d'&#233;v&#233;nements &#224; utiliser pendant les op&#233;rations de chargement.</param>
        ''' <returns>R&#233;f&#233;rence articles.</returns>
        Public Shared Overloads Function Load(ByVal cat As CategorieArticle, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection
            If (cat Is Nothing) Then Throw New ArgumentNullException("cat")
            Return LoadOrganismeCategorie(cat.Organisme, cat, handler)
        End Function

        ''' <summary>
        ''' orga must not be Nothing, because orga.IdOrganisme is read without a check. The public
        ''' overloads pass cat.Organisme unchecked.
        ''' </summary>
        Private Shared Function LoadOrganismeCategorie(ByVal orga As InterServices.Objets.Organisme, ByVal cat As CategorieArticle, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ReferenceArticleCollection

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _VirtualCollection As ReferenceArticleCollection = ReferenceArticleCollection.NewInstance()

            ConnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            ' Lecture des données
            Dim _dTable As DataTable = _DataWorker.GetDataTable( _
                handler, _
                CommandType.StoredProcedure, _
                "dbo.sp_getcol_FAC_REFERENCE_ARTICLES_OrganismeCategorie", _
                New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                New SqlParameter("@CdCategorie", cat.IdCategorie))

            If (_dTable Is Nothing) Then
                _VirtualCollection = Nothing
            Else
                _VirtualCollection.Fill(True, False, _dTable)
            End If

            DisconnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            Return _VirtualCollection

        End Function

#End Region

    End Class

End Namespace
