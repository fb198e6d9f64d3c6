Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' <para>Collection d'objets <see cref="ResteMuse"/>.</para>
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ResteMuseCollection : Inherits BaseUpdatableDataEntityCollection(Of ResteMuse)

#Region " Constructeurs "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ResteMuseCollection"/> class.
        ''' </summary>
        Private Sub New()
            ' Private so that instances come only from NewInstance or Load.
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
                ' Each save gets a new worker from InterServicesDataWorker.NewInstance.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#Region " Sérialisation "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " NewInstance "

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="ResteMuseCollection"/>.
        ''' </summary>
        ''' <returns>
        ''' Un objet <see cref="ResteMuseCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance() As ResteMuseCollection
            Return New ResteMuseCollection()
        End Function

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="ResteMuseCollection"/> à partir
        ''' d'un résultat de requête.
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête contenant les objets
        ''' <see cref="ResteMuse"/> à enregistrer dans l'objet <see cref="ResteMuseCollection"/>.</param>
        ''' <returns>
        ''' Un objet <see cref="ResteMuseCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of ResteMuse)) As ResteMuseCollection
            Dim _VirtualCollection As ResteMuseCollection = NewInstance()
            _VirtualCollection.InitializeCollection(queryResult)
            Return _VirtualCollection
        End Function

        ''' <summary>
        ''' Renvoie une nouvelle instance d'objet <see cref="ResteMuseCollection"/> à partir
        ''' d'un résultat de requête.
        ''' </summary>
        ''' <param name="queryResult">Le résultat de requête contenant les objets
        ''' <see cref="ResteMuseImport"/> à enregistrer dans l'objet <see cref="ResteMuseCollection"/>.</param>
        ''' <returns>
        ''' Un objet <see cref="ResteMuseCollection"/>.
        ''' </returns>
        Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of ResteMuseImport)) As ResteMuseCollection
            ' Checked before any entity is built, so a Nothing sequence creates nothing.
            If (queryResult Is Nothing) Then Throw New ArgumentNullException("queryResult")

            ' MyBase.InitializeCollection appelle la méthode Fill en spécifiant qu'il faut 
            ' ajouter les données et supprimer les entités.
            ' La collection résultat étant utilisé pour actualiser la collection courante, il ne
            ' faut donc pas supprimer les entités.

            Dim _VirtualCollection As ResteMuseCollection = NewInstance()
            ' Staging collection. Its entities are passed to Fill, and only _VirtualCollection is
            ' returned.
            Dim _ImportedCollection As ResteMuseCollection = NewInstance()

            For Each resteImport As ResteMuseImport In queryResult
                Dim resteMuse As New ResteMuse(resteImport)
                ' The title is resolved before Add, so each entity arrives with CodeMuseTitre
                ' already final (0 when there is no match). This can run up to two title searches
                ' per row, or one lookup by id when a code is known.
                resteMuse.DeterminerTitre()
                _ImportedCollection.Add(resteMuse)
            Next

            ' The flags here differ from the Fill(True, dataTable) call used by LoadTitre.
            _VirtualCollection.Fill(True, True, _ImportedCollection)

            Return _VirtualCollection
        End Function

#End Region

#Region " Load (Par titre Muse) "

        ''' <summary>
        ''' Charge tous les restes Muse associés au titre fourni.
        ''' </summary>
        ''' <param name="museTitre">Titre Muse concerné.</param>
        ''' <returns>Reste muse.</returns>
        Public Overloads Shared Function Load(ByVal museTitre As TitreMuse) As ResteMuseCollection
            Return LoadTitre(museTitre, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les restes Muse associés au titre fourni.
        ''' </summary>
        ''' <param name="museTitre">Titre Muse concerné.</param>
        ''' <param name="handler">Le gestionnaire d'événements à utiliser pendant les opérations de chargement.</param>
        ''' <returns>Reste muse.</returns>
        Public Overloads Shared Function Load(ByVal museTitre As TitreMuse, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ResteMuseCollection
            Return LoadTitre(museTitre, handler)
        End Function

        ''' <summary>
        ''' Both public overloads reach this check, so a Nothing title always raises
        ''' ArgumentNullException.
        ''' </summary>
        Private Shared Function LoadTitre(museTitre As TitreMuse, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ResteMuseCollection
            If (museTitre Is Nothing) Then Throw New ArgumentNullException("museTitre")

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _VirtualCollection As ResteMuseCollection = ResteMuseCollection.NewInstance()

            ConnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            ' Lecture des données
            Dim _dTable As DataTable = _DataWorker.GetDataTable( _
                handler, _
                CommandType.StoredProcedure, _
                "dbo.sp_getcol_FAC_MUSE_RESTE_Titre", _
                New SqlParameter("@CdMuseTitre", museTitre.IdMuseTitre))

            ' Returns Nothing when the worker gives back no table, and an empty collection when
            ' there are no rows.
            If (_dTable Is Nothing) Then
                _VirtualCollection = Nothing
            Else
                _VirtualCollection.Fill(True, _dTable)
            End If

            DisconnectDataProcessingEvents(_VirtualCollection, _DataWorker, handler)

            Return _VirtualCollection

        End Function

#End Region

    End Class

End Namespace
