#Region " Imports "

Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports SqlParameter = Microsoft.Data.SqlClient.SqlParameter

#End Region

Namespace Objets

    ''' <summary>
    ''' Collection d'objets de type <see cref="BilanCvoCotisation"/>.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BilanCvoCotisationCollection
        Inherits BaseUpdatableDataEntityCollection(Of BilanCvoCotisation)

#Region " Objets passifs "

        ''' <summary>
        ''' The constructor is private, so instances come only from NewInstance or from the Load
        ''' functions.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Objets persistants "

        ''' <summary>
        ''' Retourne l'objet <see cref="DbWorker"/> utilisé lors des opérations de mise à jour des données.
        ''' </summary>
        ''' <value>Objet <see cref="DbWorker"/>.</value>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' A new worker is returned on every access; no worker is kept between update
                ' operations.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

#End Region

#Region " Objets sérialisés "

        ''' <summary>
        ''' Deserialization constructor, reached only by reflection from the formatter; removing it
        ''' makes a serialized collection unreadable.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' The override keeps SecurityCritical because the member it overrides is critical; a
        ''' transparent override of a critical member fails when the type loads.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

        ''' <summary>
        ''' Retourne les informations CVO de toutes les cotisations associées aux bordereaux de transfert de dettes existants.
        ''' </summary>
        ''' <value>Objet <see cref="ITotauxCvo"/>.</value>
        ''' <remarks></remarks>
        Public ReadOnly Property BilanCvo() As ITotauxCvo
            Get
                ' The total is rebuilt on every read and covers active items only. An empty
                ' collection yields a fresh total to which nothing was added.
                Dim result As New TotalCvo
                For Each elem As BilanCvoCotisation In ActiveItems
                    result.AddCvo(elem, True)
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoCotisationCollection"/>.
        ''' </summary>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance() As BilanCvoCotisationCollection
            Return New BilanCvoCotisationCollection
        End Function

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoCotisationCollection"/>.
        ''' </summary>
        ''' <param name="queryResult">Résultats d'une requête sur une base de données.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanCvoCotisation)) As BilanCvoCotisationCollection
            Dim result As BilanCvoCotisationCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordTransDetteAtm">Bordereau ATM demandé.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordTransDetteAtm As BordereauTransDetteAtm _
                    ) As BilanCvoCotisationCollection
            ' Passing Nothing as the handler means no caller receives the data processing events.
            Return Load_Bord(bordTransDetteAtm, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordTransDetteAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordTransDetteAtm As BordereauTransDetteAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoCotisationCollection
            Return Load_Bord(bordTransDetteAtm, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="campagne">Campagne des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal campagne As Annee, _
                ByVal orga As InterServices.Objets.Organisme _
                ) As BilanCvoCotisationCollection
            Return Load_BordDispoForReversementAtm(campagne, orga, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="campagne">Campagne des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal campagne As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoCotisationCollection
            Return Load_BordDispoForReversementAtm(campagne, orga, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour un transfert de dette CVO.
        ''' </summary>
        ''' <param name="typCotis">Type de cotisation à transférer à l'ATM.</param>
        ''' <param name="hasTitre">Indique si les complément de cotisation sont associés à des produits réglementés.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadForTransfertDetteCvo( _
            ByVal typCotis As TypeCotisation, _
            ByVal hasTitre As TriState _
            ) As BilanCvoCotisationCollection
            ' Passing Nothing as the handler means no caller receives the data processing events.
            Return InternalLoadForTransfertDetteCvo(typCotis, hasTitre, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour un transfert de dette CVO.
        ''' </summary>
        ''' <param name="typCotis">Type de cotisation à transférer à l'ATM.</param>
        ''' <param name="hasTitre">Indique si les complément de cotisation sont associés à des produits réglementés.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadForTransfertDetteCvo( _
            ByVal typCotis As TypeCotisation, _
            ByVal hasTitre As TriState, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs) _
            ) As BilanCvoCotisationCollection
            Return InternalLoadForTransfertDetteCvo(typCotis, hasTitre, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordTransDetteAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_Bord( _
                    ByVal bordTransDetteAtm As BordereauTransDetteAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoCotisationCollection
            ' The check runs before the worker is created, so a missing slip fails without any
            ' database access.
            If bordTransDetteAtm Is Nothing Then Throw New ArgumentNullException("bordTransDetteAtm")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoCotisationCollection = BilanCvoCotisationCollection.NewInstance
            ' The handler is wired before the query and unwired only after the fill, so events
            ' raised while fetching and while filling both reach it.
            ConnectDataProcessingEvents(result, wkr, handler)
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Cotisation_BordereauTransfertDetteATM", _
                    New SqlParameter("@CdTransfertDetteAtm", bordTransDetteAtm.IdBordereauTransDetteAtm))
            ' When the worker returns no table the caller gets Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If (dt Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(result, wkr, handler)
            Return result
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="campagne">Campagne des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_BordDispoForReversementAtm( _
                ByVal campagne As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoCotisationCollection
            ' Both references are dereferenced for the parameters below, so they are checked
            ' before any worker or collection is created.
            If (campagne Is Nothing) Then Throw New ArgumentNullException("campagne")
            If (orga Is Nothing) Then Throw New ArgumentNullException("orga")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoCotisationCollection = BilanCvoCotisationCollection.NewInstance
            ConnectDataProcessingEvents(result, wkr, handler)
            ' The campaign is sent as @AnneeTitre in its Notation2Chiffres form, not as the Annee
            ' object.
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM", _
                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                    New SqlParameter("@AnneeTitre", campagne.Notation2Chiffres))
            If (dt Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(result, wkr, handler)
            Return result
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoCotisation"/> disponibles pour un transfert de dette CVO.
        ''' </summary>
        ''' <param name="typCotis">Type de cotisation à transférer à l'ATM.</param>
        ''' <param name="hasTitre">Indique si les complément de cotisation sont associés à des produits réglementés.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisationCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function InternalLoadForTransfertDetteCvo( _
            ByVal typCotis As TypeCotisation, _
            ByVal hasTitre As TriState, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs) _
            ) As BilanCvoCotisationCollection
            ' A null type throws, but a type whose id is zero or negative returns Nothing without
            ' a database call. Callers must handle both outcomes.
            If (typCotis Is Nothing) Then Throw New ArgumentNullException("typCotis")
            If typCotis.IdTypeCotisation <= 0 Then Return Nothing

            Dim testTitre As Boolean
            Dim estTitre As Boolean
            ' TriState.None turns the title test off, and both flags are then sent as False. Any
            ' other value sets TestTitre to True, and CBool of that value decides EstTitre.
            If hasTitre = TriState.None Then
                testTitre = False
                estTitre = False
            Else
                testTitre = True
                estTitre = CBool(hasTitre)
            End If
            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoCotisationCollection = BilanCvoCotisationCollection.NewInstance
            ' The handler is wired before the query and unwired only after the fill, so events
            ' raised while fetching and while filling both reach it.
            ConnectDataProcessingEvents(result, wkr, handler)
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_ComplementCotisation_EncoursForTransfertDetteATM", _
                    New SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation), _
                    New SqlParameter("@TestTitre", testTitre), _
                    New SqlParameter("@EstTitre", estTitre))
            ' When the worker returns no table the caller gets Nothing rather than an empty
            ' collection.
            If (dt Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(result, wkr, handler)
            Return result
        End Function

    End Class

End Namespace
