' Holds a serializable, updatable collection of Commande objects and the shared factories that
' fill it from stored procedures. Each public Load or LoadEncoursForLotCde overload checks its key
' argument, or leaves that check to the loader, and forwards to one private loader per query. Each
' loader creates a data worker and an empty collection, attaches the optional progress handler to
' both, runs one stored procedure, fills the collection from the returned table and then detaches
' the handler. A private flag, also carried through the custom serializer, tells the per-element
' check during Fill whether to load each order's related data. The four-argument Fill raises that
' flag only for the duration of the base fill. Read-only properties report whether any selected
' order allows a given action.
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports System.Linq

Namespace Objets

    ''' <summary>
    ''' Sealed, with both constructors private, so instances come only from NewInstance, the Load
    ''' and LoadEncoursForLotCde factories, or the runtime deserializer.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CommandeCollection
        Inherits BaseUpdatableDataEntityCollection(Of Commande)

#Region " Aucune instanciation depuis l'exterieur "
        ''' <summary>
        ''' Kept private so outside code cannot bypass the factories; NewInstance is the only caller
        ''' here.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
#End Region

#Region " Serialization "
        ''' <summary>
        ''' Deserialization constructor of the ISerializable pattern. It only hands the
        ''' SerializationInfo to the base class, so any state this class adds must be restored
        ''' either by the base or through the SerializationReader path below.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' The LinkDemand limits direct callers to code holding the serialization formatter
        ''' permission. The override writes nothing beyond what the base writes.
        ''' </summary>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, _
                                                Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " SerializationWriter / SerializationReader "
        ''' <summary>
        ''' Writes the base-owned data first and the force-load flag last.
        ''' InternalDeserializeOwnedData must read in exactly this order, so any new field has to be
        ''' appended at the same position in both methods.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The flag is written as it stands at that moment. Outside a four-argument Fill it is
            ' normally False, since both Fill methods leave it False.
            writer.Write(_ForceLoadRelatedElements)
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: the base data, then a single Boolean.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Restores the flag. It keeps the restored value until one of the Fill methods
                ' assigns it again.
                _ForceLoadRelatedElements = .ReadBoolean
            End With
        End Sub
#End Region

#Region " Accès aux données "
        ' Worker données
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Worker the base class uses for updates. It comes from the same
                ' InterServicesDataWorker.NewInstance factory the private loaders use for reads.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Override of the plain three-argument Fill. It clears the flag first, so a caller that
        ''' did not ask for related data never triggers LoadAllRelated in CheckElementLoading, even
        ''' if the flag was left True by deserialization.
        ''' </summary>
        Public Overrides Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable)
            ' -> On assure qu'on va evenutellemenet jouer sur la valeur de _ForceLoadRelatedElements
            _ForceLoadRelatedElements = False

            ' -> Traitement standard
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
        End Sub

        ''' <summary>
        ''' Fill variant that can request related elements: raise the flag, run the base fill, lower
        ''' the flag. It calls MyBase.Fill, not the override above, because that override would
        ''' reset the flag to False before any element was checked.
        ''' </summary>
        Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, _
                        ByVal bAutoValidateOnElementLoading As Boolean, _
                        ByVal dTable As DataTable, _
                        ByVal bForceLoadRelatedElements As Boolean)
            Me._ForceLoadRelatedElements = bForceLoadRelatedElements

            ' -> Traitement standard
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)

            ' Lowering the flag afterwards keeps later calls to CheckElementLoading from loading
            ' related data that was not requested.
            Me._ForceLoadRelatedElements = False
        End Sub

        ''' <summary>
        ''' Instance-level switch read by CheckElementLoading. The four-argument Fill and
        ''' deserialization set it, and both Fill methods clear it.
        ''' </summary>
        Private _ForceLoadRelatedElements As Boolean
        ''' <summary>
        ''' Per-element hook. It rejects Nothing, loads all related data of the order when the flag
        ''' is set, and then returns the base decision. Because the load comes before the base
        ''' check, related data is loaded even for an element the base check might turn down.
        ''' </summary>
        Protected Overrides Function CheckElementLoading(ByVal element As Commande) As Boolean
            If element Is Nothing Then Throw New ArgumentNullException("element")

            ' -> Chargement de tous les elements lies
            If _ForceLoadRelatedElements Then element.LoadAllRelated()

            ' -> Traitement standard
            Return MyBase.CheckElementLoading(element)
        End Function
#End Region

#Region "Fonctions"
        ''' <summary>
        ''' True when at least one selected order has CanEditRecu. An empty selection gives False
        ''' because Any finds nothing. For example, three selected orders of which one allows it
        ''' give True.
        ''' </summary>
        Public ReadOnly Property SelectedItemsCanEditRecu() As Boolean
            Get
                Return (From cde In Me.SelectedItems _
                        Where cde.CanEditRecu).Any _
                           OrElse False
            End Get
        End Property

        ''' <summary>
        ''' Same test on CanEditBonCommandeFabricant: one qualifying selected order is enough to
        ''' return True.
        ''' </summary>
        Public ReadOnly Property SelectedItemsCanEditBonCommandeFabricant() As Boolean
            Get
                Return (From cde In Me.SelectedItems _
                        Where cde.CanEditBonCommandeFabricant).Any _
                           OrElse False
            End Get
        End Property


        ''' <summary>
        ''' True as soon as one selected order is not CommandeValidee. Two validated orders plus one
        ''' unvalidated order give True; a selection of only validated orders gives False. It does
        ''' not require every selected order to qualify.
        ''' </summary>
        Public ReadOnly Property SelectedItemsCanBeDeleted() As Boolean
            Get
                Return (From cde In Me.SelectedItems _
                        Where Not cde.CommandeValidee).Any _
                           OrElse False
            End Get
        End Property

#End Region

#Region "Chargement forcé des éléments liés"
        ''' <summary>
        ''' Calls LoadAllRelated once for each order already in Items. It is the after-the-fact
        ''' counterpart of filling with bForceLoadRelatedElements set, and suits a collection that
        ''' was loaded without it.
        ''' </summary>
        Public Sub ForceLoadItemsRelatedElements()
            For Each cde In Me.Items
                cde.LoadAllRelated()
            Next
        End Sub
#End Region

#Region " Creation / Load / Fill / Update "
        ''' <summary>
        ''' Gives an empty collection without any database call.
        ''' </summary>
        Public Shared Function NewInstance() As CommandeCollection
            Return New CommandeCollection
        End Function

        ''' <summary>
        ''' Builds a fresh instance and passes the given sequence of orders to the base
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Commande)) As CommandeCollection
            Dim colCde = NewInstance()
            colCde.InitializeCollection(queryResult)
            Return colCde
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Tiers.
        ''' </summary>
        ''' <param name="ti"></param>
        ''' <param name="bForceLoadRelatedElements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal ti As Tiers, _
                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' The Tiers is checked here because its NumeroTiers is read right away. A Tiers whose
            ' NumeroTiers is Nothing is caught later, in LoadTiers.
            If ti Is Nothing Then Throw New ArgumentNullException("ti")

            ' Passing Nothing as the handler means no progress subscriber is attached.
            Return LoadTiers(ti.NumeroTiers, _
                             bForceLoadRelatedElements, _
                             Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Tiers.
        ''' </summary>
        ''' <param name="ti"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal ti As Tiers, _
                                    ByVal bForceLoadRelatedElements As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Same validation as the overload without a handler. The handler goes on to LoadTiers,
            ' which subscribes it only while the query runs.
            If ti Is Nothing Then Throw New ArgumentNullException("ti")

            Return LoadTiers(ti.NumeroTiers, _
                             bForceLoadRelatedElements, _
                             handler)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante
        ''' sont charges depuis le Tiers.
        ''' </summary>
        ''' <param name="numeroTiers"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal numeroTiers As IdentifiantTiers, _
                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' No check here: LoadTiers rejects a Nothing identifier.
            Return LoadTiers(numeroTiers, _
                             bForceLoadRelatedElements, _
                             Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante
        ''' sont charges depuis le Tiers.
        ''' </summary>
        ''' <param name="numeroTiers"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal numeroTiers As IdentifiantTiers, _
                                    ByVal bForceLoadRelatedElements As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Same path as the overload above, with data processing events routed to the handler.
            Return LoadTiers(numeroTiers, _
                             bForceLoadRelatedElements, _
                             handler)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis l'annee, le type de facture et l'organisme.
        ''' </summary>
        ''' <param name="an"></param>
        ''' <param name="typeCommande"></param>
        ''' <param name="orga"></param>
        ''' <param name="bForceLoadRelatedElements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal an As Annee, _
                                    ByVal typeCommande As String, _
                                    ByVal orga As Organisme, _
                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' LoadAnneeTypeOrga checks the year and the Organisme for Nothing. typeCommande is
            ' passed through without a check.
            Return LoadAnneeTypeOrga(an, _
                                    typeCommande, _
                                    orga, _
                                    bForceLoadRelatedElements, _
                                    Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis l'annee, le type de facture et l'organisme.
        ''' </summary>
        ''' <param name="an"></param>
        ''' <param name="typeCommande"></param>
        ''' <param name="orga"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal an As Annee, _
                                    ByVal typeCommande As String, _
                                    ByVal orga As Organisme, _
                                    ByVal bForceLoadRelatedElements As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Handler variant of the year, type and organisme query.
            Return LoadAnneeTypeOrga(an, _
                                    typeCommande, _
                                    orga, _
                                    bForceLoadRelatedElements, _
                                    handler)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Lot de commandes.
        ''' </summary>
        ''' <param name="lot"></param>
        ''' <param name="bForceLoadRelatedElements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal lot As LotCde, _
                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' LoadLotCde rejects a Nothing lot before reading its IdLotCommande.
            Return LoadLotCde(lot, _
                               bForceLoadRelatedElements, _
                               Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Lot de commandes.
        ''' </summary>
        ''' <param name="lot"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal lot As LotCde, _
                                    ByVal bForceLoadRelatedElements As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Handler variant of the order batch query.
            Return LoadLotCde(lot, _
                               bForceLoadRelatedElements, _
                               handler)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Lot de paiements.
        ''' </summary>
        ''' <param name="lot"></param>
        ''' <param name="bForceLoadRelatedElements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal lot As LotPaiements, _
                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' LoadLotPaie rejects a Nothing lot and reads its IdLotPaiements.
            Return LoadLotPaie(lot, _
                               bForceLoadRelatedElements, _
                               Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' charges depuis le Lot de paiements.
        ''' </summary>
        ''' <param name="lot"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal lot As LotPaiements, _
                                    ByVal bForceLoadRelatedElements As Boolean, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Handler variant of the payment batch query.
            Return LoadLotPaie(lot, _
                               bForceLoadRelatedElements, _
                               handler)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' les commandes en cours a placer dans un Lot de commandes.
        ''' </summary>
        ''' <param name="orga"></param>
        ''' <param name="an"></param>
        ''' <param name="cat"></param>
        ''' <param name="avecFacture"></param>
        ''' <param name="avecRecu"></param>
        ''' <param name="avecPrelevement"></param>
        ''' <param name="avecGratuit"></param>
        ''' <param name="avecBellemex"></param>
        ''' <param name="bForceLoadRelatedElements"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadEncoursForLotCde(ByVal orga As Organisme, _
                                                    ByVal an As Annee, _
                                                    ByVal cat As CategoriePrestation, _
                                                    ByVal avecFacture As Boolean, _
                                                    ByVal avecRecu As Boolean, _
                                                    ByVal avecPrelevement As Boolean, _
                                                    ByVal avecGratuit As Boolean, _
                                                    ByVal avecBellemex As Boolean, _
                                                    ByVal dept As Departement, _
                                                    ByVal bForceLoadRelatedElements As Boolean) As CommandeCollection
            ' All filter arguments go unchanged to LoadEncoursForLotCde_Query, which validates
            ' them and turns dept into the text sent to the stored procedure.
            Return LoadEncoursForLotCde_Query(orga, an, cat, avecFacture, avecRecu, avecPrelevement, avecGratuit, avecBellemex, dept, bForceLoadRelatedElements, Nothing)
        End Function

        ''' <summary>
        ''' Creation d'une collection d'objet initialisee. Les objets de la collection resultante sont 
        ''' les commandes en cours a placer dans un Lot de commandes.
        ''' </summary>
        ''' <param name="orga"></param>
        ''' <param name="an"></param>
        ''' <param name="cat"></param>
        ''' <param name="avecFacture"></param>
        ''' <param name="avecRecu"></param>
        ''' <param name="avecPrelevement"></param>
        ''' <param name="avecGratuit"></param>
        ''' <param name="avecBellemex"></param>
        ''' <param name="handler"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadEncoursForLotCde(ByVal orga As Organisme, _
                                                    ByVal an As Annee, _
                                                    ByVal cat As CategoriePrestation, _
                                                    ByVal avecFacture As Boolean, _
                                                    ByVal avecRecu As Boolean, _
                                                    ByVal avecPrelevement As Boolean, _
                                                    ByVal avecGratuit As Boolean, _
                                                    ByVal avecBellemex As Boolean, _
                                                    ByVal dept As Departement, _
                                                    ByVal bForceLoadRelatedElements As Boolean, _
                                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Same query; the handler receives data processing events while the query runs.
            Return LoadEncoursForLotCde_Query(orga, an, cat, avecFacture, avecRecu, avecPrelevement, avecGratuit, avecBellemex, dept, bForceLoadRelatedElements, handler)
        End Function

        ' Impl
        Private Shared Function LoadTiers(ByVal numeroTiers As IdentifiantTiers, _
                                          ByVal bForceLoadRelatedElements As Boolean, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Every private loader follows this shape: validate, create a worker and an empty
            ' collection, subscribe events, run one stored procedure, fill or return Nothing, then
            ' unsubscribe. Callers must be ready for Nothing when the worker returns no table,
            ' which differs from an empty result.
            If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")

            ' -> On recupere les donnees
            Dim cdeWork = InterServicesDataWorker.NewInstance
            ' The collection is created before the query so that it can be subscribed to the
            ' events together with the worker.
            Dim colCde = CommandeCollection.NewInstance

            Dim dTable As System.Data.DataTable

            ' - Abonnements aux events
            BaseDataEntityCollection(Of Commande).ConnectDataProcessingEvents(colCde, cdeWork, handler)

            ' - Traitement
            Dim params As SqlParameter() = {New SqlParameter("@TypeTiers", numeroTiers.TypeTiers), _
                                            New SqlParameter("@NumeroTiers", numeroTiers.Numero)}
            ' The identifier is split into its TypeTiers and Numero parts and sent as two stored
            ' procedure parameters.
            dTable = cdeWork.GetDataTable(handler, CommandType.StoredProcedure, _
                                          "dbo.sp_getcol_FAC_CDE_COMMANDE_Tiers", _
                                          params)

            ' A Nothing table makes the method return Nothing rather than an empty collection.
            If dTable Is Nothing Then
                colCde = Nothing
            Else
                ' Clears the collection first, skips automatic validation on load, and passes the
                ' caller's force-load choice. The four-argument overload keeps the flag raised
                ' only during this fill.
                colCde.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' - Desabonnement aux events
            BaseDataEntityCollection(Of Commande).DisconnectDataProcessingEvents(colCde, cdeWork, handler)

            ' -> On retourne la collection creee
            Return colCde
        End Function

        ''' <summary>
        ''' Same loader pattern, keyed by year, order type and organisme.
        ''' </summary>
        Private Shared Function LoadAnneeTypeOrga(ByVal an As Annee,
                                                  ByVal typeCommande As String,
                                                  ByVal orga As Organisme,
                                                  ByVal bForceLoadRelatedElements As Boolean,
                                                  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            If an Is Nothing Then Throw New ArgumentNullException("an")
            ' Both checks come before anything is created, so a Nothing argument fails without
            ' touching the database.
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            ' -> On recupere les donnees
            Dim cdeWork = InterServicesDataWorker.NewInstance
            Dim colCde = CommandeCollection.NewInstance

            Dim dTable As System.Data.DataTable

            ' - Abonnements aux events
            BaseDataEntityCollection(Of Commande).ConnectDataProcessingEvents(colCde, cdeWork, handler)

            ' - Traitement
            Dim params As SqlParameter() = {New SqlParameter("@CdAnnee", an.Notation2Chiffres),
                                            New SqlParameter("@CdOrganisme", orga.IdOrganisme),
                                            New SqlParameter("@TypeFacture", typeCommande)}
            ' The year is sent in its two-digit notation as @CdAnnee, and typeCommande is sent as
            ' @TypeFacture.
            dTable = cdeWork.GetDataTable(handler, CommandType.StoredProcedure,
                                          "dbo.sp_getcol_FAC_CDE_COMMANDE_AnneeTypeOrganisme",
                                          params)

            ' As in LoadTiers, no table means Nothing is returned.
            If dTable Is Nothing Then
                colCde = Nothing
            Else
                ' Any related-data loading requested by the caller happens inside this call, once
                ' for each element the base Fill checks.
                colCde.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' - Desabonnement aux events
            BaseDataEntityCollection(Of Commande).DisconnectDataProcessingEvents(colCde, cdeWork, handler)

            ' -> On retourne la collection creee
            Return colCde
        End Function

        ''' <summary>
        ''' Loads the orders of one order batch, keyed by the batch's IdLotCommande.
        ''' </summary>
        Private Shared Function LoadLotCde(ByVal lot As LotCde, _
                                           ByVal bForceLoadRelatedElements As Boolean, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Checked before IdLotCommande is read for the single parameter below.
            If lot Is Nothing Then Throw New ArgumentNullException("lot")

            ' -> On recupere les donnees
            Dim cdeWork = InterServicesDataWorker.NewInstance
            Dim colCde = CommandeCollection.NewInstance

            Dim dTable As System.Data.DataTable

            ' - Abonnements aux events
            BaseDataEntityCollection(Of Commande).ConnectDataProcessingEvents(colCde, cdeWork, handler)

            ' - Traitement
            dTable = cdeWork.GetDataTable(handler, CommandType.StoredProcedure, _
                                          "dbo.sp_getcol_FAC_CDE_COMMANDE_Lot", _
                                          New SqlParameter("@CdLotCommandes", lot.IdLotCommande))

            If dTable Is Nothing Then
                colCde = Nothing
            Else
                ' Replaces any content with the rows of the batch, honouring the force-load
                ' choice.
                colCde.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' - Desabonnement aux events
            BaseDataEntityCollection(Of Commande).DisconnectDataProcessingEvents(colCde, cdeWork, handler)

            ' -> On retourne la collection creee
            Return colCde
        End Function

        ''' <summary>
        ''' Loads the orders linked to one payment batch, keyed by IdLotPaiements.
        ''' </summary>
        Private Shared Function LoadLotPaie(ByVal lot As LotPaiements, _
                                           ByVal bForceLoadRelatedElements As Boolean, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            ' Checked before IdLotPaiements is read for the single parameter below.
            If lot Is Nothing Then Throw New ArgumentNullException("lot")

            ' -> On recupere les donnees
            Dim cdeWork = InterServicesDataWorker.NewInstance
            Dim colCde = CommandeCollection.NewInstance

            Dim dTable As System.Data.DataTable

            ' - Abonnements aux events
            BaseDataEntityCollection(Of Commande).ConnectDataProcessingEvents(colCde, cdeWork, handler)

            ' - Traitement
            dTable = cdeWork.GetDataTable(handler, CommandType.StoredProcedure, _
                                          "dbo.sp_getcol_FAC_CDE_COMMANDE_LotPaiements", _
                                          New SqlParameter("@CdLotPaiements", lot.IdLotPaiements))

            If dTable Is Nothing Then
                colCde = Nothing
            Else
                ' Same fill settings as the other loaders: clear first, no auto-validation, and
                ' the caller's force-load choice.
                colCde.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' - Desabonnement aux events
            BaseDataEntityCollection(Of Commande).DisconnectDataProcessingEvents(colCde, cdeWork, handler)

            ' -> On retourne la collection creee
            Return colCde
        End Function

        ''' <summary>
        ''' Loads orders for placement in an order batch. The filters are category, organisme, year,
        ''' five Boolean inclusion switches and a department selector, sent as nine stored procedure
        ''' parameters.
        ''' </summary>
        Private Shared Function LoadEncoursForLotCde_Query(ByVal orga As Organisme, _
                                                           ByVal an As Annee, _
                                                           ByVal cat As CategoriePrestation, _
                                                           ByVal avecFacture As Boolean, _
                                                           ByVal avecRecu As Boolean, _
                                                           ByVal avecPrelevement As Boolean, _
                                                           ByVal avecGratuit As Boolean, _
                                                           ByVal avecBellemex As Boolean, _
                                                           ByVal dept As Departement, _
                                                           ByVal bForceLoadRelatedElements As Boolean, _
                                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CommandeCollection
            If an Is Nothing Then Throw New ArgumentNullException("an")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            ' dept is not checked, because every value falls into one of the three branches below.
            If cat Is Nothing Then Throw New ArgumentNullException("cat")

            ' Turns dept into the text sent as @Departement: Bas gives "67%", Haut gives "68%",
            ' and any other value gives "%". How that text is matched is decided by the stored
            ' procedure.
            Dim deptFonc As String
            If dept = Departement.Bas Then
                deptFonc = "67%"
            ElseIf dept = Departement.Haut Then
                deptFonc = "68%"
            Else
                deptFonc = "%"
            End If

            ' -> On recupere les donnees
            Dim cdeWork = InterServicesDataWorker.NewInstance
            ' As in the other loaders, the collection exists before the query so that the handler
            ' can be attached to it.
            Dim colCde = CommandeCollection.NewInstance

            Dim dTable As System.Data.DataTable

            ' - Abonnements aux events
            BaseDataEntityCollection(Of Commande).ConnectDataProcessingEvents(colCde, cdeWork, handler)

            ' - Traitement
            dTable = cdeWork.GetDataTable(handler, CommandType.StoredProcedure, _
                                          "dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde", _
                                          New SqlParameter("@CdCategorie", cat.IdCategorie), _
                                          New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                          New SqlParameter("@CdAnnee", an.Notation2Chiffres), _
                                          New SqlParameter("@AvecFacture", avecFacture), _
                                          New SqlParameter("@AvecRecu", avecRecu), _
                                          New SqlParameter("@AvecPrelevement", avecPrelevement), _
                                          New SqlParameter("@AvecGratuit", avecGratuit), _
                                          New SqlParameter("@AvecBellemex", avecBellemex), _
                                          New SqlParameter("@Departement", deptFonc))

            ' No table gives Nothing here too, whatever filters were requested.
            If dTable Is Nothing Then
                colCde = Nothing
            Else
                ' If related data was requested, it is loaded during this fill, so the cost grows
                ' with the number of rows returned.
                colCde.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' - Desabonnement aux events
            BaseDataEntityCollection(Of Commande).DisconnectDataProcessingEvents(colCde, cdeWork, handler)

            ' -> On retourne la collection creee
            Return colCde
        End Function
#End Region


    End Class

End Namespace
