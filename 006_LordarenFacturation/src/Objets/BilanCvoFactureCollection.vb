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
    ''' Collection d'objets de type <see cref="BilanCvoFacture"/>.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BilanCvoFactureCollection
        Inherits BaseUpdatableDataEntityCollection(Of BilanCvoFacture)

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
        ''' Retourne les informations CVO de toutes les factures associées aux bordereaux existants.
        ''' </summary>
        ''' <value>Objet <see cref="ITotauxCvo"/>.</value>
        ''' <remarks></remarks>
        Public ReadOnly Property BilanCvo() As ITotauxCvo
            Get
                ' The total is rebuilt on every read and covers active items only. An empty
                ' collection yields a fresh total to which nothing was added.
                Dim result As New TotalCvo
                For Each elem As BilanCvoFacture In ActiveItems
                    result.AddCvo(elem, True)
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoFactureCollection"/>.
        ''' </summary>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance() As BilanCvoFactureCollection
            Return New BilanCvoFactureCollection
        End Function

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoFactureCollection"/>.
        ''' </summary>
        ''' <param name="queryResult">Résultats d'une requête sur une base de données.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanCvoFacture)) As BilanCvoFactureCollection
            Dim result As BilanCvoFactureCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordAtm As BordereauAtm _
                    ) As BilanCvoFactureCollection
            ' Passing Nothing as the handler means no caller receives the data processing events.
            Return Load_Bord(bordAtm, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordAtm As BordereauAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoFactureCollection
            Return Load_Bord(bordAtm, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="exercice">Exercice des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal exercice As Annee, _
                ByVal orga As InterServices.Objets.Organisme _
                ) As BilanCvoFactureCollection
            ' All four public overloads funnel here. A filter or handler that is left out is
            ' passed on as Nothing.
            Return Load_BordDispoForReversementAtm(exercice, orga, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="exercice">Exercice des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal exercice As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoFactureCollection
            Return Load_BordDispoForReversementAtm(exercice, orga, Nothing, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="exercice">Exercice des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="filterDemFact">Filtre sur les demandes de facturation.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal exercice As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal filterDemFact As DemandeFacturation _
                ) As BilanCvoFactureCollection
            Return Load_BordDispoForReversementAtm(exercice, orga, filterDemFact, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="exercice">Exercice des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="filterDemFact">Filtre sur les demandes de facturation.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal exercice As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal filterDemFact As DemandeFacturation, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoFactureCollection
            Return Load_BordDispoForReversementAtm(exercice, orga, filterDemFact, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_Bord( _
                    ByVal bordAtm As BordereauAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoFactureCollection
            ' The check runs before the worker is created, so a missing slip fails without any
            ' database access.
            If bordAtm Is Nothing Then Throw New ArgumentNullException("bordAtm")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoFactureCollection = BilanCvoFactureCollection.NewInstance
            ' The handler is wired before the query and unwired only after the fill, so events
            ' raised while fetching and while filling both reach it.
            ConnectDataProcessingEvents(result, wkr, handler)
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_BordereauATM", _
                    New SqlParameter("@CdBordereauATM", bordAtm.IdBordereauAtm))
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
        ''' Retourne une collection d'objets de type <see cref="BilanCvoFacture"/> disponibles pour une remise ATM par un organisme.
        ''' </summary>
        ''' <param name="exercice">Exercice des produits réglementés.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="filterDemFact">Filtre sur les demandes de facturation.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoFactureCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_BordDispoForReversementAtm( _
                ByVal exercice As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal filterDemFact As DemandeFacturation, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoFactureCollection
            ' Both references are dereferenced for the parameters below, while filterDemFact is
            ' optional and may be Nothing.
            If (exercice Is Nothing) Then Throw New ArgumentNullException("exercice")
            If (orga Is Nothing) Then Throw New ArgumentNullException("orga")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoFactureCollection = BilanCvoFactureCollection.NewInstance
            ' When no billing request filter is given, -1 is sent. With a filter, its
            ' IdDemandeFacturation is sent instead, for example 42 for request 42.
            Dim cdDemFact As Integer = -1
            If filterDemFact IsNot Nothing Then
                cdDemFact = filterDemFact.IdDemandeFacturation
            End If
            ConnectDataProcessingEvents(result, wkr, handler)
            ' The fiscal year is sent as @Exercice in its Notation2Chiffres form, not as the Annee
            ' object.
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM", _
                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                    New SqlParameter("@Exercice", exercice.Notation2Chiffres), _
                    New SqlParameter("@FilterCdDemFact", cdDemFact))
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
