Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data

Namespace Belterex
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Collection d'entités MvtVosgienne
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Public NotInheritable Class MvtVosgienneCollection
    Inherits BaseDataEntityCollection(Of MvtVosgienne)

#Region "  Méthodes création de l'objet, publiques & privées  "
#Region "    Implémentation de baseDataEntity : constructeurs & désérialisation   "

    ''' <summary>
    ''' Constructeur par défaut - privé
    ''' </summary>
    ''' <remarks>L'objet est créé depuis une méthode Load ou Query, il doit s'y connecter</remarks>
    Private Sub New()
        ' Private, so instances come only from NewInstance or the shared Load methods. Those
        ' return either a filled collection or Nothing.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    ''' <param name="info">Infos de sérialisation</param>
    ''' <param name="context">Contexte de sérialisation</param>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Needed for ISerializable deserialization and delegates entirely to the base class. Any
        ' state added to this class must also be written in GetObjectData and read back here in
        ' the same form.
        MyBase.New(info, context)

    End Sub

    ''' <summary>
    ''' Implementation de l'interface Iserializable
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Adds nothing of its own, so it stays paired with the deserialization constructor above.
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

    '''---------------------------------------------------------------------------
    ''' <summary>
    ''' Public New
    ''' </summary>
    '''---------------------------------------------------------------------------
    Public Overloads Shared Function NewInstance() As MvtVosgienneCollection

        ' Returns an empty collection with no data-processing events connected.
        Return New MvtVosgienneCollection()

    End Function

    ''' <summary>
    ''' Public New, Query : bind depuis une query
    ''' </summary>
    ''' <param name="queryResult">Une IEnumerable(Of MvtVosgienne)</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of MvtVosgienne)) _
            As MvtVosgienneCollection

        Dim objNew As MvtVosgienneCollection = NewInstance()
        ' Items come from the enumerable rather than from the database.
        objNew.InitializeCollection(queryResult)
        Return objNew

    End Function

#Region "  Méthodes Load  "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un bovin
    ''' </summary>
    ''' <param name="bov">Le bovin cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromBovin(ByVal bov As BovinVosgienne) As MvtVosgienneCollection

        ' The null test comes first so a missing animal raises ArgumentNullException instead of
        ' failing on bov.Numero.
        If bov Is Nothing Then Throw New System.ArgumentNullException("bov")

        ' Overloads without a handler pass Nothing, because the handler is optional all the way
        ' down to the worker.
        Return InternalLoadFromBovin(bov.Numero, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un bovin
    ''' </summary>
    ''' <param name="bov">Le bovin cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromBovin(ByVal bov As BovinVosgienne, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If bov Is Nothing Then Throw New System.ArgumentNullException("bov")

        Return InternalLoadFromBovin(bov.Numero, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un numéro de bovin
    ''' </summary>
    ''' <param name="bovin">Le numéro du bovin</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromBovin(ByVal bovin As IdentifiantBovin) As MvtVosgienneCollection

        If bovin Is Nothing Then Throw New System.ArgumentNullException("bovin")

        Return InternalLoadFromBovin(bovin, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un numéro de bovin
    ''' </summary>
    ''' <param name="bovin">Le numéro du bovin</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromBovin(ByVal bovin As IdentifiantBovin, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If bovin Is Nothing Then Throw New System.ArgumentNullException("bovin")

        Return InternalLoadFromBovin(bovin, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel
    ''' </summary>
    ''' <param name="chept">Le cheptel cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal chept As Cheptel) As MvtVosgienneCollection

        If chept Is Nothing Then Throw New System.ArgumentNullException("chept")

        ' Only the herd's identifier is used, so loading by Cheptel and by IdentifiantCheptel give
        ' the same result.
        Return InternalLoadFromCheptel(chept.NumeroCheptel, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel
    ''' </summary>
    ''' <param name="chept">Le cheptel cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal chept As Cheptel, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If chept Is Nothing Then Throw New System.ArgumentNullException("chept")

        Return InternalLoadFromCheptel(chept.NumeroCheptel, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un numéro de cheptel
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro du cheptel cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel) As MvtVosgienneCollection

        If numeroCheptel Is Nothing Then Throw New System.ArgumentNullException("numeroCheptel")

        Return InternalLoadFromCheptel(numeroCheptel, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un numéro de cheptel
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro du cheptel cible</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If numeroCheptel Is Nothing Then Throw New System.ArgumentNullException("numeroCheptel")

        Return InternalLoadFromCheptel(numeroCheptel, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel à une date de recherche
    ''' </summary>
    ''' <param name="chept">Le cheptel cible</param>
    ''' <param name="dtRecherche">La date limite de recherche</param>
    ''' <returns> Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal chept As Cheptel, ByVal dtRecherche As Date) As MvtVosgienneCollection

        If chept Is Nothing Then Throw New System.ArgumentNullException("chept")

        ' Overloads taking a date go to the search-date loader, which uses a different stored
        ' procedure from the undated herd overloads.
        Return InternalLoadFromCheptel(chept.NumeroCheptel, dtRecherche, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel à une date de recherche
    ''' </summary>
    ''' <param name="chept">Le cheptel cible</param>
    ''' <param name="dtRecherche">La date limite de recherche</param>
    ''' <returns> Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal chept As Cheptel, ByVal dtRecherche As Date, _
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If chept Is Nothing Then Throw New System.ArgumentNullException("chept")

        Return InternalLoadFromCheptel(chept.NumeroCheptel, dtRecherche, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel à une date de recherche
    ''' </summary>
    ''' <param name="numeroCheptel"></param>
    ''' <param name="dtRecherche">La date limite de recherche</param>
    ''' <returns> Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtRecherche As Date) As MvtVosgienneCollection

        If numeroCheptel Is Nothing Then Throw New System.ArgumentNullException("numeroCheptel")

        Return InternalLoadFromCheptel(numeroCheptel, dtRecherche, Nothing)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode Shared Load depuis un cheptel à une date de recherche
    ''' </summary>
    ''' <param name="numeroCheptel"></param>
    ''' <param name="dtRecherche">La date limite de recherche</param>
    ''' <returns> Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function LoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel, _
        ByVal dtRecherche As Date, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        If numeroCheptel Is Nothing Then Throw New System.ArgumentNullException("numeroCheptel")

        Return InternalLoadFromCheptel(numeroCheptel, dtRecherche, handler)

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode privée implémentant la logique de chargement de mvts depuis un bovin
    ''' </summary>
    ''' <param name="bovin">Le numéro du bovin</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Private Overloads Shared Function InternalLoadFromBovin(ByVal bovin As IdentifiantBovin, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        Dim dWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim retour As MvtVosgienneCollection = MvtVosgienneCollection.NewInstance
        ' The handler is wired before the query runs so that processing events raised while the
        ' table is read reach the caller. The matching disconnect below runs after either branch
        ' of the null test.
        ConnectDataProcessingEvents(retour, dWkr, handler)

        ' Movements of one animal are keyed by country code plus national number, and both parts
        ' of the identifier are sent to the procedure.
        Dim dTable As DataTable = dWkr.GetDataTable(handler, _
        CommandType.StoredProcedure, _
        "belterex.sp_getcol_RVG_IPGMOU_bovin", _
        New SqlParameter("@CpBovin", bovin.CodePays), _
        New SqlParameter("@Bovin", bovin.NumeroNational))

        ' When the worker returns no table the result is Nothing, not an empty collection, so
        ' callers must test for Nothing as well as for a zero count. The two herd loaders below
        ' behave the same way.
        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If
        DisconnectDataProcessingEvents(retour, dWkr, handler)
        Return retour

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode privée implémentant la logique de chargement de mvts
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro du cheptel</param>
    ''' <returns>Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Private Overloads Shared Function InternalLoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        Dim dWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim retour As MvtVosgienneCollection = MvtVosgienneCollection.NewInstance
        ConnectDataProcessingEvents(retour, dWkr, handler)

        ' The herd's country code and number are sent. Apart from the procedure name this matches
        ' the dated herd loader below.
        Dim dTable As DataTable = dWkr.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "belterex.sp_getcol_RVG_IPGMOU_cheptel", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero))

        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If
        DisconnectDataProcessingEvents(retour, dWkr, handler)
        Return retour

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode privée implémentant la logique de chargement depuis un cheptel à une date de recherche
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro du cheptel cible</param>
    ''' <param name="dtRecherche">La date limite de recherche</param>
    ''' <returns> Une collection MvtVosgienneCollection</returns>
    ''' -----------------------------------------------------------------------------
    Private Overloads Shared Function InternalLoadFromCheptel(ByVal numeroCheptel As IdentifiantCheptel, _
        ByVal dtRecherche As Date, _
        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As MvtVosgienneCollection

        Dim dWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim retour As MvtVosgienneCollection = MvtVosgienneCollection.NewInstance
        ConnectDataProcessingEvents(retour, dWkr, handler)

        ' This variant calls its own stored procedure, which takes the search date as a third
        ' parameter. The date is sent as given.
        Dim dTable As DataTable = dWkr.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "belterex.sp_getcol_RVG_IPGMOU_dtrech", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero), _
            New SqlParameter("@DtRecherche", dtRecherche))

        If dTable Is Nothing Then
            retour = Nothing
        Else
            retour.Fill(True, dTable)
        End If
        DisconnectDataProcessingEvents(retour, dWkr, handler)
        Return retour

    End Function

#End Region

#End Region

End Class

End Namespace
