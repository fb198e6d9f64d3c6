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
''' Représente une collection d'objets du type 'PeriodeProduction'.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeProductionCollection
    Inherits BaseDataEntityCollection(Of PeriodeProduction)

#Region "Constructeurs"

    ''' <summary>
    ''' Private: callers go through NewInstance or Load.
    ''' </summary>
    Private Sub New()

        MyBase.New()

    End Sub

    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                   context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    <Security.SecurityCritical()> _
    Public Overrides Overloads Sub GetObjectData(ByVal info As SerializationInfo, _
                                                 ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

#End Region

#Region "Fonctions d'instanciation"

    Public Shared Overloads Function NewInstance() As PeriodeProductionCollection

        Return (New PeriodeProductionCollection)

    End Function

    ''' <summary>
    ''' Wraps results already in memory without querying the database.
    ''' </summary>
    Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of PeriodeProduction)) As PeriodeProductionCollection

        Dim retour As PeriodeProductionCollection = PeriodeProductionCollection.NewInstance

        retour.InitializeCollection(queryResult)

        Return (retour)

    End Function

#End Region

#Region "Méthodes relatives à la création/lecture des données en base"

    ''' <summary>
    ''' Charge l'ensemble des périodes de production d'un cheptel donné.
    ''' </summary>
    ''' <param name="chept">Le cheptel visé par la requête.</param>
    Public Overloads Shared Function Load(ByVal chept As Cheptel) As PeriodeProductionCollection

        ' The argument is checked before any database work starts.
        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeProductionCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Charge l'ensemble des périodes de production d'un cheptel donné.
    ''' </summary>
    ''' <param name="chept">Le cheptel visé par la requête.</param>
    ''' <param name="handler">Gestionnaire d'événements pour la méthode.</param>
    Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeProductionCollection

        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return PeriodeProductionCollection.InternalLoad(chept.NumeroCheptel, handler)
        End If

    End Function

    ''' <summary>
    ''' Charge l'ensemble des périodes de production d'un cheptel donné.
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro de cheptel (type 'IdentifiantCheptel') visé par la requête.</param>
    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As PeriodeProductionCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeProductionCollection.InternalLoad(numeroCheptel, Nothing)
        End If

    End Function

    ''' <summary>
    ''' Charge l'ensemble des périodes de production d'un cheptel donné.
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro de cheptel (type 'IdentifiantCheptel') visé par la requête.</param>
    ''' <param name="handler">Gestionnaire d'événements pour la méthode.</param>
    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeProductionCollection

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return PeriodeProductionCollection.InternalLoad(numeroCheptel, handler)
        End If

    End Function

    ''' <summary>
    ''' Charge l'ensemble des périodes de production d'un cheptel.
    ''' </summary>
    ''' <param name="numeroCheptel">Le numéro de cheptel (type 'IdentifiantCheptel') visé par la requête.</param>
    ''' <param name="handler">Gestionnaire d'événements pour la méthode.</param>
    Private Overloads Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As PeriodeProductionCollection

        ' A fresh worker is created per call, so its event hookup below concerns this load only.
        Dim dac As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim retour As PeriodeProductionCollection = PeriodeProductionCollection.NewInstance
        Dim dTable As DataTable

        ' Events are connected before the query so the handler sees the progress of this query.
        BaseDataEntityCollection(Of PeriodeProduction).ConnectDataProcessingEvents(retour, dac, handler)

        ' Periods are selected by country code and herd number.
        dTable = dac.GetDataTable(handler, _
                                  CommandType.StoredProcedure, _
                                  "belterex.sp_getcol_PRD", _
                                  New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                  New SqlParameter("@Cheptel", numeroCheptel.Numero))

        ' A Nothing table makes the method return Nothing rather than an empty collection, so
        ' callers must test for Nothing.
        If (dTable Is Nothing) Then
            retour = Nothing
        Else
            retour.Fill(True, _
                         dTable)
        End If

        ' Detaches the handler from the worker before returning.
        BaseDataEntityCollection(Of PeriodeProduction).DisconnectDataProcessingEvents(retour, dac, handler)

        Return (retour)

    End Function

#End Region

End Class
End Namespace
