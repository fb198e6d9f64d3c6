Imports System.Runtime.Serialization
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Data.DataTables
Imports GallaTor.Extensions.Types
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.GestionCheptel
    ''' <summary>
    ''' Collection of C.F.G memberships, loaded either for one herd or for all memberships active at
    ''' a given date.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class AdhesionCfgCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of AdhesionCfg)

#Region "Constructors"

        ''' <summary>
        ''' Constructeur vide.
        ''' </summary>
        Private Sub New()
            ' Private so that instances are only created through NewInstance or one of the Load
            ' functions.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe à partir de données sérialisées.
        ''' </summary>
        ''' <param name="info">Objet SerializationInfo pour manipuler les données sérialisées.</param>
        ''' <param name="context">Contexte source de la sérialisation.</param>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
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
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' The collection adds no fields of its own, so the base class writes everything.
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Initializer"

        ''' <summary>
        ''' Nouvelle instance vide de la collection.
        ''' </summary>
        ''' <returns>Une nouvelle instance vide de la collection.</returns>
        Public Shared Shadows Function NewInstance() As AdhesionCfgCollection
            Return New AdhesionCfgCollection()
        End Function

        ''' <summary>
        ''' Initialise une nouvelle instance <see cref="AdhesionCfgCollection"/> avec les
        ''' données provenant d'une requête.
        ''' </summary>
        ''' <param name="queryResult"> Collection d'adhésions Cfg provenant d'une requete </param>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of AdhesionCfg)) As AdhesionCfgCollection
            ' Calls the constructor directly, which has the same effect as the parameterless
            ' NewInstance.
            Dim col As AdhesionCfgCollection = New AdhesionCfgCollection()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region "Data load"

        ''' <summary>
        ''' Lecture de la collection des Adhésions CFG par rapport à un cheptel.
        ''' </summary>
        ''' <param name="chept">Cheptel pour lequel rechercher les adhesions Cfg</param>
        Public Shared Function Load(chept As Cheptel) As AdhesionCfgCollection
            If chept Is Nothing Then
                Throw New ArgumentNullException(NameOf(chept))
            End If
            ' Unlike AdhesionCfg.Load, this returns every adhesion of the herd, not only the
            ' latest one.
            Return AdhesionCfgCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Lecture de la collection des Adhésions CFG par rapport à un cheptel.
        ''' </summary>
        ''' <param name="chept">Cheptel pour lequel rechercher les adhesions Cfg</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(chept As Cheptel, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionCfgCollection
            If chept Is Nothing Then
                Throw New ArgumentNullException(NameOf(chept))
            End If
            Return AdhesionCfgCollection.InternalLoad(chept.NumeroCheptel, handler)
        End Function


        ''' <summary>
        ''' Lecture de la collection des Adhésions CFG par rapport à un cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Numero du cheptel pour lequel rechercher les adhesions Cfg</param>

        Public Shared Function Load(numeroCheptel As IdentifiantCheptel) As AdhesionCfgCollection
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException(NameOf(numeroCheptel))
            End If

            Return AdhesionCfgCollection.InternalLoad(numeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Lecture de la collection des Cfg par rapport à un cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Numero du cheptel pour lequel rechercher les adhesions Cfg</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionCfgCollection
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException(NameOf(numeroCheptel))
            End If
            Return AdhesionCfgCollection.InternalLoad(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Lecture de la collection des Cfg actifs à un moment donné.
        ''' </summary>
        ''' <param name="dtRechercheActif">date pour laquelle recherches les adhésions CFG actives si elles sont cloturées</param>
        Public Shared Function Load(dtRechercheActif As Date) As AdhesionCfgCollection
            ' No null check is needed because Date is a value type.
            Return AdhesionCfgCollection.InternalLoad(dtRechercheActif, Nothing)
        End Function

        ''' <summary>
        ''' Same load as Load(dtRechercheActif), with progress messages sent to handler.
        ''' </summary>
        Public Shared Function Load(dtRechercheActif As Date, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionCfgCollection
            Return AdhesionCfgCollection.InternalLoad(dtRechercheActif, handler)
        End Function

        ''' <summary>
        ''' Lecture de la collection des Cfg par rapport à un cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant du cheptel pour lequel rechercher les adhesions Cfg</param>
        ''' <param name="handler">Un eventhandler qui recoit les messages de progression: nombre d'elts à ajouter / déjà ajoutés</param>
        Private Shared Function InternalLoad(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionCfgCollection
            Dim dWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim Cfgs As AdhesionCfgCollection = AdhesionCfgCollection.NewInstance()
            ' Events are connected before the query so that the handler receives progress from
            ' both the query and the fill.
            BaseDataEntityCollection(Of AdhesionCfg).ConnectDataProcessingEvents(Cfgs, dWorker, handler)
            ' Sorted oldest first, the opposite of AdhesionCfg.Load(numeroCheptel), which takes
            ' the newest.
            Dim dTable As DataTable = dWorker.GetDataTable(handler, CommandType.Text, "SELECT * FROM ede.CFG_ADHESION WHERE (Cheptel=@NumCheptel) ORDER BY DtAdhesion;",
                                               New SqlParameter("@NumCheptel", numeroCheptel.Numero))
            ' A Nothing table gives a Nothing result, not an empty collection, so callers must
            ' test for Nothing.
            If (dTable Is Nothing) Then
                Cfgs = Nothing
            Else
                Cfgs.Fill(True, dTable)
            End If
            ' Pairs with the connect call above and is called even when Cfgs has been set to
            ' Nothing.
            BaseDataEntityCollection(Of AdhesionCfg).DisconnectDataProcessingEvents(Cfgs, dWorker, handler)

            Return Cfgs
        End Function

        ''' <summary>
        ''' Lecture de la collection des Cfg actifs.
        ''' </summary>
        ''' <param name="dtRechercheActif">date pour laquelle recherches les adhésions CFG actives si elles sont cloturées</param>

        Private Shared Function InternalLoad(dtRechercheActif As DateTime, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionCfgCollection
            Dim dWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim Cfgs As AdhesionCfgCollection = AdhesionCfgCollection.NewInstance()
            BaseDataEntityCollection(Of AdhesionCfg).ConnectDataProcessingEvents(Cfgs, dWorker, handler)

            ' The search date is sent under the name @DtCloture, with its time of day unchanged.
            Dim dTable As DataTable = dWorker.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_CFG_ADHESION_Actifs_By_DtCloture",
                                                           {New SqlParameter("@DtCloture", dtRechercheActif)})

            ' Same rule as the loader by herd: a Nothing table gives Nothing.
            If (dTable Is Nothing) Then
                Cfgs = Nothing
            Else
                Cfgs.Fill(True, dTable)
            End If

            BaseDataEntityCollection(Of AdhesionCfg).DisconnectDataProcessingEvents(Cfgs, dWorker, handler)

            Return Cfgs
        End Function

#End Region


    End Class
End Namespace
