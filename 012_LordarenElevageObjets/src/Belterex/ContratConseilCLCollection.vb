Imports System.Data
Imports System.Runtime.Serialization
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Namespace Belterex

    ''' <summary>
    ''' Collection de ContratConseilCL
    ''' </summary>
    <Serializable> _
    Public NotInheritable Class ContratConseilCLCollection
        Inherits BaseDataEntityCollection(Of ContratConseilCL)

        ''' <summary>
        ''' Private, so collections are created through NewInstance or the Load methods.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Serialisation specialisee des donnees "privees" de l'entite
        ''' </summary>
        ''' <param name="info">Objet serialize</param>
        ''' <param name="context">Contexte oe la serialisation</param>
        ''' <remarks>
        ''' L'attribut suivant est necessaire, n'en deplaise au compilateur
        ''' </remarks>
        <SecurityCritical> _
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region "Creators "

        ''' <summary>
        ''' Cree une nouvelle collection
        ''' </summary>
        Public Shared Function NewInstance() As ContratConseilCLCollection
            Return New ContratConseilCLCollection()
        End Function

        ''' <summary>
        ''' Cree une nouvelle collection
        ''' </summary>
        ''' <param name="queryResult">Collection de donnees à partir de laquelle</param>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of ContratConseilCL)) As ContratConseilCLCollection
            ' Wraps an existing result set, for example a LINQ filter over another collection,
            ' without querying the database.
            Dim o As ContratConseilCLCollection = NewInstance()
            o.InitializeCollection(queryResult)
            Return o
        End Function

#End Region

#Region "Loaders"

        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Cheptel parent</param>
        Public Shared Function Load(chept As Cheptel) As ContratConseilCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            ' Every Load overload checks its argument and then delegates to one of the two
            ' InternalLoad methods.
            Return InternalLoad(chept.NumeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Cheptel parent</param>
        Public Shared Function Load(chept As Cheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return InternalLoad(chept.NumeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel) As ContratConseilCLCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel (Pour rappel remontée horaire : on l'a sur 15 jours, puis tous les mois -Vérifs hors GCB-
        ''' </summary>
        ''' <param name="chept">Cheptel parent</param>
        ''' <param name="dtDebPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        ''' <param name="dtFinPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        Public Shared Function Load(chept As Cheptel, dtDebPeriode As Date, dtFinPeriode As Date) As ContratConseilCLCollection
            ' Both dates go to the stored procedure unchanged. No check is made here that
            ' dtDebPeriode is on or before dtFinPeriode.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return InternalLoad(chept.NumeroCheptel, dtDebPeriode, dtFinPeriode, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel (Pour rappel remontée horaire : on l'a sur 15 jours, puis tous les mois -Vérifs hors GCB-
        ''' </summary>
        ''' <param name="chept">Cheptel parent</param>
        ''' <param name="dtDebPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        ''' <param name="dtFinPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        Public Shared Function Load(chept As Cheptel, dtDebPeriode As Date, dtFinPeriode As Date, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return InternalLoad(chept.NumeroCheptel, dtDebPeriode, dtFinPeriode, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel (Pour rappel remontée horaire : on l'a sur 15 jours, puis tous les mois -Vérifs hors GCB-
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="dtDebPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        ''' <param name="dtFinPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, dtDebPeriode As Date, dtFinPeriode As Date) As ContratConseilCLCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, dtDebPeriode, dtFinPeriode, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel (Pour rappel remontée horaire : on l'a sur 15 jours, puis tous les mois -Vérifs hors GCB-
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="dtDebPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        ''' <param name="dtFinPeriode">Date comprise dans la période de l'enregistrement à ramener</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, dtDebPeriode As Date, dtFinPeriode As Date, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, dtDebPeriode, dtFinPeriode, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="handler">Handler de traitement des donnees</param>
        Private Shared Function InternalLoad(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            ' Repeated here so the private method stays valid even if a new public overload
            ' forgets the check.
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Dim belterexWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As ContratConseilCLCollection = NewInstance()
            ' Events are connected before the query, so the handler is notified while the table is
            ' read and the collection filled. They are disconnected once the fill is done.
            ConnectDataProcessingEvents(col, belterexWkr, handler)
            Dim dt As DataTable = belterexWkr.GetDataTable( _
                handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_HIS_ADHCL_Cheptel", _
                New SqlParameter("@Cheptel", numeroCheptel.Numero))
            ' When no table comes back, the method returns Nothing rather than an empty
            ' collection, so callers must test for Nothing. An empty table still gives an empty
            ' collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            ' Detaches the handler so it does not stay attached to the worker after this load.
            DisconnectDataProcessingEvents(col, belterexWkr, handler)
            Return col
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel et période
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="handler">Handler de traitement des donnees</param>
        Private Shared Function InternalLoad(numeroCheptel As IdentifiantCheptel, dtDebPeriode As Date, dtFinPeriode As Date, handler As EventHandler(Of DataProcessingEventArgs)) As ContratConseilCLCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            ' Same flow as the herd-only load. Only the procedure and the two period parameters
            ' differ.
            Dim belterexWkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As ContratConseilCLCollection = NewInstance()
            ConnectDataProcessingEvents(col, belterexWkr, handler)
            ' Which contracts count as falling within the period is decided by the stored
            ' procedure, not here.
            Dim dt As DataTable = belterexWkr.GetDataTable( _
                handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_HIS_ADHCL_CheptelPeriode", _
                New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                New SqlParameter("@DtDebPeriode", dtDebPeriode), _
                New SqlParameter("@DtFinPeriode", dtFinPeriode))
            ' As above, a missing table gives Nothing and an empty table gives an empty
            ' collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, belterexWkr, handler)
            Return col
        End Function

#End Region


    End Class
End Namespace
