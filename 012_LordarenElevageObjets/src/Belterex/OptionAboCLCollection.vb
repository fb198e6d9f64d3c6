Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Microsoft.Data.SqlClient
Imports System.Data

Namespace Belterex
''' <summary>
''' Subscription options of one herd. There are three load families: the current period, a single
''' search date, and a date range. Each family calls its own stored procedure through a matching
''' InternalLoad.
''' </summary>
<Serializable()> _
Public NotInheritable Class OptionAboCLCollection
    Inherits BaseDataEntityCollection(Of OptionAboCL)

#Region " Constructeurs "

    ''' <summary>
    ''' Private. Use NewInstance or Load so the collection is always built through these factories.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)

    End Sub

    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)

    End Sub

    Public Shared Function NewInstance() As OptionAboCLCollection
        Return New OptionAboCLCollection()
    End Function

    ''' <summary>
    ''' Wraps an existing sequence, such as a filtered subset of another collection, without
    ''' querying the database.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of OptionAboCL)) As OptionAboCLCollection

        Dim col As OptionAboCLCollection = NewInstance()

        col.InitializeCollection(queryResult)

        Return col

    End Function

#End Region

#Region " Méthodes chargement "

    ''' <summary>
    ''' Charge les options d'abonements CL de la période en cours d'un cheptel donné
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <returns>Nouvelle collection</returns>
    Public Shared Function Load(ByVal chept As Cheptel) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        ' The overloads without a date load the current period through
        ' belterex.sp_getcol_CL_OPTABO_Cheptel. The procedure decides which rows count as current.
        Return InternalLoad(chept.NumeroCheptel, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonements CL de la période en cours d'un cheptel donné
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Nouvelle collection</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        Return InternalLoad(chept.NumeroCheptel, handler)

    End Function

    ''' <summary>
    ''' Charge les options d'abonements CL de la période en cours d'un cheptel donné
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel</param>
    ''' <returns>Nouvelle collection</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return InternalLoad(numeroCheptel, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonements CL de la période en cours d'un cheptel donné
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Nouvelle collection</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return InternalLoad(numeroCheptel, handler)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="dtRech">Date de recherche</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal dtRech As Date) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        ' Date.MinValue means "no date" throughout these objects, so it cannot be used as a search
        ' date. It is rejected with ArgumentNullException because a Date cannot be Nothing.
        If (dtRech = Date.MinValue) Then
            Throw New ArgumentNullException("dtRech")
        End If

        Return InternalLoad(chept.NumeroCheptel, dtRech, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="dtRech">Date de recherche</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal dtRech As Date, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        If (dtRech = Date.MinValue) Then
            Throw New ArgumentNullException("dtRech")
        End If

        Return InternalLoad(chept.NumeroCheptel, dtRech, handler)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel concerné</param>
    ''' <param name="dtRech">Date de recherche</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal dtRech As Date) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If (dtRech = Date.MinValue) Then
            Throw New ArgumentNullException("dtRech")
        End If

        Return InternalLoad(numeroCheptel, dtRech, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel concerné</param>
    ''' <param name="dtRech">Date de recherche</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal dtRech As Date, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If (dtRech = Date.MinValue) Then
            Throw New ArgumentNullException("dtRech")
        End If

        Return InternalLoad(numeroCheptel, dtRech, handler)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="dtDebut">Date de debut de periode</param>
    ''' <param name="dtFin">Date de fin de periode</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal dtDebut As Date, _
                                ByVal dtFin As Date) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        ' Both bounds are required. Only Date.MinValue is rejected: the bounds are never compared
        ' with each other and are passed to the procedure in the order given.
        If (dtDebut = Date.MinValue) Then
            Throw New ArgumentNullException("dtDebut")
        End If

        If (dtFin = Date.MinValue) Then
            Throw New ArgumentNullException("dtFin")
        End If

        Return InternalLoad(chept.NumeroCheptel, dtDebut, dtFin, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="dtDebut">Date de debut de periode</param>
    ''' <param name="dtFin">Date de fin de periode</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal dtDebut As Date, _
                                ByVal dtFin As Date, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        If (dtDebut = Date.MinValue) Then
            Throw New ArgumentNullException("dtDebut")
        End If

        If (dtFin = Date.MinValue) Then
            Throw New ArgumentNullException("dtFin")
        End If

        Return InternalLoad(chept.NumeroCheptel, dtDebut, dtFin, handler)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel concerné</param>
    ''' <param name="dtDebut">Date de debut de periode</param>
    ''' <param name="dtFin">Date de fin de periode</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal dtDebut As Date, _
                                ByVal dtFin As Date) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If (dtDebut = Date.MinValue) Then
            Throw New ArgumentNullException("dtDebut")
        End If

        If (dtFin = Date.MinValue) Then
            Throw New ArgumentNullException("dtFin")
        End If

        Return InternalLoad(numeroCheptel, dtDebut, dtFin, Nothing)

    End Function

    ''' <summary>
    ''' Charge les options d'abonnements CL à une date donnée
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel concerné</param>
    ''' <param name="dtDebut">Date de debut de periode</param>
    ''' <param name="dtFin">Date de fin de periode</param>
    ''' <param name="handler">Ecouteur d'évènements</param>
    ''' <returns>Collection peuplée</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal dtDebut As Date, _
                                ByVal dtFin As Date, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If (dtDebut = Date.MinValue) Then
            Throw New ArgumentNullException("dtDebut")
        End If

        If (dtFin = Date.MinValue) Then
            Throw New ArgumentNullException("dtFin")
        End If

        Return InternalLoad(numeroCheptel, dtDebut, dtFin, handler)

    End Function

    ''' <summary>
    ''' The handler is connected before GetDataTable so that events raised during the query reach
    ''' it. It is disconnected once the collection is filled.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim coll As OptionAboCLCollection = OptionAboCLCollection.NewInstance

        BaseDataEntityCollection(Of OptionAboCL).ConnectDataProcessingEvents(coll, worker, handler)

        ' The parameter names must match the stored procedure's own names, because the values are
        ' passed by name.
        Dim dt As DataTable = _
        worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_CL_OPTABO_Cheptel", _
                            New SqlParameter("@COPACH", numeroCheptel.CodePays), _
                            New SqlParameter("@NUCHEP", numeroCheptel.Numero))

        ' When the worker returns no table, the result is Nothing, not an empty collection. A
        ' table with no rows still goes through Fill.
        If (dt Is Nothing) Then
            coll = Nothing

        Else
            coll.Fill(True, dt)
        End If

        BaseDataEntityCollection(Of OptionAboCL).DisconnectDataProcessingEvents(coll, worker, handler)

        Return coll

    End Function

    ''' <summary>
    ''' Loads the options for one search date. Which rows match that date is decided by
    ''' belterex.sp_getcol_CL_OPTABO_CheptelDtRech, not here.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                         ByVal dtRech As Date, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim coll As OptionAboCLCollection = OptionAboCLCollection.NewInstance

        BaseDataEntityCollection(Of OptionAboCL).ConnectDataProcessingEvents(coll, worker, handler)

        ' A Date value makes SqlParameter infer a DateTime type. Any time of day carried by dtRech
        ' is therefore sent as well, which can change which rows match.
        Dim dt As DataTable = _
        worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_CL_OPTABO_CheptelDtRech", _
                            New SqlParameter("@COPACH", numeroCheptel.CodePays), _
                            New SqlParameter("@NUCHEP", numeroCheptel.Numero), _
                            New SqlParameter("@DtRech", dtRech))

        ' When the worker returns no table, the result is Nothing, as in the other loads.
        If (dt Is Nothing) Then
            coll = Nothing

        Else
            coll.Fill(True, dt)
        End If

        BaseDataEntityCollection(Of OptionAboCL).DisconnectDataProcessingEvents(coll, worker, handler)

        Return coll

    End Function

    ''' <summary>
    ''' Loads the options over a date range. Whether the bounds are inclusive is decided by
    ''' belterex.sp_getcol_CL_OPTABO_CheptelPeriode.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                         ByVal dtDebut As Date, _
                                         ByVal dtFin As Date, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OptionAboCLCollection

        Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim coll As OptionAboCLCollection = OptionAboCLCollection.NewInstance

        BaseDataEntityCollection(Of OptionAboCL).ConnectDataProcessingEvents(coll, worker, handler)

        ' Both bounds are inferred as DateTime parameters, so any time of day on them is sent too.
        ' For example, a dtFin at 12:00 is not the same bound as that day at midnight.
        Dim dt As DataTable = _
        worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_CL_OPTABO_CheptelPeriode", _
                            New SqlParameter("@COPACH", numeroCheptel.CodePays), _
                            New SqlParameter("@NUCHEP", numeroCheptel.Numero), _
                            New SqlParameter("@DtDebut", dtDebut), _
                            New SqlParameter("@DtFin", dtFin))

        ' When the worker returns no table, the result is Nothing, not an empty collection.
        If (dt Is Nothing) Then
            coll = Nothing

        Else
            coll.Fill(True, dt)
        End If

        BaseDataEntityCollection(Of OptionAboCL).DisconnectDataProcessingEvents(coll, worker, handler)

        Return coll

    End Function

#End Region

End Class
End Namespace
