Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports Lordaren.Progs.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Progs.Objets.Security

    ''' <summary>
    '''   Collections de login d'utilisateurs.
    ''' </summary>
    ''' <remarks>
    ''' Cette collection contient les utilisateurs de Lordaren Progs.
    ''' </remarks>
    <Serializable()>
    Public NotInheritable Class RegisteredUserCollection : Inherits BaseProgsUpdatableDataEntityCollection(Of RegisteredUser)

#Region " Constructeurs "

        ''' <summary>
        ''' (constructeur) Crée une nouvelle instance de la classe <see cref="RegisteredUserCollection" />.
        ''' </summary>
        ''' <remarks>
        ''' Prévu pour la sérialisation.
        ''' </remarks>
        Private Sub New()
            ' Being private, outside code gets instances only through NewInstance and the Load
            ' factories below.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' (constructeur) Crée une nouvelle instance de la classe <see cref="RegisteredUserCollection" />.
        ''' </summary>
        ''' <param name="info"><see cref="System.Runtime.Serialization.SerializationInfo"/></param>
        ''' <param name="context"><see cref="System.Runtime.Serialization.StreamingContext"/></param>
        ''' <remarks>
        ''' Utilisé pour la désérialisation.
        ''' </remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runtime serialization needs this exact constructor signature. It may stay private
            ' because the serializer finds it by reflection.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Accumule les données supplémentaires spécifiques pour la sérialisation.
        ''' </summary>
        ''' <param name="info">Données de sérialisation/désérialisation d'un objet</param>
        ''' <param name="context">Contexte de sérialisation/désérialisation</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' This class adds no fields, so the base class writes the whole state. A field added
            ' here must be written here and read back in the constructor above.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes de création "

        ''' <summary>
        ''' Crée une nouvelle collection de login d'utilisateur vide.
        ''' </summary>
        ''' <returns>La collection créé</returns>
        Public Shared Function NewInstance() As RegisteredUserCollection
            ' Always returns an empty collection, never Nothing. The Load methods differ and
            ' return Nothing when the query gives no table.
            Return New RegisteredUserCollection()
        End Function

        ''' <summary>
        ''' Crée une nouvelle collection de login d'utilisateur et la remplie à partir d'une requuête sur la source de données.
        ''' </summary>
        ''' <param name="queryResult">Collection d'entités</param>
        ''' <returns>La collection créée et remplie.</returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RegisteredUser)) As RegisteredUserCollection
            ' The collection is created before it is filled, so this overload never returns
            ' Nothing. If queryResult holds no users, the collection comes back empty.
            Dim NewCol As RegisteredUserCollection = NewInstance()
            NewCol.InitializeCollection(queryResult)
            Return NewCol
        End Function

#End Region

#Region " Chargements standards "

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs enregistrés dans l'application.
        ''' </summary>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Overloads Shared Function Load() As RegisteredUserCollection
            ' Nothing means no handler is attached while loading.
            Return LoadAll(Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs enregistrés dans l'application.
        ''' </summary>
        ''' <param name="handler">Gestionnaire d'évènement (optionnel ; peut valoir <see cref="Nothing" />) </param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Overloads Shared Function Load(handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' The handler is connected for the duration of the load and disconnected before
            ' returning.
            Return LoadAll(handler)
        End Function

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs disposant d'un profil spécifié.
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Overloads Shared Function Load(ByVal prof As Profil) As RegisteredUserCollection
            ' If prof is Nothing, LoadFromProfil throws ArgumentNullException before any database
            ' work.
            Return LoadFromProfil(prof, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs disposant d'un profil spécifié.
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <param name="handler">Gestionnaire d'évènement (optionnel ; peut valoir <see cref="Nothing" />) </param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Overloads Shared Function Load(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' prof.IdProfil is sent as @CdProfil, so only the profile's id matters to the query,
            ' not its other properties.
            Return LoadFromProfil(prof, handler)
        End Function

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs enregistrés 
        ''' et disponible pour être affecté au profil spécifié. (attribution inverse).
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Shared Function LoadDispoForProfil(ByVal prof As Profil) As RegisteredUserCollection
            ' Same null rule as Load(prof): an ArgumentNullException is thrown before the worker
            ' is created.
            Return InternalLoadDispoForProfil(prof, Nothing)
        End Function

        ''' <summary>
        ''' Charge la collection de tous les utilisateurs enregistrés 
        ''' et disponible pour être affecté au profil spécifié. (attribution inverse).
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <param name="handler">Gestionnaire d'évènement (optionnel ; peut valoir <see cref="Nothing" />) </param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Public Shared Function LoadDispoForProfil(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' The stored procedure decides which users count as available. This method only passes
            ' it the profile id.
            Return InternalLoadDispoForProfil(prof, handler)
        End Function

        ''' <summary>
        ''' Charge tous les utilisateurs enregistrés à partir 
        ''' de la source de donnée.
        ''' </summary>
        ''' <param name="handler">Gestionnaire d'évènement (optionnel ; peut valoir <see cref="Nothing" />) </param>
        ''' <returns>La collection remplie par la requête sur 
        ''' la source de données.</returns>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' Instancier un objet de travail
            Dim DedicatedManager As ProgsDataWorker = ProgsDataWorker.NewInstance()
            ' Instancier une nouvelle collection
            Dim ReturnCol As RegisteredUserCollection = NewInstance()
            ' Connecter les événements de l'objet de travail à cette
            ' collection d'entité : permet de propager les événements 
            ' de chargement et de traitement des données
            ConnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Exécuter la méthode de chargement de la collection
            ' et récupération d'un datatable
            Dim ColTable As DataTable = DedicatedManager.GetDataTable(handler,
                                                                     CommandType.StoredProcedure,
                                                                     "progs.sp_getcol_AUTH_USERS_All")

            ' Charger la collection à partir de la source de données
            If ColTable Is Nothing Then
                ' No table came back, so the method returns Nothing rather than an empty
                ' collection, and callers must test for Nothing. The events were connected before
                ' GetDataTable so that progress raised during the read reaches the handler. They
                ' are still disconnected below on this path.
                ReturnCol = Nothing
            Else
                ' Remplir la collection avec le datatable
                ReturnCol.Fill(True, ColTable)
            End If

            ' Déconnecter les événements de l'objet de travail à cette
            ' collection d'entité
            DisconnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Retourner la valeur
            Return ReturnCol
        End Function

        ''' <summary>
        ''' Charge requête SQL de chargement de tous les utilisateurs disposant 
        ''' d'un profil spécifié dans la source de données.
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <param name="handler">Gestionnaire d'évènement pour le chargement de la couche :
        ''' à positionner à <see cref="Nothing" /> si pas utilisé.</param>
        ''' <returns>Une collection de login d'utilisateur</returns>
        Private Shared Function LoadFromProfil(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' Gestion des erreurs
            If prof Is Nothing Then Throw New ArgumentNullException("prof")

            ' Instancier un objet de travail
            Dim DedicatedManager As ProgsDataWorker = ProgsDataWorker.NewInstance()
            ' Instancier une nouvelle collection
            Dim ReturnCol As RegisteredUserCollection = NewInstance()
            ' Connecter les événements de l'objet de travail à cette
            ' collection d'entité : permet de propager les événements 
            ' de chargement et de traitement des données
            ConnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Exécuter la méthode de chargement de la collection
            ' et récupération d'un datatable
            Dim ColTable As DataTable = DedicatedManager.GetDataTable(handler,
                                                                     CommandType.StoredProcedure,
                                                                     "progs.sp_getcol_AUTH_USERS_Profil",
                                                                     New SqlParameter("@CdProfil", prof.IdProfil))

            ' Charger la collection à partir de la source de données
            If ColTable Is Nothing Then
                ' Nothing here means the read gave no table. A table with no rows still goes to
                ' Fill, so callers can tell a failed read from a profile with no users.
                ReturnCol = Nothing
            Else
                ' Remplir la collection avec le datatable
                ReturnCol.Fill(True, ColTable)
            End If

            ' Déconnecter les événements de l'objet de travail à cette
            ' collection d'entité
            DisconnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Retourner la valeur
            Return ReturnCol
        End Function

        ''' <summary>
        ''' Charge requête SQL de chargement de tous les utilisateurs 
        ''' et disponible pour être affecté au profil spécifié. (attribution inverse).
        ''' </summary>
        ''' <param name="prof">Profil utilisateur</param>
        ''' <param name="handler">Gestionnaire d'évènement pour le chargement de la couche :
        ''' à positionner à <see cref="Nothing" /> si pas utilisé.</param>
        ''' <returns>Une collection de login d'utilisateur</returns>
        Private Shared Function InternalLoadDispoForProfil(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RegisteredUserCollection
            ' Gestion des erreurs
            If prof Is Nothing Then Throw New ArgumentNullException("prof")

            ' Instancier un objet de travail
            Dim DedicatedManager As ProgsDataWorker = ProgsDataWorker.NewInstance()
            ' Instancier une nouvelle collection
            Dim ReturnCol As RegisteredUserCollection = NewInstance()
            ' Connecter les événements de l'objet de travail à cette
            ' collection d'entité : permet de propager les événements 
            ' de chargement et de traitement des données
            ConnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Exécuter la méthode de chargement de la collection
            ' et récupération d'un datatable
            Dim ColTable As DataTable = DedicatedManager.GetDataTable(handler,
                                                                     CommandType.StoredProcedure,
                                                                     "progs.sp_getcol_AUTH_USERS_DisponibleProfil",
                                                                     New SqlParameter("@CdProfil", prof.IdProfil))

            ' Charger la collection à partir de la source de données
            If ColTable Is Nothing Then
                ' Same contract as the other two loaders: Nothing without a table, otherwise a
                ' filled collection, with the events disconnected on both paths.
                ReturnCol = Nothing
            Else
                ' Remplir la collection avec le datatable
                ReturnCol.Fill(True, ColTable)
            End If

            ' Déconnecter les événements de l'objet de travail à cette
            ' collection d'entité
            DisconnectDataProcessingEvents(ReturnCol, DedicatedManager, handler)

            ' Retourner la valeur
            Return ReturnCol
        End Function

#End Region

    End Class

End Namespace
