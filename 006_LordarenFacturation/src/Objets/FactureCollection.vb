Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.FastSerializer
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized

Namespace Objets
''' <summary>
''' Invoice collection filled from stored procedures. Besides the items, it keeps three summary
''' dictionaries (account status, accounting breakdown, tariffs). They are built lazily from Items
''' and rebuilt by RefreshTotaux, so they only follow the items after a refresh.
''' </summary>
<Serializable()> Public NotInheritable Class FactureCollection
    Inherits BaseUpdatableDataEntityCollection(Of Facture)


#Region "Constructeurs"

    ''' <summary>
    ''' Private: instances come only from NewInstance or the loaders, which also handle totals and
    ''' events.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor; the owned data is restored in InternalDeserializeOwnedData.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Retourne le worker utilisé pour les mises à jour.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
        Get
            ' Updates always go through the InterServices worker, whatever worker loaded the
            ' collection.
            Return InterServicesDataWorker.NewInstance
        End Get
    End Property

#End Region


#Region "Sérialisation"

    ''' <summary>
    ''' Only the base data goes through this path; the fields of this class travel in
    ''' InternalSerializeOwnedData.
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)

    End Sub

    ''' <summary>
    ''' The write order here must match the read order in InternalDeserializeOwnedData exactly:
    ''' three Booleans, then the account-status, accounting and tariff dictionaries. Adding,
    ''' removing or reordering a field on one side without the other shifts every following read.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        MyBase.InternalSerializeOwnedData(writer, context)

        ' _ForceLoadStatistiques is part of the stream, so a value still True at this point is
        ' restored with the collection and affects later CheckElementLoading calls until a Fill
        ' resets it.
        writer.Write(_ForceLoadStatistiques)
        writer.Write(_Loaded_Statistiques)
        writer.Write(_CalculStatistiquesEnCours)
        ' These fields stay Nothing until the statistics are first computed, so the stream can
        ' hold Nothing for any of the three dictionaries.
        writer.WriteObject(_EtatCompte)
        writer.WriteObject(_ImputationsComptables)
        writer.WriteObject(_Tarifications)

    End Sub

    ''' <summary>
    ''' Reads the fields in the order InternalSerializeOwnedData wrote them. Each DirectCast throws
    ''' InvalidCastException if the stream holds another type at that position.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

        If reader Is Nothing Then Throw New ArgumentNullException("reader")

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _ForceLoadStatistiques = .ReadBoolean()
            _Loaded_Statistiques = .ReadBoolean()
            _CalculStatistiquesEnCours = .ReadBoolean()
            _EtatCompte = DirectCast(.ReadObject(), EtatCompteEleveurDictionary)
            _ImputationsComptables = DirectCast(.ReadObject(), BilanImputationComptaDictionary)
            _Tarifications = DirectCast(.ReadObject(), TarifArticleForStatsDictionary)
        End With

        ' Recharge les totaux
        RefreshTotaux()

    End Sub

#End Region


#Region "Constructeurs partagés"

    ''' <summary>
    ''' Retourne une nouvelle instance de la classe <see cref="FactureCollection"/>
    ''' </summary>
    Public Overloads Shared Function NewInstance() As FactureCollection

        Return New FactureCollection

    End Function

    ''' <summary>
    ''' Retourne une nouvelle instance de la classe <see cref="FactureCollection"/>
    ''' contenant les données spécifiées.
    ''' </summary>
    ''' <param name="queryResult">Une collection d'objets <see cref="Facture"/>
    ''' contenant les éléments à inclure dans l'instance nouvellement créée.</param>
    Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Facture)) As FactureCollection

        ' InitializeCollection fills the items but does not rebuild the summaries; RefreshTotaux
        ' makes them match the given items.
        Dim myColl As FactureCollection = NewInstance()
        myColl.InitializeCollection(queryResult)

        ' Recharge les totaux
        myColl.RefreshTotaux()

        Return myColl

    End Function

    ''' <summary>
    ''' Only True between the assignment and the reset in the four-argument Fill;
    ''' CheckElementLoading reads it for each element that MyBase.Fill loads.
    ''' </summary>
    Private _ForceLoadStatistiques As Boolean
    ''' <summary>
    ''' Vrai(True) si le chargement force le calcul des totaux.
    ''' </summary>
    ''' <remarks>
    ''' Cette classe est une exception aux méthodes <see cref="Fill(Boolean, Boolean, System.Data.DataTable)"/>
    ''' et <see cref="CheckElementLoading"/>.
    ''' </remarks>
    Public Overrides Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable)

        ' A standard load never recalculates the totals of each invoice. The four-argument
        ' overload calls MyBase.Fill, not this override, so this reset cannot cancel the flag it
        ' has just set.
        _ForceLoadStatistiques = False

        ' Chargement standard
        MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)

    End Sub

    ''' <summary>
    ''' Charge les informations dans la collection courante
    ''' </summary>
    ''' <param name="bClearCollectionBefore">Si <b>True</b>, la collection est vidée avant le chargement des éléments.</param>
    ''' <param name="bAutoValidateOnElementLoading">Si <b>True</b>, les éléments chargés sont validés via une invocation à 
    ''' <see cref="BusinessSupportNet.Objets.BaseValidableEntity.ValidateData"/> dès leur création et avant leur chargement. 
    ''' Si la validation retourne une erreur critique, l'élément est assigné par défaut et un message d'erreur 
    ''' <see cref="GallaTor.Data.DataProcessingEventArgs.AppendToMessageAndFireEventMessage">AppendToMessageAndFireEventMessage</see> 
    ''' est envoyé à la DP Parent, s'il en existe une.</param>
    ''' <param name="dTable">Une instance de la classe <see cref="System.Data.DataTable"/> contenant les données associées à la collection courante.</param>
    ''' <exception cref="ArgumentNullException">La valeur de <paramref name="dTable">dTable</paramref> est <b>Null</b> (<b>Nothing</b> en Visual Basic).</exception>
    ''' <remarks>
    ''' <para>
    ''' Puisqu'un objet <see cref="System.Data.DataTable"/> peut être retournée <b>Null</b> (<b>Nothing</b> en Visual Basic), 
    ''' il appartient à l'invoquant de valider celle-ci avant d'invoquer cette méthode.
    ''' </para>
    ''' <para>
    ''' Cette surcharge exécute un chargement en forçant le calcul des totaux complets.
    ''' </para>
    ''' </remarks>
    Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable, ByVal bForceLoadTotaux As Boolean)

        ' Force le calcul des totaux
        _ForceLoadStatistiques = bForceLoadTotaux

        ' Chargement standard
        MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)

        ' Recharge les totaux
        If bForceLoadTotaux Then RefreshTotaux()
        ' Reset so the flag does not remain set for later element checks or get serialized. If
        ' MyBase.Fill throws, this line is skipped and the flag stays as set until the next Fill.
        _ForceLoadStatistiques = False

    End Sub

    ''' <summary>
    ''' Contrôle chaque élément chargé et recalcule ses totaux si le chargement l'exige.
    ''' </summary>
    Protected Overrides Function CheckElementLoading(ByVal element As Facture) As Boolean

        ' Each element reaching this check must be non-null; recalculation happens before the base
        ' check, so whatever the base inspects already sees the recalculated totals.
        If element Is Nothing Then Throw New ArgumentNullException("element")

        ' Recalcul des totaux de la facture
        If _ForceLoadStatistiques Then element.RecalculTotaux()

        ' The base result decides whether the element is accepted; this override only adds the
        ' optional recalculation.
        Return MyBase.CheckElementLoading(element)

    End Function

#End Region


#Region "Chargement"

#Region "Lectures standards"

    ''' <summary>
    ''' Charge l'ensemble des pré-factures
    ''' </summary>
    Public Overloads Shared Function Load() As FactureCollection

        Return LoadAll(False, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal events As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAll(False, events)

    End Function

    ''' <summary>
    ''' Charge l'ensemble des pré-factures
    ''' </summary>
    ''' <remarks>Cette surcharge permet de forcer le recalcul des montants des factures 
    ''' (y compris taxes) avant renouvellement de la liste des montants de taxes.</remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean) As FactureCollection

        Return LoadAll(bForceLoadTotaux, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAll(bForceLoadTotaux, handler)

    End Function

    ''' <summary>
    ''' Shared shape of every loader: the events are connected before the query so loading messages
    ''' reach the handler, then disconnected afterwards. A query that returns no table gives
    ''' Nothing, not an empty collection.
    ''' </summary>
    Private Shared Function LoadAll(ByVal bForceLoadTotaux As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' The procedure takes no parameters; an empty array is passed instead of omitting the
        ' argument.
        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_All", New SqlParameter() {})
        ' No table, as opposed to an empty one, makes the whole call return Nothing; callers must
        ' test for it.
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' True clears the collection before loading; False skips per-element validation.
            ' bForceLoadTotaux decides whether invoice totals are recalculated and the summaries
            ' refreshed.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

    ''' <summary>
    ''' Charge les pré-factures associées au bordereau spécifié
    ''' </summary>
    ''' <param name="bord">Le bordereau pour lequel les pré-factures seront chargées.</param>
    Public Overloads Shared Function Load(ByVal bord As Bordereau) As FactureCollection

        Return LoadBord(bord, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bord As Bordereau, _
                                ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        Return LoadBord(bord, handler)

    End Function

#Region "SP : sp_getcol_FAC_FACTURE_Bordereau"

    ''' <summary>
    ''' Retourne une table de données contenant les pré-factures associées au bordereau spécifié
    ''' </summary>
    Friend Overloads Shared Function LoadBordDataTable(ByVal worker As DBWorker, _
                                                       ByVal bord As Bordereau, _
                                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        ' Friend variant returning the raw table, so a caller can run the query on a worker it
        ' already holds.
        If bord Is Nothing Then Throw New ArgumentNullException("bord")

        ' Si le bordereau n'est pas créé (donc aucun CdBordereau)
        If bord.IdBordereau <= 0 Then Return Nothing

        ' Création de la commande
        Dim params(0) As System.Data.Common.DbParameter
        params(0) = New SqlParameter("@CdBordereau", bord.IdBordereau)

        ' Crée et retourne une table de données contenant les informations de facture
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Bordereau", params)

    End Function

    ''' <summary>
    ''' The id guard is repeated here so that no worker is created and no event connected for an
    ''' unsaved batch; LoadBordDataTable keeps its own guard for direct Friend callers.
    ''' </summary>
    Private Overloads Shared Function LoadBord(ByVal bord As Bordereau, _
                                               ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        If bord Is Nothing Then Throw New ArgumentNullException("bord")

        ' Si le bordereau n'est pas créé (donc aucun CdBordereau)
        If bord.IdBordereau <= 0 Then Return Nothing

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = LoadBordDataTable(worker, bord, handler)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' Standard Fill: this batch query never forces recalculation of totals.
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_MuseTitre"

    ''' <summary>
    ''' Charge les pré-factures associées au Muse/Titre spécifié
    ''' </summary>
    ''' <param name="tit">Le Muse/Titre pour lequel les pré-factures seront chargées.</param>
    Public Overloads Shared Function Load(ByVal tit As TitreMuse) As FactureCollection

        Return LoadTitreMuse(tit, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal tit As TitreMuse, _
                                ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        Return LoadTitreMuse(tit, handler)

    End Function

    ''' <summary>
    ''' Retourne une table de données 
    ''' contenant les pré-factures associées au Muse/Titre spécifié
    ''' </summary>
    Friend Overloads Shared Function LoadTitreMuseDataTable(ByVal worker As DBWorker, _
                                                            ByVal tit As TitreMuse, _
                                                            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        If tit Is Nothing Then Throw New ArgumentNullException("tit")

        ' Si le Muse/Titre n'est pas créé (donc aucun CdMuse)
        If tit.IdMuseTitre <= 0 Then Return Nothing

        ' Création de la commande
        Dim params(0) As System.Data.Common.DbParameter
        params(0) = New SqlParameter("@CdMuseTitre", tit.IdMuseTitre)

        ' Crée et retourne une table de données contenant les informations de facture
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_MuseTitre", params)

    End Function

    ''' <summary>
    ''' Same guard duplication as LoadBord: no worker or events for an unsaved item.
    ''' </summary>
    Private Overloads Shared Function LoadTitreMuse(ByVal tit As TitreMuse, _
                                                    ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        If tit Is Nothing Then Throw New ArgumentNullException("tit")

        ' Si le Muse/Titre n'est pas créé (donc aucun CdMuse)
        If tit.IdMuseTitre <= 0 Then Return Nothing

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = LoadTitreMuseDataTable(worker, tit, handler)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_BordereauTransDetteATM"

    ''' <summary>
    ''' Charge les factures associées au bordereau de transfert de dette ATM spécifié
    ''' </summary>
    ''' <param name="bord">Le bordereau pour lequel les pré-factures seront chargées.</param>
    Public Overloads Shared Function Load(ByVal bord As BordereauTransDetteAtm) As FactureCollection

        Return LoadBordTransDetteAtm(bord, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bord As BordereauTransDetteAtm, _
                                ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        Return LoadBordTransDetteAtm(bord, handler)

    End Function

    ''' <summary>
    ''' Unlike the batch loader, this one builds its query inline; there is no table-only Friend
    ''' variant.
    ''' </summary>
    Private Overloads Shared Function LoadBordTransDetteAtm(ByVal bord As BordereauTransDetteAtm, _
                                                            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureCollection

        If bord Is Nothing Then Throw New ArgumentNullException("bord")

        ' Si le bordereau n'est pas créé (donc aucun CdBordereau)
        If bord.IdBordereauTransDetteAtm <= 0 Then Return Nothing

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@CdTransfertDetteAtm", bord.IdBordereauTransDetteAtm)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_BordereauTransDetteATM", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_TiersAnneePrest"

    ''' <summary>
    ''' Charge les pré-factures appartenant au tiers et à l'année spécifiés.
    ''' </summary>
    ''' <param name="ti">Le tiers pour lequel les pré-factures sont chargées.</param>
    ''' <param name="an">L'année pour laquelle les pré-factures sont chargées.
    ''' Les pré-factures défacturées sont chargées quelle que soit l'année de défacturation.</param>
    ''' <param name="prest">La prestation pour laquelle les pré-factures sont chargées.</param>
    Public Overloads Shared Function Load(ByVal ti As Tiers, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation) As FactureCollection

        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        ' Tiers overloads reduce to the identifier; the NumeroTiers overloads reach the same query
        ' without a Tiers object.
        Return LoadTiersAnneePrest(ti.NumeroTiers, an, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal ti As Tiers, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        Return LoadTiersAnneePrest(ti.NumeroTiers, an, prest, handler)

    End Function
    Public Overloads Shared Function Load(ByVal numeroTiers As IdentifiantTiers, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation) As FactureCollection

        Return LoadTiersAnneePrest(numeroTiers, an, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal numeroTiers As IdentifiantTiers, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadTiersAnneePrest(numeroTiers, an, prest, handler)

    End Function

    ''' <summary>
    ''' Tiers, year and prestation are all required; there is no id check, so an unsaved prestation
    ''' is sent with its current id.
    ''' </summary>
    Private Overloads Shared Function LoadTiersAnneePrest(ByVal numeroTiers As IdentifiantTiers, _
                                                          ByVal an As Annee, _
                                                          ByVal prest As Prestation, _
                                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
        If an Is Nothing Then Throw New ArgumentNullException("an")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params() As SqlParameter = { _
                New SqlParameter("@TypeTiers", numeroTiers.TypeTiers), _
                New SqlParameter("@NumeroTiers", numeroTiers.Numero), _
                New SqlParameter("@Annee", an.Notation2Chiffres), _
                New SqlParameter("@CdPrestation", prest.IdPrestation) _
            }

        ' The year is sent in two-digit notation, like most queries here.
        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_TiersAnneePrest", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_Tiers"

    ''' <summary>
    ''' Charge les pré-factures associées au tiers spécifié.
    ''' </summary>
    ''' <param name="ti">Le tiers pour lequel les pré-factures sont chargées.</param>
    Public Overloads Shared Function Load(ByVal ti As Tiers) As FactureCollection

        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        Return LoadTiers(ti.NumeroTiers, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal ti As Tiers, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        Return LoadTiers(ti.NumeroTiers, handler)

    End Function
    Public Overloads Shared Function Load(ByVal numeroTiers As IdentifiantTiers) As FactureCollection

        Return LoadTiers(numeroTiers, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal numeroTiers As IdentifiantTiers, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadTiers(numeroTiers, handler)

    End Function

    Private Overloads Shared Function LoadTiers(ByVal numeroTiers As IdentifiantTiers, _
                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' The identifier is required; both its type and number are sent, so the same number under
        ' another type is another tiers.
        If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params() As SqlParameter = { _
                New SqlParameter("@TypeTiers", numeroTiers.TypeTiers), _
                New SqlParameter("@NumeroTiers", numeroTiers.Numero) _
            }

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Tiers", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_DemFact"

    ''' <summary>
    ''' Charge les pré-factures associées à la demande de facturation spécifiée.
    ''' </summary>
    ''' <param name="demFact">La demande de facturation pour laquelle les pré-factures seront chargées.</param>
    Public Overloads Shared Function Load(ByVal demFact As DemandeFacturation) As FactureCollection

        Return LoadDemFact(demFact, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal demFact As DemandeFacturation, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadDemFact(demFact, handler)

    End Function

    ''' <summary>
    ''' Retourne une table de données contenant les pré-factures associées 
    ''' à la demande de facturation spécifiée
    ''' </summary>
    Friend Overloads Shared Function LoadDemFactDataTable(ByVal worker As DBWorker, _
                                                          ByVal demFact As DemandeFacturation, _
                                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        ' Friend variant returning the raw table; an unsaved request returns Nothing without
        ' querying.
        If demFact Is Nothing Then Throw New ArgumentNullException("demFact")

        ' Si la demande de facturation n'est pas créée (donc aucun CdDemandeFac)
        Dim demFactCD As Integer = demFact.IdDemandeFacturation
        ' The id is read once into a local so the test and the parameter use the same value.
        If demFactCD <= 0 Then Return Nothing

        ' Création de la commande
        Dim params(0) As System.Data.Common.DbParameter
        params(0) = New SqlParameter("@CdDemandeFact", demFactCD)

        ' Crée et retourne une table de données contenant les informations de facture
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_DemFact", params)

    End Function

    ''' <summary>
    ''' Guard repeated for the same reason as LoadBord.
    ''' </summary>
    Private Overloads Shared Function LoadDemFact(ByVal demFact As DemandeFacturation, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If demFact Is Nothing Then Throw New ArgumentNullException("demFact")

        ' Si la demande de facturation n'est pas créée (donc aucun CdDemandeFac)
        Dim demFactCD As Integer = demFact.IdDemandeFacturation
        If demFactCD <= 0 Then Return Nothing

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = LoadDemFactDataTable(worker, demFact, handler)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_LotPaiements"

    ''' <summary>
    ''' Charge les pré-factures associées au lot de paiements spécifié.
    ''' </summary>
    ''' <param name="lotPaie">Le lot de paiements pour lequel les pré-factures seront chargées.</param>
    Public Overloads Shared Function Load(ByVal lotPaie As LotPaiements) As FactureCollection

        Return LoadLotPaie(lotPaie, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal lotPaie As LotPaiements, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadLotPaie(lotPaie, handler)

    End Function

    Private Overloads Shared Function LoadLotPaie(ByVal lotPaie As LotPaiements, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If lotPaie Is Nothing Then Throw New ArgumentNullException("lotPaie")

        ' Si le lot de paiements n'est pas créé (donc aucun CdLotPaiements)
        If lotPaie.IdLotPaiements <= 0 Then Return Nothing

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@CdLotPaiements", lotPaie.IdLotPaiements)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_LotPaiements", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_Prest"

    ''' <summary>
    ''' Charge les pré-factures associées à la prestation spécifiée.
    ''' </summary>
    ''' <param name="prest">La prestation pour laquelle les pré-factures sont chargées.</param>
    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal prest As Prestation) As FactureCollection

        ' Overloads without the Boolean never force recalculation.
        Return LoadPrest(False, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal prest As Prestation, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadPrest(False, prest, handler)

    End Function

    ''' <summary>
    ''' Charge les pré-factures associées à la prestation spécifiée.
    ''' </summary>
    ''' <param name="prest">La prestation pour laquelle les pré-factures sont chargées.</param>
    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal prest As Prestation) As FactureCollection

        Return LoadPrest(bForceLoadTotaux, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal prest As Prestation, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadPrest(bForceLoadTotaux, prest, handler)

    End Function

    Private Overloads Shared Function LoadPrest(ByVal bForceLoadTotaux As Boolean, _
                                                ByVal prest As Prestation, _
                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@CdPrestation", prest.IdPrestation)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Prest", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' Passing the flag lets this query recalculate every invoice total and then refresh
            ' the summaries.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_AnneePrest"

    ''' <summary>
    ''' Charge les pré-factures associées à l'année et la prestation spécifiées.
    ''' </summary>
    ''' <param name="prest">La prestation pour laquelle les pré-factures sont chargées.</param>
    Public Overloads Shared Function Load(ByVal an As Annee, _
                                          ByVal prest As Prestation) As FactureCollection

        Return LoadAnneePrest(False, an, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal an As Annee, _
                                          ByVal prest As Prestation, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnneePrest(False, an, prest, handler)

    End Function

    ''' <summary>
    ''' Charge les pré-factures associées à l'année et la prestation spécifiées.
    ''' </summary>
    ''' <param name="prest">La prestation pour laquelle les pré-factures sont chargées.</param>
    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation) As FactureCollection

        Return LoadAnneePrest(bForceLoadTotaux, an, prest, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee, _
                                          ByVal prest As Prestation, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnneePrest(bForceLoadTotaux, an, prest, handler)

    End Function

    Private Overloads Shared Function LoadAnneePrest(ByVal bForceLoadTotaux As Boolean, _
                                                     ByVal an As Annee, _
                                                     ByVal prest As Prestation, _
                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' Year and prestation are both required; neither id is range-checked.
        If an Is Nothing Then Throw New ArgumentNullException("an")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@Annee", an.Notation2Chiffres)
        params(1) = New SqlParameter("@CdPrestation", prest.IdPrestation)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_AnneePrest", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' The flag is forwarded, so forced recalculation is available for this query.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_Organisme"

    ''' <summary>
    ''' Charge les factures de l'organisme.
    ''' </summary>
    ''' <param name="org">L'organisme.</param>
    Public Overloads Shared Function Load(ByVal org As Organisme) As FactureCollection

        Return LoadOrganisme(False, org, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal org As Organisme, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadOrganisme(False, org, handler)

    End Function

    ''' <summary>
    ''' Charge les factures de l'organisme
    ''' </summary>
    ''' <param name="org">L'organisme.</param>
    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal org As Organisme) As FactureCollection

        Return LoadOrganisme(bForceLoadTotaux, org, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal org As Organisme, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadOrganisme(bForceLoadTotaux, org, handler)

    End Function

    Private Overloads Shared Function LoadOrganisme(ByVal bForceLoadTotaux As Boolean, _
                                                    ByVal org As Organisme, _
                                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' No id check: an unsaved organisation is sent with its current id.
        If org Is Nothing Then Throw New ArgumentNullException("org")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@CdOrganisme", org.IdOrganisme)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Organisme", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' The flag is forwarded, so forced recalculation is available for this query.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_AnneeOrganisme"

    ''' <summary>
    ''' Charge les factures de l'année et de l'organisme spécifiés.
    ''' </summary>
    ''' <param name="org">L'organisme pour lequel les factures sont chargées.</param>
    Public Overloads Shared Function Load(ByVal an As Annee, _
                                          ByVal org As Organisme) As FactureCollection

        Return LoadAnneeOrganisme(False, an, org, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal an As Annee, _
                                          ByVal org As Organisme, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnneeOrganisme(False, an, org, handler)

    End Function

    ''' <param name="org">L'organisme pour lequel les factures sont chargées.</param>
    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee, _
                                          ByVal org As Organisme) As FactureCollection

        Return LoadAnneeOrganisme(bForceLoadTotaux, an, org, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee, _
                                          ByVal org As Organisme, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnneeOrganisme(bForceLoadTotaux, an, org, handler)

    End Function

    Private Overloads Shared Function LoadAnneeOrganisme(ByVal bForceLoadTotaux As Boolean, _
                                                         ByVal an As Annee, _
                                                         ByVal org As Organisme, _
                                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If an Is Nothing Then Throw New ArgumentNullException("an")
        If org Is Nothing Then Throw New ArgumentNullException("org")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@Annee", an.Notation2Chiffres)
        params(1) = New SqlParameter("@CdOrganisme", org.IdOrganisme)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_AnneeOrganisme", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' The flag is forwarded, so forced recalculation is available for this query.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function


#End Region

#Region "SP : sp_getcol_FAC_FACTURE_Annee"

    ''' <summary>
    ''' Charge les factures de l'année spécifiés.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal an As Annee) As FactureCollection

        Return LoadAnnee(False, an, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal an As Annee, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnnee(False, an, handler)

    End Function

    ''' <remarks>Cette surcharge peut être utilisée pour contourner un "bug" relatif au 
    ''' calcul des taxes des factures. En effet, parfois, le calcul des taxes renvoie 
    ''' la mauvaise taxe. Il suffit alors d'invoquer cette méthode pour que le calcul 
    ''' soit corrigé.
    ''' </remarks>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee) As FactureCollection

        Return LoadAnnee(bForceLoadTotaux, an, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal an As Annee, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAnnee(bForceLoadTotaux, an, handler)

    End Function

    Private Overloads Shared Function LoadAnnee(ByVal bForceLoadTotaux As Boolean, _
                                                ByVal an As Annee, _
                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If an Is Nothing Then Throw New ArgumentNullException("an")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@Annee", an.Notation2Chiffres)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Annee", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' The flag is forwarded, so forced recalculation is available for this query.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_BordereauATM"

    ''' <summary>
    ''' Charge les factures associées au bordereau d'ATM spécifié
    ''' </summary>
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal bordAtm As BordereauAtm) As FactureCollection

        Return LoadBordereauAtm(bForceLoadTotaux, bordAtm, Nothing)

    End Function
    Public Overloads Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
                                          ByVal bordAtm As BordereauAtm, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadBordereauAtm(bForceLoadTotaux, bordAtm, handler)

    End Function

    Private Overloads Shared Function LoadBordereauAtm(ByVal bForceLoadTotaux As Boolean, _
                                                       ByVal bordAtm As BordereauAtm, _
                                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' No id check on the ATM batch, unlike the other batch loaders; an unsaved batch is
        ' queried with its current id.
        If bordAtm Is Nothing Then Throw New ArgumentNullException("bordAtm")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@CdBordereauATM", bordAtm.IdBordereauAtm)

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_BordereauATM", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' The flag is forwarded, so forced recalculation is available for this query.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee"

    ''' <summary>
    ''' No handler: loading messages are not forwarded.
    ''' </summary>
    Public Shared Function LoadAttenteFacturation(ByVal att As AttenteFacturation) As FactureCollection

        If att Is Nothing Then Throw New ArgumentNullException("att")

        ' The request supplies prestation, year and invoice type; a request without prestation or
        ' year fails in LoadAttenteFacturationQuery with the matching argument name.
        Return LoadAttenteFacturationQuery(att.Prestation, att.Annee, att.TypeFacture, Nothing)

    End Function
    Public Shared Function LoadAttenteFacturation(ByVal att As AttenteFacturation, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If att Is Nothing Then Throw New ArgumentNullException("att")

        Return LoadAttenteFacturationQuery(att.Prestation, att.Annee, att.TypeFacture, handler)

    End Function
    Public Shared Function LoadAttenteFacturation(ByVal prest As Prestation, _
                                                  ByVal an As Annee, _
                                                  ByVal typeFact As String) As FactureCollection

        Return LoadAttenteFacturationQuery(prest, an, typeFact, Nothing)

    End Function
    Public Shared Function LoadAttenteFacturation(ByVal prest As Prestation, _
                                                  ByVal an As Annee, _
                                                  ByVal typeFact As String, _
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadAttenteFacturationQuery(prest, an, typeFact, handler)

    End Function

    Private Shared Function LoadAttenteFacturationQuery(ByVal prest As Prestation, _
                                                        ByVal an As Annee, _
                                                        ByVal typeFact As String, _
                                                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' typeFact is not checked and is passed to the procedure as given.
        If prest Is Nothing Then Throw New ArgumentNullException("prest")
        If an Is Nothing Then Throw New ArgumentNullException("an")

        ' Crée un worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        ' Crée la collection et connecte les événements
        Dim myColl As FactureCollection = NewInstance()
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Paramètres

        Dim table As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee", _
                                                                 New SqlParameter("@TypeFacture", typeFact), _
                                                                 New SqlParameter("@Annee", an.Notation2Chiffres), _
                                                                 New SqlParameter("@CdOrganismeFact", prest.CodeOrganisme), _
                                                                 New SqlParameter("@IdPrestation", prest.IdPrestation))
        If table Is Nothing Then
            myColl = Nothing
        Else
            ' No forced recalculation is possible on this path; totals are those loaded with each
            ' invoice.
            myColl.Fill(True, False, table)
        End If

        ' Déconnecte les événements et retourne le résultat
        DisconnectDataProcessingEvents(myColl, worker, handler)
        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_TransmisBellemex"

#Region "Factures Bellemex"

    Friend Overloads Shared Function LoadFactBellemexQueryDataTable(ByVal an As Annee, _
                                                                   ByVal orga As Organisme, _
                                                                   ByVal paye As GallaTor.Objets.Core.TriState, _
                                                                   ByVal prest As Prestation, _
                                                                   ByVal worker As DBWorker, _
                                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        If an Is Nothing Then Throw New ArgumentNullException("an")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")
        If worker Is Nothing Then Throw New ArgumentNullException("worker")

        ' Définit le statut payé 
        Dim withPayTestCritere As Boolean, _
            withPayCritere As Boolean
        ' TriState filter as a pair: Null disables the test (@TestPaye False, @EstPaye False). Any
        ' other state enables it, and its Boolean conversion gives the expected paid status.
        If paye = GallaTor.Objets.Core.TriState.Null Then
            withPayTestCritere = False
            withPayCritere = False
        Else
            withPayTestCritere = True
            ' Relies on the implicit conversion of TriState to Boolean; only the Null case is
            ' handled explicitly.
            withPayCritere = paye
        End If

        ' Prestation
        Dim idPrest As Integer
        If prest Is Nothing Then
            ' prest is the only optional criterion here; -1 is sent when none is given.
            idPrest = -1
        Else
            idPrest = prest.IdPrestation
        End If

        ' @ExerciceDemFact receives the two-digit year, unlike the TitreEmis query which sends
        ' four digits.
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_TransmisBellemex", _
                                    New SqlParameter("@ExerciceDemFact", an.Notation2Chiffres), _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                    New SqlParameter("@TestPaye", withPayTestCritere), _
                                    New SqlParameter("@EstPaye", withPayCritere), _
                                    New SqlParameter("@CdPrest", idPrest))


    End Function

#End Region

#Region "Titres Bellemex"

    ''' <summary>
    ''' Same name as the year variant but takes a comptabilité and calls the _All procedure.
    ''' </summary>
    Friend Overloads Shared Function LoadFactBellemexQueryDataTable(ByVal compta As Comptabilite, _
                                                                   ByVal paye As GallaTor.Objets.Core.TriState, _
                                                                   ByVal worker As DBWorker, _
                                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        If compta Is Nothing Then Throw New ArgumentNullException("compta")

        ' Définit le statut payé 
        Dim withPayTestCritere As Boolean, _
            withPayCritere As Boolean
        ' Same Null-means-no-filter mapping as the year variant.
        If paye = GallaTor.Objets.Core.TriState.Null Then
            withPayTestCritere = False
            withPayCritere = False
        Else
            withPayTestCritere = True
            withPayCritere = paye
        End If

        ' The comptabilité overload uses the _All procedure: no year, organisation or prestation
        ' filter, only the paid criterion.
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_TransmisBellemex_All", _
                                    New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                                    New SqlParameter("@TestPaye", withPayTestCritere), _
                                    New SqlParameter("@EstPaye", withPayCritere))

    End Function

#End Region

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_TitreEmis"

    ''' <summary>
    ''' Charge les titres émis pour l'année et l'organisme spécifiés.
    ''' </summary>
    Public Overloads Shared Function LoadTitres(ByVal an As Annee, _
                                                ByVal orga As Organisme, _
                                                ByVal paye As GallaTor.Objets.Core.TriState) As FactureCollection

        Return LoadTitresQuery(an, orga, paye, Nothing)

    End Function
    Public Overloads Shared Function LoadTitres(ByVal an As Annee, _
                                                ByVal orga As Organisme, _
                                                ByVal paye As GallaTor.Objets.Core.TriState, _
                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadTitresQuery(an, orga, paye, handler)

    End Function

    ''' <summary>
    ''' Charge les titres émis pour la comptabilité spécifiée.
    ''' </summary>
    Public Overloads Shared Function LoadTitres(ByVal compta As Comptabilite, _
                                                ByVal paye As GallaTor.Objets.Core.TriState) As FactureCollection

        Return LoadTitresQuery(compta, paye, Nothing)

    End Function
    Public Overloads Shared Function LoadTitres(ByVal compta As Comptabilite, _
                                                ByVal paye As GallaTor.Objets.Core.TriState, _
                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadTitresQuery(compta, paye, handler)

    End Function

    Friend Overloads Shared Function LoadTitresQueryDataTable(ByVal an As Annee, _
                                                              ByVal orga As Organisme, _
                                                              ByVal paye As GallaTor.Objets.Core.TriState, _
                                                              ByVal worker As DBWorker, _
                                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        If an Is Nothing Then Throw New ArgumentNullException("an")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")
        If worker Is Nothing Then Throw New ArgumentNullException("worker")

        ' Définit le statut payé 
        Dim withPayTestCritere As Boolean, _
            withPayCritere As Boolean
        ' Same TriState mapping as the Bellemex queries: Null turns the paid test off.
        If paye = GallaTor.Objets.Core.TriState.Null Then
            withPayTestCritere = False
            withPayCritere = False
        Else
            withPayTestCritere = True
            withPayCritere = paye
        End If

        ' This procedure takes the year in four-digit notation, unlike the other queries here
        ' which send Notation2Chiffres; sending the other notation would change what the year
        ' matches.
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_TitreEmis", _
                                    New SqlParameter("@Exercice", an.Notation4Chiffres), _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                    New SqlParameter("@TestPaye", withPayTestCritere), _
                                    New SqlParameter("@EstPaye", withPayCritere))

    End Function

    Friend Overloads Shared Function LoadTitresQueryDataTable(ByVal compta As Comptabilite, _
                                                              ByVal paye As GallaTor.Objets.Core.TriState, _
                                                              ByVal worker As DBWorker, _
                                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As System.Data.DataTable

        If compta Is Nothing Then Throw New ArgumentNullException("compta")

        ' Définit le statut payé 
        Dim withPayTestCritere As Boolean, _
            withPayCritere As Boolean
        ' Same TriState mapping: Null turns the paid test off.
        If paye = GallaTor.Objets.Core.TriState.Null Then
            withPayTestCritere = False
            withPayCritere = False
        Else
            withPayTestCritere = True
            withPayCritere = paye
        End If

        ' Same as the year variant but scoped by comptabilité through the _All procedure, with no
        ' year or organisation.
        Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_TitreEmis_All", _
                                    New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                                    New SqlParameter("@TestPaye", withPayTestCritere), _
                                    New SqlParameter("@EstPaye", withPayCritere))

    End Function

    '''<summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Private Shared Function LoadTitresQuery(ByVal an As Annee, _
                                            ByVal orga As Organisme, _
                                            ByVal paye As GallaTor.Objets.Core.TriState, _
                                            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If an Is Nothing Then Throw New ArgumentNullException("an")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = LoadTitresQueryDataTable(an, orga, paye, worker, handler)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

    '''<summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Private Shared Function LoadTitresQuery(ByVal compta As Comptabilite, _
                                            ByVal paye As GallaTor.Objets.Core.TriState, _
                                            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If compta Is Nothing Then Throw New ArgumentNullException("compta")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = LoadTitresQueryDataTable(compta, paye, worker, handler)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function


#End Region

#Region "SP : GetCotisations"

    ''' <summary>
    ''' Charge les factures de cotisations relatives au type de cotisation spécifié.
    ''' </summary>
    ''' <param name="typCotis">Le type de cotisation.</param>
    ''' <param name="dept">Le département. Spécifiez une valeur <see cref="Departement.SpecialAll">SpecialAll</see> 
    ''' pour ne tenir compte d'aucune restriction quant au département.</param>
    ''' <param name="annule">L'état de facture.</param>
    ''' <param name="miseFact">Le filtre relatif à la condition d'Etat des facture(s).</param>
    ''' <param name="demandeFact">Le filtre relatif à la condition de Demande de facturation de facture(s).</param>
    ''' <param name="paye">Le statut payé attendu des factures.</param>
    ''' <param name="bAdhHcp"><b>True</b> pour inclure les adhérents HCP aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpl"><b>True</b> pour inclure les adhérents CPL aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpv"><b>True</b> pour inclure les adhérents CPV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCplv"><b>True</b> pour inclure les adhérents CPLV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    Public Overloads Shared Function LoadCotisations(ByVal typCotis As TypeCotisation, _
                                                     ByVal dept As Departement, _
                                                     ByVal annule As GallaTor.Objets.Core.TriState, _
                                                     ByVal miseFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal demandeFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal paye As GallaTor.Objets.Core.TriState, _
                                                     ByVal bAdhHcp As Boolean, _
                                                     ByVal bAdhCpl As Boolean, _
                                                     ByVal bAdhCpv As Boolean, _
                                                     ByVal bAdhCplv As Boolean) As FactureCollection

        If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")

        ' The campaign year is taken from the contribution type, so the year and type always
        ' belong together in this overload.
        Return LoadCotisationsQuery(typCotis.Campagne, typCotis, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, Nothing)

    End Function

    Public Overloads Shared Function LoadCotisations(ByVal typCotis As TypeCotisation, _
                                                     ByVal dept As Departement, _
                                                     ByVal annule As GallaTor.Objets.Core.TriState, _
                                                     ByVal miseFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal demandeFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal paye As GallaTor.Objets.Core.TriState, _
                                                     ByVal bAdhHcp As Boolean, _
                                                     ByVal bAdhCpl As Boolean, _
                                                     ByVal bAdhCpv As Boolean, _
                                                     ByVal bAdhCplv As Boolean, _
                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")

        Return LoadCotisationsQuery(typCotis.Campagne, typCotis, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, handler)

    End Function

    ''' <summary>
    ''' Charge les factures de cotisations du type pour sa liste comptable : celles déjà passées en
    ''' comptabilité (mises en facturation) selon <paramref name="tsAlreadyCom"/> et encaissées selon
    ''' <paramref name="tsEncaisse"/>, tous départements et adhérents confondus. Les autres options
    ''' (livre papier, acompte, TIP, manquants extournés, lignes) ne sont pas des critères de la
    ''' procédure dbo.sp_getcol_FAC_FACTURE_Cotisation : elles ne restreignent pas le chargement.
    ''' </summary>
    Public Overloads Shared Function LoadCotisations(ByVal typeCotis As TypeCotisation, _
                                                     ByVal tsAlreadyCom As GallaTor.Objets.Core.TriState, _
                                                     ByVal boolLivrePapier As GallaTor.Objets.Core.TriState, _
                                                     ByVal tsEncaisse As GallaTor.Objets.Core.TriState, _
                                                     ByVal boolAcompte As Boolean, _
                                                     ByVal boolTIP As Boolean, _
                                                     ByVal boolManquantExtournee As Boolean, _
                                                     ByVal boolLoadLignes As Boolean, _
                                                     ByVal handlerProgression As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

        Return LoadCotisationsQuery(typeCotis.Campagne, typeCotis, Departement.SpecialAll, GallaTor.Objets.Core.TriState.Null, tsAlreadyCom, GallaTor.Objets.Core.TriState.Null, tsEncaisse, True, True, True, True, handlerProgression)

    End Function

    ''' <summary>
    ''' Charge les cotisations relatives à la campagne spécifiée.
    ''' </summary>
    ''' <param name="an">La campagne.</param>
    ''' <param name="dept">Le département. Spécifiez une valeur <see cref="Departement.SpecialAll">SpecialAll</see> 
    ''' pour ne tenir compte d'aucune restriction quant au département.</param>
    ''' <param name="annule">L'état de facture.</param>
    ''' <param name="miseFact">Le filtre relatif à la condition d'Etat des facture(s).</param>
    ''' <param name="demandeFact">Le filtre relatif à la condition de Demande de facturation de facture(s).</param>
    ''' <param name="paye">Le statut payé attendu des factures.</param>
    ''' <param name="bAdhHcp"><b>True</b> pour inclure les adhérents HCP aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpl"><b>True</b> pour inclure les adhérents CPL aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpv"><b>True</b> pour inclure les adhérents CPV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCplv"><b>True</b> pour inclure les adhérents CPLV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    Public Overloads Shared Function LoadCotisations(ByVal an As Annee, _
                                                     ByVal dept As Departement, _
                                                     ByVal annule As GallaTor.Objets.Core.TriState, _
                                                     ByVal miseFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal demandeFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal paye As GallaTor.Objets.Core.TriState, _
                                                     ByVal bAdhHcp As Boolean, _
                                                     ByVal bAdhCpl As Boolean, _
                                                     ByVal bAdhCpv As Boolean, _
                                                     ByVal bAdhCplv As Boolean) As FactureCollection

        ' Without a contribution type the query is sent with -1 for it and filters by campaign
        ' year alone.
        Return LoadCotisationsQuery(an, Nothing, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, Nothing)

    End Function

    Public Overloads Shared Function LoadCotisations(ByVal an As Annee, _
                                                     ByVal dept As Departement, _
                                                     ByVal annule As GallaTor.Objets.Core.TriState, _
                                                     ByVal miseFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal demandeFact As GallaTor.Objets.Core.TriState, _
                                                     ByVal paye As GallaTor.Objets.Core.TriState, _
                                                     ByVal bAdhHcp As Boolean, _
                                                     ByVal bAdhCpl As Boolean, _
                                                     ByVal bAdhCpv As Boolean, _
                                                     ByVal bAdhCplv As Boolean, _
                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadCotisationsQuery(an, Nothing, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, handler)

    End Function

    ''' <summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    ''' <param name="typCotis">Le type de cotisation.</param>
    '''<param name="an">L'année de campagne.</param>
    ''' <param name="dept">Le département. Spécifiez une valeur <see cref="Departement.SpecialAll">SpecialAll</see> 
    ''' pour ne tenir compte d'aucune restriction quant au département.</param>
    ''' <param name="annule">L'état de facture.</param>
    ''' <param name="miseFact">Le filtre relatif à la condition d'Etat des facture(s).</param>
    ''' <param name="demandeFact">Le filtre relatif à la condition de Demande de facturation de facture(s).</param>
    ''' <param name="paye">Le statut payé attendu des factures.</param>
    ''' <param name="bAdhHcp"><b>True</b> pour inclure les adhérents HCP aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpl"><b>True</b> pour inclure les adhérents CPL aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCpv"><b>True</b> pour inclure les adhérents CPV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    ''' <param name="bAdhCplv"><b>True</b> pour inclure les adhérents CPLV aux critères ; 
    ''' <b>False</b> pour les exclure.</param>
    Private Shared Function LoadCotisationsQuery(ByVal an As Annee, _
                                                 ByVal typCotis As TypeCotisation, _
                                                 ByVal dept As Departement, _
                                                 ByVal annule As GallaTor.Objets.Core.TriState, _
                                                 ByVal miseFact As GallaTor.Objets.Core.TriState, _
                                                 ByVal demandeFact As GallaTor.Objets.Core.TriState, _
                                                 ByVal paye As GallaTor.Objets.Core.TriState, _
                                                 ByVal bAdhHcp As Boolean, _
                                                 ByVal bAdhCpl As Boolean, _
                                                 ByVal bAdhCpv As Boolean, _
                                                 ByVal bAdhCplv As Boolean, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        ' Only the year is mandatory; typCotis may be Nothing and is then sent as -1, and the
        ' department always yields a LIKE pattern.
        If an Is Nothing Then Throw New ArgumentNullException("an")

        ' type de cotisation
        Dim idTyp As Integer = If(typCotis Is Nothing, -1, typCotis.IdTypeCotisation)

        ' Département
        Dim deptSQLLike As String
        ' The department becomes a SQL LIKE prefix: 67 gives "67%", 68 gives "68%", and any other
        ' value, SpecialAll included, gives "%" so no department restriction applies.
        If dept = Departement.cd67Bas_Rhin Then
            deptSQLLike = "67%"
        ElseIf dept = Departement.cd68Haut_Rhin Then
            deptSQLLike = "68%"
        Else
            deptSQLLike = "%"
        End If

        ' Définit le mode de traitement du crière Mise en facturation
        Dim withMiseFactTestCritere As Boolean, _
            withMiseFactCritere As Boolean
        ' Each TriState criterion becomes a Test/Est pair. Example: miseFact Null sends
        ' @TestMiseEnFact False and @EstMiseEnFact False. A non-Null state sends True and the
        ' state's Boolean value.
        If miseFact = GallaTor.Objets.Core.TriState.Null Then
            withMiseFactTestCritere = False
            withMiseFactCritere = False
        Else
            withMiseFactTestCritere = True
            withMiseFactCritere = miseFact
        End If

        ' Définit le mode de traitement du crière Demandé en facturation
        Dim withDemFactTestCritere As Boolean, _
            withDemFactCritere As Boolean
        ' Same Test/Est mapping for the billing-request criterion.
        If demandeFact = GallaTor.Objets.Core.TriState.Null Then
            withDemFactTestCritere = False
            withDemFactCritere = False
        Else
            withDemFactTestCritere = True
            withDemFactCritere = demandeFact
        End If

        ' Définit le mode de traitement du crière Annulé
        Dim withAnnuleTestCritere As Boolean, _
            withAnnuleCritere As Boolean
        ' Same Test/Est mapping for the cancelled criterion.
        If annule = GallaTor.Objets.Core.TriState.Null Then
            withAnnuleTestCritere = False
            withAnnuleCritere = False
        Else
            withAnnuleTestCritere = True
            withAnnuleCritere = annule
        End If

        ' Définit le statut payé 
        Dim withPayTestCritere As Boolean, _
            withPayCritere As Boolean
        ' Same Test/Est mapping for the paid criterion.
        If paye = GallaTor.Objets.Core.TriState.Null Then
            withPayTestCritere = False
            withPayCritere = False
        Else
            withPayTestCritere = True
            withPayCritere = paye
        End If

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Remplit
        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_Cotisation", _
                                    New SqlParameter("@Annee", an.Notation2Chiffres), _
                                    New SqlParameter("@CdTypeCotisation", idTyp), _
                                    New SqlParameter("@Departement", deptSQLLike), _
                                    New SqlParameter("@TestMiseEnFact", withMiseFactTestCritere), _
                                    New SqlParameter("@EstMiseEnFact", withMiseFactCritere), _
                                    New SqlParameter("@TestDemandeFact", withDemFactTestCritere), _
                                    New SqlParameter("@EstDemandeFact", withDemFactCritere), _
                                    New SqlParameter("@TestAnnule", withAnnuleTestCritere), _
                                    New SqlParameter("@EstAnnule", withAnnuleCritere), _
                                    New SqlParameter("@TestPaye", withPayTestCritere), _
                                    New SqlParameter("@EstPaye", withPayCritere), _
                                    New SqlParameter("@AdhHCP", bAdhHcp), _
                                    New SqlParameter("@AdhCPL", bAdhCpl), _
                                    New SqlParameter("@AdhCPV", bAdhCpv), _
                                    New SqlParameter("@AdhCPLV", bAdhCplv))
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_cherche_edit_masse_recu"

    ''' <summary>
    ''' Charge les factures à lettre
    ''' </summary>
    ''' <param name="maxRecords">Le nombre maximum de tiers chargés par la requête.</param>
    ''' <param name="codeModele">Le numéro de modèle de lettre.</param>
    ''' <param name="an">L'année.</param>
    ''' <param name="colPrest">La prestation.</param>
    Public Overloads Shared Function LoadForRecu(ByVal maxRecords As Integer, _
                                                 ByVal codeModele As Integer, _
                                                 ByVal an As Annee, _
                                                 ByVal colPrest As PrestationCollection) As FactureCollection

        ' No handler is accepted here: sub-queries run without forwarding loading messages.
        Return LoadForRecuQuery(maxRecords, codeModele, an, colPrest)

    End Function

    ''' <summary>
    ''' Charge les factures à lettre
    ''' </summary>
    ''' <param name="maxRecords">Le nombre maximum de tiers chargés par la requête.</param>
    ''' <param name="codeModele">Le numéro de modèle de lettre.</param>
    ''' <param name="an">L'année.</param>
    ''' <param name="prest">La prestation.</param>
    Public Overloads Shared Function LoadForRecu(ByVal maxRecords As Integer, _
                                                 ByVal codeModele As Integer, _
                                                 ByVal an As Annee, _
                                                 ByVal prest As Prestation) As FactureCollection

        ' Delegates with no handler.
        Return LoadForRecuQuery(maxRecords, codeModele, an, prest, Nothing)

    End Function

    ''' <summary>
    ''' Charge les factures à lettre
    ''' </summary>
    ''' <param name="maxRecords">Le nombre maximum de tiers chargés par la requête.</param>
    ''' <param name="codeModele">Le numéro de modèle de lettre.</param>
    ''' <param name="an">L'année.</param>
    ''' <param name="prest">La prestation.</param>
    Public Overloads Shared Function LoadForRecu(ByVal maxRecords As Integer, _
                                                 ByVal codeModele As Integer, _
                                                 ByVal an As Annee, _
                                                 ByVal prest As Prestation, _
                                                 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadForRecuQuery(maxRecords, codeModele, an, prest, handler)

    End Function

    ''' <summary>
    ''' Execute la requête et retourne une collection d'objets <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    ''' <param name="maxRecords">Le nombre maximum de tiers chargés par la requête.</param>
    ''' <param name="codeModele">Le numéro de modèle de lettre.</param>
    ''' <param name="an">L'année.</param>
    ''' <param name="colPrest">La prestation.</param>
    Private Overloads Shared Function LoadForRecuQuery(ByVal maxRecords As Integer, _
                                                       ByVal codeModele As Integer, _
                                                       ByVal an As Annee, _
                                                       ByVal colPrest As PrestationCollection) As FactureCollection

        ' The year is checked before the prestation test, so a missing year throws even when there
        ' is nothing to load.
        If an Is Nothing Then Throw New ArgumentNullException("an")

        ' Nothing or an empty prestation collection returns Nothing, not an empty collection, so
        ' callers must test for Nothing.
        If colPrest Is Nothing OrElse colPrest.Count = 0 Then Return Nothing

        Dim resultColl As FactureCollection = NewInstance()

        ' One query per prestation, each limited by maxRecords on its own. Example: 3 prestations
        ' with maxRecords 100 can load invoices for up to 300 tiers in total.
        For Each prest In colPrest

            ' Goes through the public overload without a handler, so data-processing events of
            ' these sub-queries are not forwarded.
            Dim factColl As FactureCollection = _
                LoadForRecu(maxRecords, codeModele, an, prest)
            ' A prestation whose query returns no table is skipped instead of making the whole
            ' result Nothing.
            If factColl IsNot Nothing Then
                For Each fact In factColl
                    ' Rows are not de-duplicated; a row returned for several prestations is kept
                    ' each time.
                    resultColl.Add(fact)
                Next
            End If

        Next

        ' The merged items are sorted by NumeroTiers into a new collection whose totals are
        ' refreshed; resultColl is dropped. LINQ ordering is stable, so invoices of the same tiers
        ' keep the prestation order.
        Return NewInstance(From f In resultColl Order By f.NumeroTiers)

    End Function

    ''' <summary>
    ''' Execute la requête et retourne une collection d'objets <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    ''' <param name="maxRecords">Le nombre maximum de tiers chargés par la requête.</param>
    ''' <param name="codeModele">Le numéro de modèle de lettre.</param>
    ''' <param name="an">L'année.</param>
    ''' <param name="prest">La prestation.</param>
    Private Overloads Shared Function LoadForRecuQuery(ByVal maxRecords As Integer, _
                                                       ByVal codeModele As Integer, _
                                                       ByVal an As Annee, _
                                                       ByVal prest As Prestation, _
                                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If an Is Nothing Then Throw New ArgumentNullException("an")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim paramMaxTiers As New SqlParameter("@MaxTiers", SqlDbType.Int)
        ' Typed parameters: the year goes as Char(2), matching the two-digit notation, and the
        ' prestation id as Char(4).
        Dim paramIdEdit As New SqlParameter("@idEdit", SqlDbType.Int)
        Dim paramCodeAnnee As New SqlParameter("@CdAnnee", SqlDbType.Char, 2)
        Dim paramCodePrestation As New SqlParameter("@TypePrest", SqlDbType.Char, 4)
        paramMaxTiers.Value = maxRecords
        paramIdEdit.Value = codeModele
        paramCodeAnnee.Value = an.Notation2Chiffres
        ' The prestation id is assigned to a Char(4) parameter, so its text form has to fit the
        ' size declared above.
        paramCodePrestation.Value = prest.IdPrestation

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_cherche_edit_masse_recu", paramMaxTiers, paramIdEdit, paramCodeAnnee, paramCodePrestation)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If
        ' Events are disconnected after Fill, so handlers receive the loading messages of this
        ' query.
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_Prest"

    ''' <summary>
    ''' No handler: loading messages are not forwarded.
    ''' </summary>
    Public Overloads Shared Function LoadEncoursForLotPaiements(ByVal campagne As Annee, _
                                                                ByVal prest As Prestation) As FactureCollection

        Return LoadEncoursForLotPaiementsQuery(campagne, prest, Nothing)

    End Function

    Public Overloads Shared Function LoadEncoursForLotPaiements(ByVal campagne As Annee, _
                                                                ByVal prest As Prestation, _
                                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadEncoursForLotPaiementsQuery(campagne, prest, handler)

    End Function

    ''' <summary>
    ''' Execute la requête et retourne une collection d'objets <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Private Overloads Shared Function LoadEncoursForLotPaiementsQuery(ByVal campagne As Annee, _
                                                                      ByVal prest As Prestation, _
                                                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params() As SqlParameter = { _
                New SqlParameter("@CdPrestation", prest.IdPrestation), _
                New SqlParameter("@CdOrganisme", prest.CodeOrganisme), _
                New SqlParameter("@CdCampagne", campagne.Notation2Chiffres) _
            }

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_Prest", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_CatPrest"

    Public Overloads Shared Function LoadEncoursForLotPaiements(ByVal campagne As Annee, _
                                                                ByVal catPrest As CategoriePrestation) As FactureCollection

        Return LoadEncoursForLotPaiementsQuery(campagne, catPrest, Nothing)

    End Function

    Public Overloads Shared Function LoadEncoursForLotPaiements(ByVal campagne As Annee, _
                                                                ByVal catPrest As CategoriePrestation, _
                                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadEncoursForLotPaiementsQuery(campagne, catPrest, handler)

    End Function

    ''' <summary>
    ''' Execute la requête et retourne une collection d'objets <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Private Overloads Shared Function LoadEncoursForLotPaiementsQuery(ByVal campagne As Annee, _
                                                                      ByVal catPrest As CategoriePrestation, _
                                                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
        If catPrest Is Nothing Then Throw New ArgumentNullException("catPrest")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' Création de la commande
        Dim params() As SqlParameter = { _
                New SqlParameter("@CdCategorie", catPrest.IdCategorie), _
                New SqlParameter("@CdOrganisme", catPrest.CodeOrganisme), _
                New SqlParameter("@CdCampagne", campagne.Notation2Chiffres) _
            }

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_CatPrest", params)
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "SP : sp_getcol_FAC_FACTURE_DisponibleATM"

    ''' <summary>
    ''' Charge la collection de factures de cotisations CVO disponibles pour reversement sur demande ATM
    ''' </summary>
    Public Overloads Shared Function LoadDispoForReversementAtm(ByVal anneeCompta As Annee, _
                                                                ByVal orga As Organisme, _
                                                                ByVal bForceLoadTotaux As Boolean) As FactureCollection

        Return LoadBordDispoForReversementAtm(anneeCompta, orga, bForceLoadTotaux, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Charge la collection de factures de cotisations CVO disponibles pour reversement sur demande ATM
    ''' </summary>
    Public Overloads Shared Function LoadDispoForReversementAtm(ByVal anneeCompta As Annee, _
                                                                ByVal orga As Organisme, _
                                                                ByVal bForceLoadTotaux As Boolean, _
                                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadBordDispoForReversementAtm(anneeCompta, orga, bForceLoadTotaux, Nothing, handler)

    End Function

    ''' <summary>
    ''' Charge la collection de factures de cotisations CVO disponibles pour reversement sur demande ATM
    ''' </summary>
    Public Overloads Shared Function LoadDispoForReversementAtm(ByVal anneeCompta As Annee, _
                                                                ByVal orga As Organisme, _
                                                                ByVal bForceLoadTotaux As Boolean, _
                                                                ByVal filterDemFact As DemandeFacturation) As FactureCollection

        Return LoadBordDispoForReversementAtm(anneeCompta, orga, bForceLoadTotaux, filterDemFact, Nothing)

    End Function

    ''' <summary>
    ''' Charge la collection de factures de cotisations CVO disponibles pour reversement sur demande ATM
    ''' </summary>
    Public Overloads Shared Function LoadDispoForReversementAtm(ByVal anneeCompta As Annee, _
                                                                ByVal orga As Organisme, _
                                                                ByVal bForceLoadTotaux As Boolean, _
                                                                ByVal filterDemFact As DemandeFacturation, _
                                                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadBordDispoForReversementAtm(anneeCompta, orga, bForceLoadTotaux, filterDemFact, handler)

    End Function

    Private Overloads Shared Function LoadBordDispoForReversementAtm(ByVal anneeCompta As Annee, _
                                                                     ByVal orga As Organisme, _
                                                                     ByVal bForceLoadTotaux As Boolean, _
                                                                     ByVal filterDemFact As DemandeFacturation, _
                                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If anneeCompta Is Nothing Then Throw New ArgumentNullException("anneeCompta")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Events connected before the query, like every other loader.
        ConnectDataProcessingEvents(myColl, worker, handler)

        ' -1 is sent when no billing request filter is given; a filter object whose id is 0 or
        ' negative is sent with that id unchanged.
        Dim idFiltre As Integer = -1
        If filterDemFact IsNot Nothing Then idFiltre = filterDemFact.IdDemandeFacturation

        ' The type pattern is fixed to "CVO%"; callers cannot select another contribution type
        ' through this method.
        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_DisponibleATM", _
                                                                  New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                                                  New SqlParameter("@TypeSpecial", "CVO%"), _
                                                                  New SqlParameter("@AnneeTitre", anneeCompta.Notation2Chiffres), _
                                                                  New SqlParameter("@FilterCdDemFact", idFiltre))

        If dTable Is Nothing Then
            myColl = Nothing
        Else
            ' Forced recalculation is available here, since ATM reversal relies on the invoice
            ' totals.
            myColl.Fill(True, False, dTable, bForceLoadTotaux)
        End If

        ' Disconnected after Fill so handlers receive the loading messages.
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#Region "Sp : sp_getcol_FAC_FACTURE_BordereauAnneeEspecePeriode"

    ''' <summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Public Overloads Shared Function LoadCotisationsPayeBordereauPeriode(ByVal campagne As Annee, _
                                                                         ByVal orga As Organisme, _
                                                                         ByVal espece As RefFacturationDivers, _
                                                                         ByVal dtDeb As Date, _
                                                                         ByVal dtFin As Date) As FactureCollection

        ' Delegates with no handler.
        Return LoadCotisationsPayeBordereauPeriodeQuery(campagne, orga, espece, dtDeb, dtFin, Nothing)

    End Function

    ''' <summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Public Overloads Shared Function LoadCotisationsPayeBordereauPeriode(ByVal campagne As Annee, _
                                                                         ByVal orga As Organisme, _
                                                                         ByVal espece As RefFacturationDivers, _
                                                                         ByVal dtDeb As Date, _
                                                                         ByVal dtFin As Date, _
                                                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        Return LoadCotisationsPayeBordereauPeriodeQuery(campagne, orga, espece, dtDeb, dtFin, handler)

    End Function

    ''' <summary>
    ''' Prépare la requête dans un objet <see cref="System.Data.SqlClient.SqlCommand">SqlCommand</see>
    ''' retourne un <see cref="FactureCollection">FactureCollection</see> 
    ''' contenant les données issues de l'exécution de la requête.
    ''' </summary>
    Private Overloads Shared Function LoadCotisationsPayeBordereauPeriodeQuery(ByVal campagne As Annee, _
                                                                               ByVal orga As Organisme, _
                                                                               ByVal espece As RefFacturationDivers, _
                                                                               ByVal dtDeb As Date, _
                                                                               ByVal dtFin As Date, _
                                                                               ByVal handler As EventHandler(Of DataProcessingEventArgs)) As FactureCollection

        If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")
        If espece Is Nothing Then Throw New ArgumentNullException("espece")
        ' A Date cannot be null; comparing with Nothing tests for the default Date value, so an
        ' unset start date is rejected under this exception type.
        If dtDeb = Nothing Then Throw New ArgumentNullException("dtDeb")
        ' Same default-Date test for the end of the period.
        If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")

        ' Création du worker
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance

        Dim myColl As FactureCollection = NewInstance()

        ' Connecte les événements
        ConnectDataProcessingEvents(myColl, worker, handler)

        Dim campagneSQL As String, _
            especeSQL As String
        ' The special "all years" value becomes the "%" wildcard; any other year is sent in
        ' two-digit notation.
        If campagne = Annee.SpecialAllAnnee Then
            campagneSQL = "%"
        Else
            campagneSQL = campagne.Notation2Chiffres
        End If
        ' The reference value "ALL" becomes the "%" wildcard; any other value is sent as is.
        If espece.ValRef = "ALL" Then
            especeSQL = "%"
        Else
            especeSQL = espece.ValRef
        End If

        Dim dTable As System.Data.DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_BordereauAnneeEspecePeriode", _
                                                                  New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                                                  New SqlParameter("@Campagne", campagneSQL), _
                                                                  New SqlParameter("@Espece", especeSQL), _
                                                                  New SqlParameter("@DtDebut", dtDeb.Date), _
                                                                  New SqlParameter("@DtFin", dtFin.Date))
        If dTable Is Nothing Then
            myColl = Nothing
        Else
            myColl.Fill(True, False, dTable)
        End If

        ' Deconnecte les événements
        DisconnectDataProcessingEvents(myColl, worker, handler)

        Return myColl

    End Function

#End Region

#End Region

#End Region

#Region "Méthodes de chargement des statistiques"

    ''' <summary>
    ''' _Loaded_Statistiques marks the dictionaries as current; _CalculStatistiquesEnCours is True
    ''' only while LoadRelatedStatistiques is rebuilding them.
    ''' </summary>
    Private _Loaded_Statistiques As Boolean, _
            _CalculStatistiquesEnCours As Boolean

    ''' <summary>
    ''' Recalcule les totaux, les sous-totaux et statistiques
    ''' </summary>
    Public Sub RefreshTotaux()

        ' A refresh requested during a rebuild is ignored rather than queued; the rebuild already
        ' in progress uses the items as they are now.
        If Not _CalculStatistiquesEnCours Then

            ' Clearing the flag is what forces LoadRelatedStatistiques to rebuild; without it the
            ' cached dictionaries would be returned unchanged.
            _Loaded_Statistiques = False

            LoadRelatedStatistiques()

        End If

    End Sub

    ''' <summary>
    ''' Builds the three dictionaries from Items. BilanCvo and RegroupementPossibles read
    ''' ActiveItems instead, so the two kinds of summary are not built from the same item set.
    ''' </summary>
    Private Sub LoadRelatedStatistiques()

        ' Re-entry guard: a PropertyChanging or PropertyChanged handler that reads
        ' ImputationsComptables, EtatCompte or Tarifications calls back into this method; while
        ' the flag is set it returns at once, so the handler gets the current field value instead
        ' of starting a nested rebuild.
        If Not _Loaded_Statistiques AndAlso Not _CalculStatistiquesEnCours Then

            ' Signale le calcul
            _CalculStatistiquesEnCours = True

            ' Verrouille les événements d'altération 
            ' de la collection pendant le bloc de calcul
            Dim lockId As Guid = LockListChangedEvent()

            ' Notifie du rafraichissement des données
            OnPropertyChanging("ImputationsComptables")
            ' All three Changing notifications are raised before any dictionary is replaced, so
            ' handlers still see the previous dictionaries here.
            OnPropertyChanging("EtatCompte")
            OnPropertyChanging("Tarifications")

            ' Bilan état de compte
            _EtatCompte = New EtatCompteEleveurDictionary(Me.Items)

            ' Ventilation comptable
            _ImputationsComptables = New BilanImputationComptaDictionary(Me.Items)

            ' Tarifications
            _Tarifications = New TarifArticleForStatsDictionary(Me.Items)

            ' Notifie la fin de traitement
            OnPropertyChanged("ImputationsComptables")
            ' Changed notifications come only after all three dictionaries are rebuilt, so a
            ' handler reading any one of them sees values consistent with the other two.
            OnPropertyChanged("EtatCompte")
            OnPropertyChanged("Tarifications")

            ' Déverrouille les événements
            UnlockListChangedEvent(lockId)

            ' Signale la fin du calcul
            _CalculStatistiquesEnCours = False

            ' Indique qu'un calcul a été effectué
            _Loaded_Statistiques = True

        End If

    End Sub

    Private _ImputationsComptables As BilanImputationComptaDictionary
    ''' <summary>
    ''' Ventilation comptable des montants de facture
    ''' </summary>
    Public ReadOnly Property ImputationsComptables() As BilanImputationComptaDictionary
        Get

            ' The first read computes all three dictionaries at once; later reads return the
            ' cached values until RefreshTotaux clears the loaded flag.
            LoadRelatedStatistiques()

            Return _ImputationsComptables

        End Get
    End Property

    Private _EtatCompte As EtatCompteEleveurDictionary
    ''' <summary>
    ''' Bilan de facture MAIS uniquement pour les factures d'éleveurs
    ''' </summary>
    Public ReadOnly Property EtatCompte() As EtatCompteEleveurDictionary
        Get

            ' Charge et retourne le résultat
            LoadRelatedStatistiques()
            ' Same lazy rule as ImputationsComptables: reading any one of the three properties
            ' rebuilds all three.
            Return _EtatCompte

        End Get
    End Property

    Private _Tarifications As TarifArticleForStatsDictionary
    ''' <summary>
    ''' Listes des tarifs utilisés pour la génération de la facturation.
    ''' </summary>
    Public ReadOnly Property Tarifications() As TarifArticleForStatsDictionary
        Get

            ' Charge et retourne le résultat
            LoadRelatedStatistiques()
            ' Same lazy rule as the other two dictionaries.
            Return _Tarifications

        End Get
    End Property

    ''' <summary>
    ''' Retourne le bilan de Cvo
    ''' </summary>
    Public ReadOnly Property BilanCvo() As ITotauxCvo
        Get

            ' Not cached: every read builds a new TotalCvo from ActiveItems, so repeated reads
            ' repeat the full pass and always reflect the current items.
            Dim totalGens As New TotalCvo

            For Each fact In ActiveItems

                totalGens.AddCvo(fact, True)

            Next

            Return totalGens

        End Get
    End Property

    ''' <summary>
    ''' Collection des catégories de regroupement possibles pour ces factures. 
    ''' </summary>
    Public ReadOnly Property RegroupementPossibles() As RefFacturationDiversCollection
        Get

            ' The result depends on three flags. A single Bellemex invoice stops the scan, so the
            ' CVO and cheptel flags may be incomplete, but they are then ignored. Example: no
            ' Bellemex invoice, one invoice with CVO and one with a cheptel number gives CHEP only.
            ' No CVO and no cheptel gives COMP only. An empty collection also gives COMP only.
            Dim withCVO As Boolean = False
            Dim withCheptel As Boolean = False
            Dim withBellemex As Boolean = False
            For Each fact In ActiveItems

                ' Exit For is safe only because withBellemex alone decides the result below; if the
                ' CVO or cheptel flags were ever used in the Bellemex branch, the early exit would
                ' leave them partial.
                If fact.EstBellemex Then
                    withBellemex = True
                    Exit For
                Else

                    If fact.HasCvo Then
                        withCVO = True
                    End If

                    ' Any non-empty cheptel number on an active invoice is enough to offer CHEP.
                    If Not String.IsNullOrEmpty(fact.NumeroCheptel) Then
                        withCheptel = True
                    End If

                End If

            Next

            Dim coll As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
            ' The keys "NORG", "COMP" and "CHEP" are looked up by the indexer, so they must exist
            ' in this dictionary.
            Dim dic As ModeRegroupementFacturesDictionary = ModeRegroupementFacturesDictionary.NewInstance

            ' Bellemex excludes COMP and CHEP: the result then holds NORG alone.
            If withBellemex Then
                coll.Add(dic("NORG"))       ' normal + cvo + chep
            Else
                ' COMP is offered only when no active invoice has CVO; one CVO invoice removes it.
                If Not withCVO Then
                    coll.Add(dic("COMP"))   ' complémentaires
                End If
                If withCheptel Then
                    coll.Add(dic("CHEP"))   ' cheptel
                End If
            End If

            Return coll

        End Get
    End Property

#End Region

End Class
End Namespace
