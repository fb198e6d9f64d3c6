' Loads collections of PeriodeConduiteCheptel entities from the Belterex database, either for one
' herd identifier or for one Detenteur. Every public Load overload ends in one of two private
' InternalLoad methods. Each creates a BelterexDataWorker and an empty collection, attaches the
' optional progress handler, and runs a stored procedure through GetDataTable. It then fills the
' collection from the returned rows and detaches the handler. The Cheptel overloads keep only the
' herd's NumeroCheptel, so they run the same query as the IdentifiantCheptel overloads. Both
' constructors are private, so instances come only from the NewInstance factories or from
' deserialization.
#Region " Imports "

Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

#End Region

Namespace Belterex
''' <summary>
''' Représente une collection d'objets du type 'PeriodeConduiteCheptel'.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeConduiteCheptelCollection
    Inherits BaseDataEntityCollection(Of PeriodeConduiteCheptel)

#Region " Constructeur "

    ''' <summary>
    ''' Private so that callers obtain instances through NewInstance or Load.
    ''' </summary>
    Private Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Deserialization constructor: all state is restored by the base collection, since this class
    ''' adds no fields.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                   context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    ''' <summary>
    ''' Only forwards to the base class, which serializes the whole collection.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Overloads Sub GetObjectData(ByVal info As SerializationInfo, _
                                                 ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

#End Region

#Region " Fonctions d'instanciation "

    Public Shared Overloads Function NewInstance() As PeriodeConduiteCheptelCollection

        Return (New PeriodeConduiteCheptelCollection)

    End Function

    ''' <summary>
    ''' Builds a collection from any sequence of entities by handing it to the base
    ''' InitializeCollection on a fresh empty instance.
    ''' </summary>
    Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of PeriodeConduiteCheptel)) As PeriodeConduiteCheptelCollection

        Dim retour As PeriodeConduiteCheptelCollection = PeriodeConduiteCheptelCollection.NewInstance

        retour.InitializeCollection(queryResult)

        Return (retour)

    End Function

#End Region

#Region " Méthodes relatives à la création/lecture des données en base "

    ''' <summary>
    ''' A Nothing herd is rejected before any database access; only its NumeroCheptel is passed on.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal chept As Cheptel) As PeriodeConduiteCheptelCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeConduiteCheptelCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Same as the overload above, but the handler is attached to the worker and the collection for
    ''' the duration of the load.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeConduiteCheptelCollection.InternalLoad(chept.NumeroCheptel, handler)
        End If

    End Function

    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As PeriodeConduiteCheptelCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeConduiteCheptelCollection.InternalLoad(numeroCheptel, Nothing)
        End If

    End Function

    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeConduiteCheptelCollection.InternalLoad(numeroCheptel, handler)
        End If

    End Function

    ''' <summary>
    ''' There is no null check here: InternalLoad does it, so a Nothing detenteur still raises
    ''' ArgumentNullException naming det.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal det As Detenteur) As PeriodeConduiteCheptelCollection

        Return PeriodeConduiteCheptelCollection.InternalLoad(det, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal det As Detenteur, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelCollection

        Return PeriodeConduiteCheptelCollection.InternalLoad(det, handler)

    End Function

    ''' <summary>
    ''' Query path shared by the herd overloads. The identifier is split into its country code and
    ''' its number, one for each of the procedure's two parameters.
    ''' </summary>
    Private Overloads Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelCollection

        Dim dac As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim retour As PeriodeConduiteCheptelCollection = PeriodeConduiteCheptelCollection.NewInstance
        Dim dTable As DataTable

        ' Attached before the query so that events raised while reading and filling can reach the
        ' handler; the Disconnect call below is the matching release.
        BaseDataEntityCollection(Of PeriodeConduiteCheptel).ConnectDataProcessingEvents(retour, dac, handler)

        dTable = dac.GetDataTable(handler, _
                                  CommandType.StoredProcedure, _
                                  "belterex.sp_getcol_CONDUITE_CHEPTEL_Cheptel", _
                                  New SqlParameter("@PaysCheptel", numeroCheptel.CodePays), _
                                  New SqlParameter("@NumCheptel", numeroCheptel.Numero))

        ' A Nothing table makes the method return Nothing rather than an empty collection, so
        ' callers have to handle both results.
        If (dTable Is Nothing) Then
            retour = Nothing
        Else
            ' Each row of dTable becomes one PeriodeConduiteCheptel in the collection.
            retour.Fill(True, _
                        dTable)
        End If

        ' Reached whether the table was Nothing or filled, so the handler does not stay attached
        ' to the worker.
        BaseDataEntityCollection(Of PeriodeConduiteCheptel).DisconnectDataProcessingEvents(retour, dac, handler)

        Return (retour)

    End Function

    ''' <summary>
    ''' Detenteur path: the same sequence as the herd path, but keyed by the detenteur's country and
    ''' number and using the detenteur procedure.
    ''' </summary>
    Private Overloads Shared Function InternalLoad(ByVal det As Detenteur, _
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelCollection

        If (det Is Nothing) Then
            Throw New ArgumentNullException("det")
        End If

        Dim dac As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim retour As PeriodeConduiteCheptelCollection = PeriodeConduiteCheptelCollection.NewInstance
        Dim dTable As DataTable

        BaseDataEntityCollection(Of PeriodeConduiteCheptel).ConnectDataProcessingEvents(retour, dac, handler)

        dTable = dac.GetDataTable(handler, _
                                  CommandType.StoredProcedure, _
                                  "belterex.sp_getcol_CONDUITE_CHEPTEL_Detenteur", _
                                  New SqlParameter("@PaysDetenteur", det.PaysDetenteur), _
                                  New SqlParameter("@NumDetenteur", det.NumeroDetenteur))

        If (dTable Is Nothing) Then
            retour = Nothing
        Else
            retour.Fill(True, _
                        dTable)
        End If

        BaseDataEntityCollection(Of PeriodeConduiteCheptel).DisconnectDataProcessingEvents(retour, dac, handler)

        Return (retour)

    End Function

#End Region

End Class
End Namespace
