#Region " Imports "

Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports SqlParameter = Microsoft.Data.SqlClient.SqlParameter

#End Region

Namespace Objets

    ''' <summary>
    ''' Collection d'objets de type <see cref="BilanCvoBordereau"/>.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BilanCvoBordereauCollection
        Inherits BaseUpdatableDataEntityCollection(Of BilanCvoBordereau)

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
        ''' The override keeps SecurityCritical because the member it overrides is critical; under
        ''' the level 2 transparency rules a transparent override of a critical member fails when
        ''' the type loads.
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
                ' The total is rebuilt on every read and covers active items only, so it always
                ' follows the current contents. An empty collection yields a fresh total to which
                ' nothing was added.
                Dim result As New TotalCvo
                For Each elem As BilanCvoBordereau In ActiveItems
                    result.AddCvo(elem, True)
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoBordereauCollection"/>.
        ''' </summary>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance() As BilanCvoBordereauCollection
            Return New BilanCvoBordereauCollection
        End Function

        ''' <summary>
        ''' Retourne une nouvelle instance de collection d'objets de type <see cref="BilanCvoBordereauCollection"/>.
        ''' </summary>
        ''' <param name="queryResult">Résultats d'une requête sur une base de données.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BilanCvoBordereau)) As BilanCvoBordereauCollection
            ' The collection is created empty through NewInstance and then filled from the query
            ' result, so both overloads start from the same state.
            Dim result As BilanCvoBordereauCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordAtm As BordereauAtm _
                    ) As BilanCvoBordereauCollection
            ' Passing Nothing as the handler means no caller receives the data processing events.
            Return Load_Bord(bordAtm, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                    ByVal bordAtm As BordereauAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoBordereauCollection
            Return Load_Bord(bordAtm, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> disponibles pour une remise ATM par un organisme antérieurement à une date butoir.
        ''' </summary>
        ''' <param name="anneeCompta">Année comptable en cours.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="dtMaxBordereau">Date butoir d'édition des bordereaux.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal anneeCompta As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal dtMaxBordereau As Date _
                ) As BilanCvoBordereauCollection
            Return Load_BordDispoForReversementAtm(anneeCompta, orga, dtMaxBordereau, Nothing)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> disponibles pour une remise ATM par un organisme antérieurement à une date butoir.
        ''' </summary>
        ''' <param name="anneeCompta">Année comptable en cours.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="dtMaxBordereau">Date butoir d'édition des bordereaux.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function LoadDispoForReversementAtm( _
                ByVal anneeCompta As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal dtMaxBordereau As Date, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoBordereauCollection
            Return Load_BordDispoForReversementAtm(anneeCompta, orga, dtMaxBordereau, handler)
        End Function

        ''' <summary>
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> associés au bordereau ATM spécifié.
        ''' </summary>
        ''' <param name="bordAtm">Bordereau ATM demandé.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_Bord( _
                    ByVal bordAtm As BordereauAtm, _
                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                    ) As BilanCvoBordereauCollection
            ' The check runs before the worker is created, so a missing slip fails without any
            ' database access.
            If bordAtm Is Nothing Then Throw New ArgumentNullException("bordAtm")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoBordereauCollection = BilanCvoBordereauCollection.NewInstance
            ' The handler is wired to the collection and the worker before the query. It is
            ' unwired only after the fill, so events raised while fetching and while filling both
            ' reach it.
            ConnectDataProcessingEvents(result, wkr, handler)
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_BordereauATM", _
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
        ''' Retourne une collection d'objets de type <see cref="BilanCvoBordereau"/> disponibles pour une remise ATM par un organisme antérieurement à une date butoir.
        ''' </summary>
        ''' <param name="anneeCompta">Année comptable en cours.</param>
        ''' <param name="orga">Organisme concerné par la remise.</param>
        ''' <param name="dtMaxBordereau">Date butoir d'édition des bordereaux.</param>
        ''' <param name="handler">Gestionnaire permettant d'intercepter des événements.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauCollection"/>.</returns>
        ''' <remarks></remarks>
        Private Shared Function Load_BordDispoForReversementAtm( _
                ByVal anneeCompta As Annee, _
                ByVal orga As InterServices.Objets.Organisme, _
                ByVal dtMaxBordereau As Date, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                ) As BilanCvoBordereauCollection
            ' Both references are dereferenced for the parameters below, so they are checked
            ' before any worker or collection is created.
            If (anneeCompta Is Nothing) Then Throw New ArgumentNullException("anneeCompta")
            If (orga Is Nothing) Then Throw New ArgumentNullException("orga")
            ' Compared with a Date, Nothing means the default Date value, so a cutoff left unset
            ' is refused as if it were null.
            If (dtMaxBordereau = Nothing) Then Throw New ArgumentNullException("dtMaxBordereau")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim result As BilanCvoBordereauCollection = BilanCvoBordereauCollection.NewInstance
            ConnectDataProcessingEvents(result, wkr, handler)
            ' The year is sent to the procedure in its Notation2Chiffres form, not as the Annee
            ' object.
            Dim dt As DataTable = wkr.GetDataTable( _
                    handler, _
                    CommandType.StoredProcedure, _
                    "dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_DisponibleATM", _
                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                    New SqlParameter("@DtMaxBordereau", dtMaxBordereau), _
                    New SqlParameter("@AnneeCompta", anneeCompta.Notation2Chiffres))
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
