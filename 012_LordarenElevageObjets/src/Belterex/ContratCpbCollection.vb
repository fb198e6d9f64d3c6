Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Namespace Belterex

    ''' <summary>
    ''' Collection de contrats CPB
    ''' </summary>
    <Serializable> Public NotInheritable Class ContratCpbCollection
        Inherits BaseDataEntityCollection(Of ContratCpb)

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur de desérialisation
        ''' </summary>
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
        Public Shared Function NewInstance() As ContratCpbCollection
            Return New ContratCpbCollection()
        End Function

        ''' <summary>
        ''' Cree une nouvelle collection
        ''' </summary>
        ''' <param name="queryResult">Collection de donnees à partir de laquelle</param>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of ContratCpb)) As ContratCpbCollection
            Dim o As ContratCpbCollection = NewInstance()
            o.InitializeCollection(queryResult)
            Return o
        End Function
#End Region

#Region "Loaders"
        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Objet cheptel</param>
        Public Shared Function Load(chept As Cheptel) As ContratCpbCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            ' False loads every contract of the herd; LoadActif passes True.
            Return LoadCheptel(chept.NumeroCheptel, False, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Objet cheptel</param>
        ''' <param name="handler">Handler de traitement specifique</param>
        Public Shared Function Load(chept As Cheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratCpbCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadCheptel(chept.NumeroCheptel, False, handler)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Objet cheptel</param>
        Public Shared Function LoadActif(chept As Cheptel) As ContratCpbCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            ' Which contracts count as active is decided by the stored procedure through
            ' @OnlyActif.
            Return LoadCheptel(chept.NumeroCheptel, True, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Cheptel
        ''' </summary>
        ''' <param name="chept">Objet cheptel</param>
        ''' <param name="handler">Handler de traitement specifique</param>
        Public Shared Function LoadActif(chept As Cheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratCpbCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadCheptel(chept.NumeroCheptel, True, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel) As ContratCpbCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, False, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="handler">Handler de traitement specifique</param>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratCpbCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, False, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        Public Shared Function LoadActif(numeroCheptel As IdentifiantCheptel) As ContratCpbCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, True, Nothing)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="handler">Handler de traitement specifique</param>
        Public Shared Function LoadActif(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of DataProcessingEventArgs)) As ContratCpbCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, True, handler)
        End Function

        ''' <summary>
        ''' Chargement par Identifiant Cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant Cheptel</param>
        ''' <param name="bOnlyActif">Choix du type de chargement actif ou non</param>
        ''' <param name="handler">Handler de traitement des donnees</param>
        Private Shared Function LoadCheptel(numeroCheptel As IdentifiantCheptel, bOnlyActif As Boolean, _
                                            handler As EventHandler(Of DataProcessingEventArgs)) As ContratCpbCollection
            ' There is no null check here. Every public caller checks numeroCheptel before
            ' calling.
            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As ContratCpbCollection = NewInstance()
            ' Events are connected before the query and disconnected after the fill, so the
            ' handler sees the whole load.
            ConnectDataProcessingEvents(col, worker, handler)
            Dim dt As DataTable = worker.GetDataTable( _
                handler, CommandType.StoredProcedure, "belterex.sp_getcol_ECB", _
                New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                New SqlParameter("@OnlyActif", bOnlyActif))
            ' When no table comes back, the result is Nothing rather than an empty collection, and
            ' callers must test for it.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            ' Detaches the handler so it does not stay attached to the worker after this load.
            DisconnectDataProcessingEvents(col, worker, handler)
            Return col
        End Function
#End Region


    End Class
End Namespace
