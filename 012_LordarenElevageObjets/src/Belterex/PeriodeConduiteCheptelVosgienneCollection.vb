' Loads collections of PeriodeConduiteCheptelVosgienne entities from the Belterex database, by
' herd (a CheptelVosgienne or a bare IdentifiantCheptel) or by DetenteurVosgienne. Each public
' Load overload ends in one of two private InternalLoad methods. Both follow the same order:
' create a worker and an empty collection, connect the optional DataProcessingEventArgs handler,
' run a stored procedure, fill the collection from the resulting table, then disconnect the
' handler. A Nothing table makes the load return Nothing instead of a collection. Constructors are
' private, so instances come from NewInstance, Load or deserialization.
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
''' Représente une collection d'objets du type 'PeriodeConduiteCheptelVosgienne'.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeConduiteCheptelVosgienneCollection
    Inherits BaseDataEntityCollection(Of PeriodeConduiteCheptelVosgienne)

#Region " Constructeur "

    ''' <summary>
    ''' Kept private so that construction goes through the shared factories.
    ''' </summary>
    Private Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Deserialization constructor; the base collection restores its items.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                   context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    ''' <summary>
    ''' Delegates entirely to the base class because this collection declares no fields.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Overloads Sub GetObjectData(ByVal info As SerializationInfo, _
                                                 ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

#End Region

#Region " Fonctions d'instanciation "

    Public Shared Overloads Function NewInstance() As PeriodeConduiteCheptelVosgienneCollection

        Return (New PeriodeConduiteCheptelVosgienneCollection)

    End Function

    ''' <summary>
    ''' Wraps an arbitrary sequence of Vosgienne periods into a new collection through the base
    ''' InitializeCollection.
    ''' </summary>
    Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of PeriodeConduiteCheptelVosgienne)) As PeriodeConduiteCheptelVosgienneCollection

        Dim retour As PeriodeConduiteCheptelVosgienneCollection = PeriodeConduiteCheptelVosgienneCollection.NewInstance

        retour.InitializeCollection(queryResult)

        Return (retour)

    End Function

#End Region

#Region " Méthodes relatives à la création/lecture des données en base "

    ''' <summary>
    ''' Only the herd's NumeroCheptel reaches the query; a Nothing herd fails fast with
    ''' ArgumentNullException.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal chept As CheptelVosgienne) As PeriodeConduiteCheptelVosgienneCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Handler variant: the handler is attached only while this load runs.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal chept As CheptelVosgienne, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelVosgienneCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(chept.NumeroCheptel, handler)
        End If

    End Function

    ''' <summary>
    ''' The identifier itself must not be Nothing, because InternalLoad reads its CodePays and
    ''' Numero without checking.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As PeriodeConduiteCheptelVosgienneCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(numeroCheptel, Nothing)
        End If

    End Function

    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelVosgienneCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(numeroCheptel, handler)
        End If

    End Function

    ''' <summary>
    ''' No check at this level: the detenteur InternalLoad throws ArgumentNullException for a
    ''' Nothing argument.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal det As DetenteurVosgienne) As PeriodeConduiteCheptelVosgienneCollection

        Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(det, Nothing)

    End Function

    Public Overloads Shared Function Load(ByVal det As DetenteurVosgienne, _
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelVosgienneCollection

        Return PeriodeConduiteCheptelVosgienneCollection.InternalLoad(det, handler)

    End Function

    Private Overloads Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelVosgienneCollection

        Dim dac As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim retour As PeriodeConduiteCheptelVosgienneCollection = PeriodeConduiteCheptelVosgienneCollection.NewInstance
        Dim dTable As DataTable

        ' Connected before GetDataTable so that notifications from both the query and the Fill
        ' reach the caller's handler.
        BaseDataEntityCollection(Of PeriodeConduiteCheptelVosgienne).ConnectDataProcessingEvents(retour, dac, handler)

        dTable = dac.GetDataTable(handler, _
                                  CommandType.StoredProcedure, _
                                  "belterex.sp_getcol_V_RVG_ConduiteCheptel_Cheptel", _
                                  New SqlParameter("@PaysCheptel", numeroCheptel.CodePays), _
                                  New SqlParameter("@NumCheptel", numeroCheptel.Numero))

        ' Nothing is propagated to the caller when no table comes back; an empty table gives an
        ' empty collection instead.
        If (dTable Is Nothing) Then
            retour = Nothing
        Else
            ' Each row of dTable becomes one PeriodeConduiteCheptelVosgienne.
            retour.Fill(True, _
                        dTable)
        End If

        ' Executed on both branches, so the handler is released whether or not a table was read.
        BaseDataEntityCollection(Of PeriodeConduiteCheptelVosgienne).DisconnectDataProcessingEvents(retour, dac, handler)

        Return (retour)

    End Function

    ''' <summary>
    ''' Detenteur query for the Vosgienne variant, keyed by the detenteur's PaysDetenteur and
    ''' NumeroDetenteur.
    ''' </summary>
    Private Overloads Shared Function InternalLoad(ByVal det As DetenteurVosgienne, _
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeConduiteCheptelVosgienneCollection

        ' The guard sits here rather than in the public overloads, so both detenteur entry points
        ' share it.
        If (det Is Nothing) Then
            Throw New ArgumentNullException("det")
        End If

        Dim dac As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim retour As PeriodeConduiteCheptelVosgienneCollection = PeriodeConduiteCheptelVosgienneCollection.NewInstance
        Dim dTable As DataTable

        BaseDataEntityCollection(Of PeriodeConduiteCheptelVosgienne).ConnectDataProcessingEvents(retour, dac, handler)

        dTable = dac.GetDataTable(handler, _
                                  CommandType.StoredProcedure, _
                                  "belterex.sp_getcol_V_RVG_ConduiteCheptel_Detenteur", _
                                  New SqlParameter("@PaysDetenteur", det.PaysDetenteur), _
                                  New SqlParameter("@NumDetenteur", det.NumeroDetenteur))

        ' Same rule as the herd path: a missing table yields Nothing, not an empty collection.
        If (dTable Is Nothing) Then
            retour = Nothing
        Else
            retour.Fill(True, _
                        dTable)
        End If

        ' Releases the handler connected above once the load is finished.
        BaseDataEntityCollection(Of PeriodeConduiteCheptelVosgienne).DisconnectDataProcessingEvents(retour, dac, handler)

        Return (retour)

    End Function

#End Region

End Class
End Namespace
