' Loads a herd's activity periods. Four public Load overloads accept either a Cheptel or its
' identifier, with or without an event handler. Each one validates its argument and passes an
' identifier and handler to a single InternalLoad. InternalLoad creates a data worker and an empty
' collection, connects the handler, runs the stored procedure with the country code and number,
' fills the collection and disconnects. When the worker returns no DataTable, the result is
' Nothing rather than an empty collection, so callers must test for Nothing.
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
''' Activity periods of one herd, filled from the belterex.sp_get_CHEPAC stored procedure.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeActiviteCheptelCollection
    Inherits BaseDataEntityCollection(Of PeriodeActiviteCheptel)

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so callers outside the class obtain instances only through NewInstance or Load.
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

    Public Shared Function NewInstance() As PeriodeActiviteCheptelCollection
        Return New PeriodeActiviteCheptelCollection()
    End Function

    ''' <summary>
    ''' Wraps an existing sequence of periods, such as a query result, in a new collection via
    ''' InitializeCollection.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of PeriodeActiviteCheptel)) As PeriodeActiviteCheptelCollection

        Dim col As PeriodeActiviteCheptelCollection = NewInstance()

        col.InitializeCollection(queryResult)

        Return col

    End Function

#End Region

#Region " Méthodes chargement "

    ''' <summary>
    ''' Charge les périodes d'activité d'un cheptel
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <returns>Collection</returns>
    Public Shared Function Load(ByVal chept As Cheptel) As PeriodeActiviteCheptelCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        ' Only the herd is checked; if its NumeroCheptel were Nothing, InternalLoad would fail
        ' when reading CodePays.
        Return InternalLoad(chept.NumeroCheptel, Nothing)

    End Function

    ''' <summary>
    ''' Charge les périodes d'activité d'un cheptel
    ''' </summary>
    ''' <param name="chept">Cheptel concerné</param>
    ''' <param name="handler">Ecouteur d'éventements</param>
    ''' <returns>Collection</returns>
    Public Shared Function Load(ByVal chept As Cheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeActiviteCheptelCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        End If

        ' The handler is forwarded both to the event wiring and to the query call.
        Return InternalLoad(chept.NumeroCheptel, handler)

    End Function

    ''' <summary>
    ''' Charge les périodes d'activité d'un cheptel
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel</param>
    ''' <returns>Collection</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As PeriodeActiviteCheptelCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return InternalLoad(numeroCheptel, Nothing)

    End Function

    ''' <summary>
    ''' Charge les périodes d'activité d'un cheptel
    ''' </summary>
    ''' <param name="numeroCheptel">Identifiant du cheptel</param>
    ''' <param name="handler">Ecouteur d'éventements</param>
    ''' <returns>Collection</returns>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeActiviteCheptelCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return InternalLoad(numeroCheptel, handler)

    End Function

    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeActiviteCheptelCollection

        Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim coll As PeriodeActiviteCheptelCollection = PeriodeActiviteCheptelCollection.NewInstance

        ' Connected before the query so the handler can see events raised while the data is read
        ' and filled; the handler-less overloads pass Nothing here.
        BaseDataEntityCollection(Of PeriodeActiviteCheptel).ConnectDataProcessingEvents(coll, worker, handler)

        ' The procedure receives the identifier split into @COPACH (CodePays) and @NUCHEP
        ' (Numero).
        Dim dt As DataTable = _
        worker.GetDataTable(handler, _
                            System.Data.CommandType.StoredProcedure, _
                            "belterex.sp_get_CHEPAC", _
                            New SqlParameter("@COPACH", numeroCheptel.CodePays), _
                            New SqlParameter("@NUCHEP", numeroCheptel.Numero))

        ' A missing DataTable discards the new collection, so this method then returns Nothing.
        If (dt Is Nothing) Then
            coll = Nothing

        Else
            ' Each row of the table becomes one entry in the collection.
            coll.Fill(True, dt)
        End If

        ' Runs on both branches, so the handler is unhooked from the worker before the result is
        ' returned.
        BaseDataEntityCollection(Of PeriodeActiviteCheptel).DisconnectDataProcessingEvents(coll, worker, handler)

        Return coll

    End Function

#End Region

End Class
End Namespace
