#Region "Imports"
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security
#End Region

Namespace Objets.ManifElevage

    ''' <summary>
    ''' Collection d'objets <see cref="Evenement">Evenement</see>
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EvenementCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of Evenement)

        ''' <summary>
        ''' Constructeur privé par défaut : on ne peut pas l'appeler.
        ''' On utilise une méthode Factory
        ''' </summary>
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Constructeur privé utilisé lors de la désérialisation.
        ''' </summary>
        ''' <param name="info">Information de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#Region "Serialisation"
        ''' <summary>
        ''' Sérialisation des données de la collection
        ''' </summary>
        ''' <param name="info">Serialization Info</param>
        ''' <param name="context">Streaming context</param>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub
#End Region

#Region "Shared Factories"

        ''' <summary>
        ''' Méthode Factory pour l'obtention d'instances de la classe
        ''' </summary>
        ''' <returns>une nouvelle collection d'entités</returns>
        Public Overloads Shared Function NewInstance() As EvenementCollection

            Return New EvenementCollection

        End Function
        ''' <summary>
        ''' Construit une nouvelle collection à partir des données existantes dans une Collection
        ''' Typiquement, objet provenant d'une requête Linq.
        ''' </summary>
        ''' <param name="queryResult">Collection alimentant la collection</param>
        ''' <returns>Une collection peuplée</returns>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Evenement)) As EvenementCollection
            ' Builds a collection from in-memory results, such as a Linq query, without touching
            ' the database.
            Dim myNewInstance As EvenementCollection = NewInstance()
            myNewInstance.InitializeCollection(queryResult)
            Return myNewInstance
        End Function

        ''' <summary>
        ''' Fabriquer une collection d'entités compte tenu d'une année
        ''' </summary>
        ''' <param name="an">Année des évènements à extraire</param>
        ''' <returns>Collection des évènements saisis pour une année</returns>
        Public Shared Function Load(ByVal an As Annee) As EvenementCollection

            Return InternalLoad(an, Nothing)

        End Function

        ''' <summary>
        ''' Fabriquer une collection d'entités compte tenu d'une année (avec gestion d'événements)
        ''' </summary>
        ''' <param name="an">Année des évènements à extraire</param>
        ''' <param name="handler">Gestionnaire d'évènements sur le chargement / mise à jour des données</param>
        ''' <returns>Collection des évènements saisis pour une année</returns>
        Public Shared Function Load(ByVal an As Annee, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                    ) As EvenementCollection

            Return InternalLoad(an, handler)

        End Function

        Private Shared Function InternalLoad(ByVal an As Annee, _
                                            ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As EvenementCollection

            If an Is Nothing Then
                Throw New ArgumentNullException("an")
            End If

            Dim enty As EdeDataWorker = EdeDataWorker.NewInstance
            Dim col As EvenementCollection = EvenementCollection.NewInstance
            ' The handler is connected before the query so it receives the loading events, and it
            ' is disconnected afterwards on both outcomes.
            ConnectDataProcessingEvents(col, enty, handler)
            ' The year is passed to the procedure as an.Notation2Chiffres.
            Dim dTable As DataTable = enty.GetDataTable(handler, _
                                                                                CommandType.StoredProcedure, _
                                                                                "ede.sp_getcol_MANELV_EVENTS_Annee", _
                                                                                New SqlParameter("@CdAnnee", an.Notation2Chiffres))
            ' A Nothing table makes the method return Nothing rather than an empty collection, so
            ' callers must distinguish the two.
            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(col, enty, handler)

            Return col

        End Function
#End Region

    End Class

End Namespace
