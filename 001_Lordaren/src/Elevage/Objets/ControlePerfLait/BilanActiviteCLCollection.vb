Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait
    ''' <summary>
    ''' Collection of activity reports. It can only be created through NewInstance or the Load
    ''' overloads. Every Load returns Nothing, not an empty collection, when the procedure gives
    ''' back no table.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BilanActiviteCLCollection
        Inherits BaseDataEntityCollection(Of BilanActiviteCL)

#Region " Constructeur(s) "

        ''' <summary>
        ''' Constructeur privé restreignant la création d'une instance
        ''' de cette classe aux seules méthodes internes.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la désérialisation.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Custom serialization "

        ''' <summary>
        ''' Set the SerializationInfo object with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The object to populate with serialization information.</param>
        ''' <param name="context">The destination context of the serialization. Can be null.</param>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData( _
            ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes de création d'instance "

        ''' <summary>
        ''' Crée une instance vide de cette classe.
        ''' </summary>
        Public Shared Function NewInstance() As BilanActiviteCLCollection
            Return New BilanActiviteCLCollection()
        End Function

        ''' <summary>
        ''' Crée une instance remplie par le résultat d'une requete.
        ''' </summary>
        ''' <param name="queryResult">Le résultat renvoyé par une requete.</param>
        Public Shared Function NewInstance( _
            ByVal queryResult As IEnumerable(Of BilanActiviteCL)) As BilanActiviteCLCollection

            Dim coll As BilanActiviteCLCollection = NewInstance()
            coll.InitializeCollection(queryResult)
            Return coll
        End Function

#End Region

#Region " Méthodes de chargement "

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité de l'année.
        ''' </summary>
        ''' <param name="an">L'année du bilan.</param>
        Public Shared Function Load(ByVal an As Annee) As BilanActiviteCLCollection
            ' Checked here because InternalLoad reads an.AnneeNumber.
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(an, Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité de l'année, avec utilisation d'un gestionnaire
        ''' d'événements branché sur l'accès aux données.
        ''' </summary>
        ''' <param name="an">L'année du bilan.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load( _
            ByVal an As Annee, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(an, handler)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité pour une période donnée.
        ''' </summary>
        ''' <param name="anneeMois">L'année et le mois.</param>
        Public Shared Function Load(ByVal anneeMois As String) As BilanActiviteCLCollection
            ' The period string goes to the procedure unchanged. This class does no check on its
            ' format.
            Return InternalLoad(anneeMois, Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité pour un période donnée, avec utilisation d'un gestionnaire d'événements branché sur l'accès 
        ''' aux données.
        ''' </summary>
        ''' <param name="anneeMois">L'année et le mois.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load( _
            ByVal anneeMois As String, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Return InternalLoad(anneeMois, handler)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see> 
        ''' d'activité réalisés par un contrôleur donné.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur) As BilanActiviteCLCollection
            ' Checked here because InternalLoad reads controleur.NumeroControleur.
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")

            Return InternalLoad(controleur, Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see> 
        ''' d'activité réalisés par un contrôleur donné, avec utilisation d'un gestionnaire d'événements
        ''' branché sur l'accès aux données.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load( _
            ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")

            Return InternalLoad(controleur, handler)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité d'un contrôleur pour une année donnée.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        ''' <param name="an">L'année des bilans.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
                                    ByVal an As Annee) As BilanActiviteCLCollection
            ' Both are checked because both are dereferenced when the parameters are built.
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(controleur, an, Nothing)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité d'un contrôleur pour une année donnée, avec utilisation d'un gestionnaire d'événements 
        ''' branché sur l'accès aux données.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        ''' <param name="an">L'année des bilans.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
                                    ByVal an As Annee, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Return InternalLoad(controleur, an, handler)
        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        '''  d'activité d'un contrôleur pour un mois donné.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        ''' <param name="anneeMois">L'année et le mois concernés.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
                                    ByVal anneeMois As String) As BilanActiviteCLCollection
            ' Only the controller is checked; the period is sent as given.
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")

            Return InternalLoad(controleur, anneeMois, Nothing)

        End Function

        ''' <summary>
        ''' Charge une instance de la collection contenant l'ensemble des <see cref="BilanActiviteCL">bilans</see>
        ''' d'activité d'un contrôleur pour un mois donné, avec utilisation d'un gestionnaire d'événements 
        ''' branché sur l'accès aux données.
        ''' </summary>
        ''' <param name="controleur">Le contrôleur concerné.</param>
        ''' <param name="anneeMois">L'année et le mois concernés.</param>
        ''' <param name="handler">Le gestionnaire d'événements.</param>
        Public Shared Function Load(ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
                                    ByVal anneeMois As String, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection
            If controleur Is Nothing Then Throw New ArgumentNullException("controleur")

            Return InternalLoad(controleur, anneeMois, handler)
        End Function

#End Region

#Region " Méthodes de chargement internes "

        ''' <summary>
        ''' Every InternalLoad follows the same sequence. It creates a new worker and an empty
        ''' collection, connects the events, makes one stored procedure call, fills the collection,
        ''' then disconnects the events.
        ''' </summary>
        Private Shared Function InternalLoad( _
            ByVal an As Annee, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As BilanActiviteCLCollection = NewInstance()
            ' Connected before the call so the handler receives the events raised while this query
            ' runs.
            ConnectDataProcessingEvents(col, worker, handler)

            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CL_BILAN_ACTIVITE_Annee", _
                New SqlParameter("@Annee", an.AnneeNumber))

            ' A Nothing table makes the result Nothing; otherwise the collection is filled from
            ' the table.
            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            ' Runs whether or not a table came back.
            DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

        Private Shared Function InternalLoad( _
            ByVal anneeMois As String, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As BilanActiviteCLCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            ' Filters by the period string alone, across all controllers.
            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CL_BILAN_ACTIVITE_AnneeMois", _
                New SqlParameter("@AnneeMois", anneeMois))

            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

        Private Shared Function InternalLoad( _
            ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As BilanActiviteCLCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            ' Filters by the Secteur's controller number, the same key BilanActiviteCL.ReadData
            ' uses.
            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CL_BILAN_ACTIVITE_Controleur", _
                New SqlParameter("@Controleur", controleur.NumeroControleur))

            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(col, worker, handler)
            Return col
        End Function

        Private Shared Function InternalLoad( _
            ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
            ByVal an As Annee, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As BilanActiviteCLCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            ' Controller number and year number together. The parameter names must match the ones
            ' the procedure declares.
            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnnee", _
                New SqlParameter("@Controleur", controleur.NumeroControleur), _
                New SqlParameter("@Annee", an.AnneeNumber))

            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(col, worker, handler)
            Return col

        End Function

        Private Shared Function InternalLoad( _
            ByVal controleur As Lordaren.Elevage.Objets.Belterex.Secteur, _
            ByVal anneeMois As String, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BilanActiviteCLCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As BilanActiviteCLCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            ' The same controller key, combined with the unchecked period string.
            Dim dTable As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnneeMois", _
                New SqlParameter("@Controleur", controleur.NumeroControleur), _
                New SqlParameter("@AnneeMois", anneeMois))

            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(col, worker, handler)
            Return col
        End Function

#End Region

    End Class
End Namespace
