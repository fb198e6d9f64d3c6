#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

#End Region

Namespace Objets

    ''' <summary>
    ''' Collection de demandes de facturation
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class DemandeFacturationCollection
        Inherits BaseUpdatableDataEntityCollection(Of DemandeFacturation)

#Region " Fields "

        ''' <summary>
        ''' Vaut True pour forcer le chargement des statistiques lors du remplissage de la collection, sinon False
        ''' </summary>
        Private _ForceLoadStatistiques As Boolean

        ''' <summary>
        ''' Vaut True pour forcer le chargement des factures lors du remplissage de la collection, sinon False
        ''' </summary>
        Private _ForceLoadFactures As Boolean

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        Private Sub New()

            ' Instances are built only through the shared NewInstance and Load methods.
            MyBase.New()

        End Sub

#End Region

#Region " Overridable Properties "

        ''' <summary>
        ''' Retourne le <see cref="DBWorker"/> utilisé par la collection pour alimenter la source de données
        ''' </summary>
        ''' <value></value>
        ''' <returns>Une instance de <see cref="DBWorker"/></returns>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Saves use the InterServices data worker, the same kind of worker LoadAnOrga
                ' reads with.
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Constructeur de désérialisation, non utilisé mais requis par l'interface <see cref="ISerializable"/>
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Le constructeur doit être <c>Private</c> pour les classes finales (sealed), ou <c>Protected</c> sinon</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Restores base state only. The two load flags are restored by
            ' InternalDeserializeOwnedData.
            MyBase.New(info, context)

        End Sub

        ''' <summary>
        ''' Génère les données de sérialisation de la collection
        ''' </summary>
        ''' <param name="info">Instance de travail de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.GetObjectData</c> en tout début si la collection hérite d'une autre collection</remarks>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Sérialise l'ensemble des membres propres à la collection afin de permettre de la cloner en mémoire via la sérialisation
        ''' </summary>
        ''' <param name="writer">Instance de travail de sérialisation</param>
        ''' <param name="context">Objet donnant des informations sur le contexte actuel de transfert</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.InternalSerializeOwnedData</c> en tout début si la collection hérite d'une autre collection</remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            ' The writer is checked before anything is written, so a failed call leaves no partial
            ' output.
            If (writer Is Nothing) Then _
                Throw New ArgumentNullException("writer")

            ' The write order must match the read order in InternalDeserializeOwnedData: base
            ' data, then the statistics flag, then the invoices flag. Swapping two writes would
            ' silently swap the two booleans on read.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.Write(Me._ForceLoadStatistiques)
            writer.Write(Me._ForceLoadFactures)

        End Sub

        ''' <summary>
        ''' Désérialise l'ensemble des membres propres à la collection afin de permettre de la cloner en mémoire via la sérialisation
        ''' </summary>
        ''' <param name="reader">Instance de lecture de la sérialisation</param>
        ''' <param name="context">Objet donnant des informations sur le contexte actuel de transfert</param>
        ''' <remarks>Ne pas oublier d'appeler la méthode <c>MyBase.InternalDeserializeOwnedData</c> en tout début si la collection hérite d'une autre collection</remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If (reader Is Nothing) Then _
                Throw New ArgumentNullException("reader")

            ' Reads mirror InternalSerializeOwnedData: base data first, then the statistics flag,
            ' then the invoices flag.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._ForceLoadStatistiques = .ReadBoolean()
                Me._ForceLoadFactures = .ReadBoolean()
            End With

        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Double l'ajout et la suppression de tous les éléments en utilisant une <see cref="DataTable"/> au lieu d'un <see cref="DataReader"/> comme source d'information
        ''' </summary>
        ''' <param name="bClearCollectionBefore">Vaut True pour vider la collection avant de la remplir, sinon False pour juste supprimer les éléments présents dans la collection et qui n'existe pas dans la source</param>
        ''' <param name="bAutoValidateOnElementLoading">Vaut True pour valider les éléments juste après l'ajout de la donnée, sinon False</param>
        ''' <param name="dTable">Instance de <see cref="DataTable"/> à utiliser pour remplir la collection</param>
        ''' <remarks>Le onzième enregistrement dans la <see cref="DataTable"/> doit avoir pour index 10. Si la table contient 4 enregistrement alors l'index max doit être 3</remarks>
        Public Overrides Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable)

            ' A plain Fill never loads invoices or statistics, whatever flags remain from an
            ' earlier call.
            Me._ForceLoadFactures = False
            Me._ForceLoadStatistiques = False
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)

        End Sub

        ''' <summary>
        ''' Double l'ajout et la suppression de tous les éléments en utilisant une <see cref="DataTable"/> au lieu d'un <see cref="DataReader"/> comme source d'information
        ''' </summary>
        ''' <param name="bClearCollectionBefore">Vaut True pour vider la collection avant de la remplir, sinon False pour juste supprimer les éléments présents dans la collection et qui n'existe pas dans la source</param>
        ''' <param name="bAutoValidateOnElementLoading">Vaut True pour valider les éléments juste après l'ajout de la donnée, sinon False</param>
        ''' <param name="dTable">Instance de <see cref="DataTable"/> à utiliser pour remplir la collection</param>
        ''' <param name="bForceLoadFactures">Vaut True pour forcer la chargement des factures de la demande, sinon False</param>
        ''' <param name="bForceLoadStatistiques">Vaut True pour forcer la chargement des statistiques de la demande, sinon False</param>
        ''' <remarks>Le onzième enregistrement dans la <see cref="DataTable"/> doit avoir pour index 10. Si la table contient 4 enregistrement alors l'index max doit être 3</remarks>
        Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable, ByVal bForceLoadFactures As Boolean, ByVal bForceLoadStatistiques As Boolean)

            ' CheckElementLoading reads these flags while MyBase.Fill runs, so they must be set
            ' before the call. MyBase.Fill calls the base implementation directly, not the
            ' override above, so they are not reset in between.
            Me._ForceLoadFactures = bForceLoadFactures
            Me._ForceLoadStatistiques = bForceLoadStatistiques
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
            ' The flags are cleared afterwards so a later fill through another path does not load
            ' invoices or statistics by surprise.
            Me._ForceLoadFactures = False
            Me._ForceLoadStatistiques = False

        End Sub

        ''' <summary>
        ''' Valide l'élément juste après l'ajout à la collection et charge la collection des factures
        ''' </summary>
        ''' <param name="element">Instance d'un objet <see cref="DemandeFacturation"/></param>
        ''' <returns>Un Boolean qui indique si l'élément passé est valide</returns>
        Protected Overrides Function CheckElementLoading(ByVal element As DemandeFacturation) As Boolean

            ' Called once for each element added during Fill.
            If (element Is Nothing) Then _
                Throw New ArgumentNullException("element")

            ' Invoices and statistics are loaded before base validation, so the base check sees
            ' the element already completed.
            If (Me._ForceLoadFactures) Then
                element.LoadFactures()
            End If
            If (Me._ForceLoadStatistiques) Then
                ' Passes False, as the collection-wide LoadStatitiques does.
                element.LoadStatitiques(False)
            End If
            Return MyBase.CheckElementLoading(element)

        End Function

        ''' <summary>
        ''' <para>Charger les factures de toutes les demandes de facturation de la collection</para>
        ''' </summary>
        Public Sub LoadFactures()

            ' Loads for every element present, whatever the flags were when the collection was
            ' filled.
            For Each demande As DemandeFacturation In Me.Items
                demande.LoadFactures()
            Next

        End Sub

        ''' <summary>
        ''' <para>Charger les statistiques de toutes les demandes de facturation de la collection</para>
        ''' </summary>
        Public Sub LoadStatitiques()

            For Each demande As DemandeFacturation In Me.Items
                demande.LoadStatitiques(False)
            Next

        End Sub

#End Region

#Region " Shared Methods "

        ''' <summary>
        ''' Retourne une instance de travail depuis la base de données
        ''' </summary>
        ''' <returns>Une nouvelle instance de la classe <see cref="DemandeFacturationCollection"/></returns>
        Public Shared Function NewInstance() As DemandeFacturationCollection

            Return New DemandeFacturationCollection()

        End Function

        ''' <summary>
        ''' Retourne une instance de travail depuis la base de données
        ''' </summary>
        ''' <param name="queryResult">L'interface de requêtage utilisée pour remplir la collection</param>
        ''' <returns>Une nouvelle instance de la classe <see cref="DemandeFacturationCollection"/></returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of DemandeFacturation)) As DemandeFacturationCollection

            ' The collection is filled from the given sequence with no database access.
            Dim element As DemandeFacturationCollection = DemandeFacturationCollection.NewInstance()
            element.InitializeCollection(queryResult)
            Return element

        End Function

        ''' <summary>
        ''' Charger une collection de demandes de facturation
        ''' </summary>
        ''' <param name="an">Instance d'une <see cref="Annee"/></param>
        ''' <param name="orga">Instance d'un <see cref="Organisme"/></param>
        ''' <param name="bForceLoadFactures">Vaut True pour forcer la chargement des factures de la demande, sinon False</param>
        ''' <param name="bForceLoadStatistiques">Vaut True pour forcer la chargement des statistiques de la demande, sinon False</param>
        ''' <returns>Une instance de la classe <see cref="DemandeFacturationCollection"/></returns>
        Public Shared Function Load(ByVal an As Annee, ByVal orga As Organisme, ByVal bForceLoadFactures As Boolean, ByVal bForceLoadStatistiques As Boolean) As DemandeFacturationCollection

            Return DemandeFacturationCollection.LoadAnOrga(an, orga, bForceLoadFactures, bForceLoadStatistiques, Nothing)

        End Function

        ''' <summary>
        ''' Charger une collection de demandes de facturation
        ''' </summary>
        ''' <param name="an">Instance d'une <see cref="Annee"/></param>
        ''' <param name="orga">Instance d'un <see cref="Organisme"/></param>
        ''' <param name="bForceLoadFactures">Vaut True pour forcer la chargement des factures de la demande, sinon False</param>
        ''' <param name="bForceLoadStatistiques">Vaut True pour forcer la chargement des statistiques de la demande, sinon False</param>
        ''' <param name="handler">Instance de <see cref="EventHandler(Of DataProcessingEventArgs)"/></param>
        ''' <returns>Une instance de la classe <see cref="DemandeFacturationCollection"/></returns>
        Public Shared Function Load(ByVal an As Annee, ByVal orga As Organisme, ByVal bForceLoadFactures As Boolean, ByVal bForceLoadStatistiques As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DemandeFacturationCollection

            Return DemandeFacturationCollection.LoadAnOrga(an, orga, bForceLoadFactures, bForceLoadStatistiques, handler)

        End Function

        ''' <summary>
        ''' Charger une collection de de demandes de facturation
        ''' </summary>
        ''' <param name="an">Instance d'une <see cref="Annee"/></param>
        ''' <param name="orga">Instance d'un <see cref="Organisme"/></param>
        ''' <param name="bForceLoadFactures">Vaut True pour forcer la chargement des factures de la demande, sinon False</param>
        ''' <param name="bForceLoadStatistiques">Vaut True pour forcer la chargement des statistiques de la demande, sinon False</param>
        ''' <param name="handler">Instance de <see cref="EventHandler(Of DataProcessingEventArgs)"/></param>
        ''' <returns>Une instance de la classe <see cref="DemandeFacturationCollection"/></returns>
        Private Shared Function LoadAnOrga(ByVal an As Annee, ByVal orga As Organisme, ByVal bForceLoadFactures As Boolean, ByVal bForceLoadStatistiques As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DemandeFacturationCollection

            ' Both arguments are required because IdOrganisme and Notation2Chiffres are read for
            ' the stored procedure parameters.
            If (an Is Nothing) Then _
                Throw New ArgumentNullException("an")
            If (orga Is Nothing) Then _
                Throw New ArgumentNullException("orga")

            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

            ' Declare the return variable of the function.
            Dim element As DemandeFacturationCollection = DemandeFacturationCollection.NewInstance()
            ' The handler is connected before the query so it receives the processing events of
            ' both the read and the fill.
            BaseDataEntityCollection(Of DemandeFacturation).ConnectDataProcessingEvents(element, worker, handler)
            ' The year is sent in its two-digit notation together with the organisation code.
            Dim dTable As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_DEMANDE_FACTURATION", New SqlParameter("@CdOrganisme", orga.IdOrganisme), New SqlParameter("@Annee", an.Notation2Chiffres))
            ' A missing table makes the method return Nothing rather than an empty collection, so
            ' callers must test the result.
            If (dTable Is Nothing) Then
                element = Nothing
            Else
                ' Clears the collection first and skips validation on load. The two flags decide
                ' whether each demand loads its invoices and statistics as it is added.
                element.Fill(True, False, dTable, bForceLoadFactures, bForceLoadStatistiques)
            End If
            ' This line also runs when element was set to Nothing above.
            BaseDataEntityCollection(Of DemandeFacturation).DisconnectDataProcessingEvents(element, worker, handler)
            Return element

        End Function

#End Region

    End Class

End Namespace
