Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports GallaTor.IO

Namespace Objets

    ''' <summary>
    ''' Collection d'instances de l'entité <see cref="T:Lordaren.Facturation.Objets.CompteAnalytique"/>
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class CompteAnalytiqueCollection
        Inherits BaseUpdatableDataEntityCollection(Of CompteAnalytique)

#Region " Implémentation de la classe de base abstraite : BaseUpdatableDataEntityCollection(Of CompteAnalytique) "

#Region " Constructeur(s) privé(s) "
        ''' <summary>
        ''' The constructor is private, so instances come only from NewInstance and the Load
        ''' methods.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
#End Region

#Region " Implémentation des méthodes de base "
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                ' Each access creates a new worker for updates; none is kept on the collection.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property
#End Region

#Region " Sérialisation/Désérialisation "

        ''' <summary>
        ''' Constructeur protégé utilisé lors de la désérialisation de la classe dérivée
        ''' </summary>
        ''' <param name="info">SerializationInfo : informations sérialisées relatives à la classe enfant désérialisée</param>
        ''' <param name="context">StreamingContext : contexte lié à la sérialisation</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base class restores the serialized content.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise les informations contenues dans l'objet avec le "buffer" de données passé en paramètre
        ''' </summary>
        ''' <param name="info">Buffer de données dans lequel les données sérialisées doivent aller</param>
        ''' <param name="context">Information supplémentaires relatives à la sérialisation</param>
        ''' <remarks></remarks>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Sauvegarder les variables internes de la classe parente
            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#End Region

#Region " Créateurs statiques "

        ''' <summary>
        ''' Créateur d'une instance
        ''' </summary>
        ''' <returns>Instance initialisée</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance() As CompteAnalytiqueCollection
            ' This returns an empty collection with no database access.
            Return New CompteAnalytiqueCollection
        End Function

        ''' <summary>
        ''' Créateur d'une instance à partir d'une requête paramétrée
        ''' </summary>
        ''' <param name="queryResult">Requête ayant retourné une collection d'objets CompteAnalytique</param>
        ''' <returns>Instance initialisée à partir de la requête</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CompteAnalytique)) As CompteAnalytiqueCollection

            ' Créer une nouvelle instance
            Dim coll As CompteAnalytiqueCollection = NewInstance()

            ' Remplir la collection avec les données de la requête
            coll.InitializeCollection(queryResult)

            ' Retourner la collection
            Return coll

        End Function

#End Region

#Region " Chargements "

#Region "Chargement loadall"
        ''' <summary>
        ''' Charger l'ensemble de la collection à partir de la base de données
        ''' </summary>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load() As CompteAnalytiqueCollection
            ' Without a handler, no loading events are forwarded to the caller.
            Return LoadAll(Nothing)
        End Function

        ''' <summary>
        ''' Charger l'ensemble de la collection à partir de la base de données et déclarer
        ''' un gestionnaire d'événement d'événement
        ''' </summary>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection
            Return LoadAll(handler)
        End Function

        ''' <summary>
        ''' Charger la collection à partir d'une date passée en parametre
        ''' </summary>
        ''' <param name="dtActif">Date actif du compte</param>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal dtActif As Date) As CompteAnalytiqueCollection
            ' This loads the accounts the procedure returns for the given date. The handler is
            ' left as Nothing.
            Return LoadDt(dtActif, Nothing)
        End Function
        ''' <summary>
        ''' Charger la collection à partir d'une date et declare un gestionnaire d'évènement 
        ''' </summary>
        ''' <param name="dtActif">Date Actif du compte</param>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection
            Return LoadDt(dtActif, handler)
        End Function

        ''' <summary>
        ''' Charger la collection de compte analytique par date actif et comptabilite
        ''' </summary>
        ''' <param name="dtActif">Date Actif du compte </param>
        ''' <param name="compta">Comptabilite</param>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite) As CompteAnalytiqueCollection
            ' contrôles sur les paramètres d'entrée
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            ' The null check happens here because LoadDtOrga reads compta.IdComptabilite directly.
            Return LoadDtOrga(dtActif, compta, Nothing)
        End Function
        ''' <summary>
        ''' Charger la collection de compte analytique par date actif et comptabilite, et á déclaré le gestionnaire d'évênement
        ''' </summary>
        ''' <param name="dtActif">Date Actif du compte </param>
        ''' <param name="compta">Comptabilite</param>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <returns>Instance de la collection</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection
            ' contrôles sur les paramètres d'entrée
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            ' The same null check applies when a handler is supplied.
            Return LoadDtOrga(dtActif, compta, handler)
        End Function

        ''' <summary>
        ''' Charger l'ensemble des éléments de la table dans une collection et retourne cette dernière
        ''' Cette méthode est appelée par les méthodes Load
        ''' </summary>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <returns>Instance de la collection chargée</returns>
        ''' <remarks></remarks>
        Private Overloads Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection

            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' création de l'instance de la collection
            Dim coll As CompteAnalytiqueCollection = NewInstance()

            ' Connecter les gestionnaires d'événements d'instance avant le chargement
            ' de la collection
            ConnectDataProcessingEvents(coll, wkrIS, handler)

            ' Charger la collection avec le DataWorker créé 
            Dim dTbl As System.Data.DataTable = wkrIS.GetDataTable(handler, CommandType.StoredProcedure,
                                                                    "dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_All")

            ' ajout de la table à la collection
            If dTbl Is Nothing Then
                ' When no table comes back, the caller gets Nothing instead of an empty
                ' collection, so callers must test for Nothing.
                coll = Nothing
            Else
                ' The table is loaded while the event handlers are connected, so the handler
                ' receives the events raised during filling.
                coll.Fill(True, False, dTbl)
            End If

            ' Déconnecter les gestionnaires d'événements d'instance après le chargement
            ' de la collection
            DisconnectDataProcessingEvents(coll, wkrIS, handler)

            ' The handlers are disconnected before returning, so the worker and the collection do
            ' not keep the caller's handler after the load.
            Return coll
        End Function

        ''' <summary>
        ''' Charger les éléments actifs à une date donnée dans une collection et retourne cette dernière
        ''' Cette méthode est appelée par les méthodes Load
        ''' </summary>
        ''' <param name="dtActif">Date Actif du compte</param>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <returns>Instance de la collection chargée</returns>
        ''' <remarks></remarks>
        Private Overloads Shared Function LoadDt(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection

            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' création de l'instance de la collection
            Dim coll As CompteAnalytiqueCollection = NewInstance()

            ' Connecter les gestionnaires d'événements d'instance avant le chargement
            ' de la collection
            ConnectDataProcessingEvents(coll, wkrIS, handler)

            ' Charger la collection avec le SqlServerWorker créé 
            Dim dTbl As System.Data.DataTable = wkrIS.GetDataTable(handler, CommandType.StoredProcedure,
                                                                   "dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_Actif",
                            New SqlParameter("@Dt", dtActif))

            ' ajout de la table à la collection
            If dTbl Is Nothing Then
                ' As in LoadAll, a missing table gives Nothing, not an empty collection.
                coll = Nothing
            Else
                ' The date is the only filter sent to the procedure.
                coll.Fill(True, False, dTbl)
            End If

            ' Déconnecter les gestionnaires d'événements d'instance après le chargement
            ' de la collection
            DisconnectDataProcessingEvents(coll, wkrIS, handler)

            ' The handlers have already been disconnected, so the worker and the collection no
            ' longer hold the caller's handler.
            Return coll
        End Function

        ''' <summary>
        ''' Charger les éléments actifs à une date donnée pour une comptabilité dans une collection et retourne cette dernière
        ''' Cette méthode est appelée par les méthodes Load
        ''' </summary>
        ''' <param name="handler">Handler associé au chargement de la collection</param>
        ''' <param name="dtActif">Date Actif du compte</param>
        ''' <param name="compta">Comptabilite</param>
        ''' <returns>Instance de la collection chargée</returns>
        ''' <remarks></remarks>
        Private Overloads Shared Function LoadDtOrga(ByVal dtActif As Date, ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CompteAnalytiqueCollection

            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' création de l'instance de la collection
            Dim coll As CompteAnalytiqueCollection = NewInstance()

            ' Connecter les gestionnaires d'événements d'instance avant le chargement
            ' de la collection
            ConnectDataProcessingEvents(coll, wkrIS, handler)

            ' Charger la collection avec le SqlServerWorker créé 
            Dim dTbl As System.Data.DataTable = wkrIS.GetDataTable(handler, CommandType.StoredProcedure,
                                                                     "dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_ActifComptabilite",
                            New SqlParameter("@Dt", dtActif),
                            New SqlParameter("@CdComptabilite", compta.IdComptabilite))

            ' ajout de la table à la collection
            If dTbl Is Nothing Then
                ' As in the other loads, a missing table gives Nothing, not an empty collection.
                coll = Nothing
            Else
                ' The procedure filters on the date and the ledger identifier taken from compta.
                coll.Fill(True, False, dTbl)
            End If

            ' Déconnecter les gestionnaires d'événements d'instance après le chargement
            ' de la collection
            DisconnectDataProcessingEvents(coll, wkrIS, handler)

            ' The handler connection is released before returning, as in the other loads.
            Return coll
        End Function

#End Region

#End Region

    End Class

End Namespace
