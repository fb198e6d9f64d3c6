Imports System.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Objets
    ''' <summary>
    ''' Collection Versions d'une liste compta
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class VersionListeComptaCollection
        Inherits BaseUpdatableDataEntityCollection(Of VersionListeCompta)

#Region "Gestion de la collection"

        ''' <summary>
        ''' Private so instances are only created through NewInstance and the Load overloads.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Obtient la connexion de l'utilisateur aux données interservices afin de mettre à jour
        ''' les informations en base de données. Aucune autre source n'est actualisée
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ' This code is used for deserialization.
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ' This code is used for serialization.
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Méthodes de classe pour créer et charger une collection"

        Public Shared Function NewInstance() As VersionListeComptaCollection
            Return New VersionListeComptaCollection
        End Function

        ''' <summary>
        ''' Wraps an existing query result in a new collection instead of reading the database.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of VersionListeCompta)) As VersionListeComptaCollection
            Dim col As VersionListeComptaCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        Public Shared Function Load(typeCotis As TypeCotisation) As VersionListeComptaCollection
            Return LoadTypeCot(typeCotis, Nothing)
        End Function

        Public Shared Function Load(typeCotis As TypeCotisation,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As VersionListeComptaCollection
            Return LoadTypeCot(typeCotis, handler)
        End Function

        ''' <summary>
        ''' Chargement des versions de listes existantes pour un type cotisation
        ''' </summary>
        ''' <param name="typeCotis">Type de cotisation</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function LoadTypeCot(typeCotis As TypeCotisation,
                                         handler As EventHandler(Of DataProcessingEventArgs)) As VersionListeComptaCollection
            ' Unlike TypeCotisationCoupDurVolailleDetailCollection.Load, a null type throws here
            ' instead of returning Nothing. Both public Load overloads pass through this check.
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            Dim worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim list As VersionListeComptaCollection = NewInstance()
            ' The event connection brackets the query: it is made before GetDataTable and undone
            ' after the fill.
            ConnectDataProcessingEvents(list, worker, handler)
            Dim dTable As DataTable = worker.GetDataTable(
                                handler,
                                CommandType.StoredProcedure,
                                "dbo.sp_getcol_FAC_VERSION_LISTE_COMPTA",
                                    New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typeCotis.IdTypeCotisation))

            'Copie des données de la datatable dans la collection
            If dTable Is Nothing Then
                ' Nothing is returned when the worker gives back no table, so callers must test
                ' the result before enumerating it.
                list = Nothing
            Else
                list.Fill(True, False, dTable)
            End If

            DisconnectDataProcessingEvents(list, worker, handler)
            Return list
        End Function

#End Region 'Méthodes de classe pour créer et charger une collection

    End Class 'VersionListeComptaCollection

    ''' <summary>
    ''' Evénement levé lors des modifications sur une cotisation
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()>
    Public NotInheritable Class TypeCotisationUpdatedEventArgs
        Inherits EventArgs

        Public ReadOnly Property CurrentTypeCotisation() As TypeCotisation
            Get
                Return _CurrentTypeCotisation
            End Get
        End Property
        Private _CurrentTypeCotisation As TypeCotisation

        Public ReadOnly Property Action() As GallaTor.Objets.Core.ActionRealiseSurObjet
            Get
                Return _Action
            End Get
        End Property
        Private _Action As GallaTor.Objets.Core.ActionRealiseSurObjet

        ''' <summary>
        ''' Both values are fixed here and have no setters, so a handler cannot change what later
        ''' handlers receive.
        ''' </summary>
        Public Sub New(current As TypeCotisation, action As GallaTor.Objets.Core.ActionRealiseSurObjet)
            _CurrentTypeCotisation = current
            _Action = action
        End Sub

    End Class

    ''' <summary>
    ''' Evénement levé lorsque un bordereau a pu être validé
    ''' La valeur contenue dans 'ModeValidation' dépend du paramétrage de la campagne
    ''' au moment de l'enregistrement. Elle est déterminée selon deux axes :
    ''' -> Le Paramétrage Global lié à l'automate Interservices
    ''' -> Le paramétrage personnalisé défini par la liaison entre la table VALEUR et la table TIERS
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()>
    Friend NotInheritable Class ValidatedForBordereauEventArgs
        Inherits EventArgs

#Region "Attributes"

        ''' <summary>
        ''' L'objet métier validée
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ModeValidation() As String
            Get
                Return _ModeValidation
            End Get
        End Property
        Private _ModeValidation As String

        Public ReadOnly Property Action() As ActionValidation
            Get
                Return _Action
            End Get
        End Property
        Private _Action As ActionValidation

#End Region 'Attributes

        ''' <summary>
        ''' Both values are stored exactly as given, including Nothing for the mode, and cannot
        ''' change afterwards.
        ''' </summary>
        Public Sub New(modeValidation As String, action As ActionValidation)
            _ModeValidation = modeValidation
            _Action = action
        End Sub
    End Class
End Namespace
