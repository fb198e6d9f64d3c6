Option Explicit On
Option Infer On
Option Strict On

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions.StringExtensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security

Namespace Belterex

    ''' <summary>
    ''' Cattle birth ear tag. It adds no fields of its own to BoucleBovin and only accepts rows
    ''' whose TypeBou column is "4".
    ''' </summary>
    <Serializable>
    Public NotInheritable Class BoucleNaissBovin
        Inherits BoucleBovin
        Implements ICopyable(Of BoucleNaissBovin)

#Region "Constructeurs"
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' -----------------------------------------------------------------------------
        ''' <summary>Initialize an instance from a new SerializationInfo and StreamingContext
        ''' during the deserialization process.</summary>
        ''' <param name="info">The populated <c>SerializationInfo</c> to deserialize the data from.</param>
        ''' <param name="context">The <c>StreamingContext</c> describing the source and the destination of the serialized stream.</param>
        ''' <remarks>Because we choose to implement custom serialization inside <c>GetObjectData</c>,
        ''' we must also implement a special constructor that the formatter will use to 
        ''' reconstruct this instance from the serialization info. This constructor should
        ''' call the equivalent base class deserialization constructor after reconstructing
        ''' <c>Me</c> from the supplied <c>SerializationInfo</c>.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        <SecurityCritical()> _
        Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Adds no state of its own to the standard serialization. The class's data travels
            ' through the base implementation.
            MyBase.GetObjectData(info, context)
        End Sub
        ''' <summary>
        ''' Nothing is written beyond the base data, which is why there is no matching
        ''' InternalDeserializeOwnedData override. Any field added here must be written and read in
        ''' the same order on both sides.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub
#End Region

#Region "ICopyable Support"
        ''' <summary>
        ''' Typed wrapper over CopyCore so callers of ICopyable get a BoucleNaissBovin without
        ''' casting.
        ''' </summary>
        Public Shadows Function Copy() As BoucleNaissBovin Implements ICopyable(Of BoucleNaissBovin).Copy
            Return DirectCast(MyBase.CopyCore(), BoucleNaissBovin)
        End Function
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Returns an empty string rather than Nothing when no animal is attached, so
                ' callers can concatenate the identity safely.
                If Bovin IsNot Nothing Then Return Bovin.ToString()
                Return String.Empty
            End Get
        End Property
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Boucle naissance bovines"
            End Get
        End Property
#End Region

#Region "Helper Methods"
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))
            ' The type check runs before the base fill, so a row of another tag type never fills
            ' any field. TypeBou is compared as text, so a DBNull value becomes "" and is rejected
            ' like any other type.
            If dRow("TypeBou").ToString() <> "4" Then Throw New ObjectDataLoadException("L'objet '{0}' ne peut être initialisé car l'enregistrement n'est pas <TypeBou = 4>.".ToFormatInvariant(Me.GetType.ToString))
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
        End Sub
#End Region

#Region "Load"
        ''' <summary>
        ''' Charge un objet <see cref="BoucleNaissBovin">BoucleNaissBovin</see> à partir d'un objet <see cref="BaseBovin">BaseBovin</see>.
        ''' </summary>
        ''' <param name="bov"><see cref="BaseBovin">BaseBovin</see> : l'objet bovin duquel on veut extraire la BoucleNaissBovin </param>
        ''' <returns>Une BoucleNaissBovin</returns>
        ''' <remarks>Un objet BoucleNaissBovin contient les infos de la boucle, comme son état.</remarks>
        Public Overloads Shared Function Load(ByVal bov As BaseBovin) As BoucleNaissBovin
            If bov Is Nothing Then Throw New ArgumentNullException(NameOf(bov))
            ' Delegates to the identifier overload, so it has the same Nothing-when-absent result.
            Return Load(bov.Numero)
        End Function
        ''' <summary>
        ''' Charge un objet <see cref="BoucleNaissBovin">BoucleNaissBovin</see> à partir du code pays et du numéro national du bovin.
        ''' </summary>
        ''' <param name="bovin"><see cref="IdentifiantBovin">IdentifiantBovin</see> : l'objet representant l'identifiant du bovin duquel on veut extraire la BoucleNaissBovin</param>
        ''' <returns>Une Boucle Bovin</returns>
        Public Overloads Shared Function Load(ByVal bovin As IdentifiantBovin) As BoucleNaissBovin
            If bovin Is Nothing Then Throw New ArgumentNullException(NameOf(bovin))
            ' Chargement des données
            Dim dt As DataRow
            ' VB array bounds are inclusive, so parms(1) holds two parameters: country code and
            ' national number.
            Dim parms(1) As SqlParameter
            parms(0) = New SqlParameter("@CpBovin", bovin.CodePays)
            parms(1) = New SqlParameter("@Bovin", bovin.NumeroNational)
            ' Looks up the birth tag by the animal's full identifier.
            dt = BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_SKB_Naiss", parms)
            ' On met les données dans l'objet
            If dt IsNot Nothing Then
                Return New BoucleNaissBovin(dt, 1)
            Else
                Return Nothing
            End If
        End Function
#End Region

    End Class 'BoucleNaissBovin


    ''' <summary>
    ''' Collection of cattle birth tags. Its constructors are private, so instances come only from
    ''' NewInstance or the Load overloads.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class BoucleNaissBovinCollection
        Inherits BaseDataEntityCollection(Of BoucleNaissBovin)

#Region "Constructeurs"
        Private Sub New()
            MyBase.New()
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' -----------------------------------------------------------------------------
        ''' <summary>Initialize an instance from a new SerializationInfo and StreamingContext
        ''' during the deserialization process.</summary>
        ''' <param name="info">The populated <c>SerializationInfo</c> to deserialize the data from.</param>
        ''' <param name="context">The <c>StreamingContext</c> describing the source and the destination of the serialized stream.</param>
        ''' <remarks>Because we choose to implement custom serialization inside <c>GetObjectData</c>,
        ''' we must also implement a special constructor that the formatter will use to 
        ''' reconstruct this instance from the serialization info. This constructor should
        ''' call the equivalent base class deserialization constructor after reconstructing
        ''' <c>Me</c> from the supplied <c>SerializationInfo</c>.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        <SecurityCritical()> _
        Public Overloads Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Propriétés"
        ''' <summary>
        ''' Donne le nombre de boucles posées depus plus de 2 ans
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreBouclesPlus2Ans() As Integer
            Get
                ' Evaluated against the local clock on every read, so the count can rise between
                ' two reads. The bound is inclusive: a tag assigned exactly two years ago to the
                ' current time is counted.
                Return Me.Items.Where(Function(bouc)
                                          Return bouc.DateAttribution <= DateTime.Now.AddYears(-2)
                                      End Function).Count
            End Get
        End Property
#End Region

#Region "Factories"
        Public Overloads Shared Function NewInstance() As BoucleNaissBovinCollection
            Return New BoucleNaissBovinCollection
        End Function
        ''' <summary>
        ''' Builds a collection from an existing sequence of tags, such as a LINQ filter over
        ''' another collection, without querying the database.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BoucleNaissBovin)) As BoucleNaissBovinCollection
            Dim bouclesNaisCol As BoucleNaissBovinCollection = NewInstance()
            bouclesNaisCol.InitializeCollection(queryResult)
            Return bouclesNaisCol
        End Function
#End Region

#Region "Methodes de recherche"

        ''' <summary>
        ''' Charge une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see>
        ''' </summary>
        ''' <param name="chept"><see cref="Cheptel">Cheptel</see> : le cheptel dont on veut charger les jeunes bovins</param>
        ''' <param name="bDisponible"><see cref="System.Boolean">Bolean</see> True : on retourne les bovins disponibles; False on ne retourne pas les bovins disponibles.</param>
        ''' <param name="bUtilise"><see cref="System.Boolean">Bolean</see> True : on retourne les bovins déjà utilisés; False on ne retourne pas les bovins déjà utilisés.</param>
        ''' <returns>Une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see> contenant les bouclse d'un cheptel</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, ByVal bDisponible As Boolean, ByVal bUtilise As Boolean) As BoucleNaissBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException(NameOf(chept))
            ' All Load overloads reject Nothing before any query is run. They differ only in
            ' whether a progress handler is wired.
            Return LoadDispo(chept.NumeroCheptel, bDisponible, bUtilise, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal chept As Cheptel, ByVal bDisponible As Boolean, ByVal bUtilise As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException(NameOf(chept))
            Return LoadDispo(chept.NumeroCheptel, bDisponible, bUtilise, handler)
        End Function
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal bDisponible As Boolean, ByVal bUtilise As Boolean) As BoucleNaissBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException(NameOf(numeroCheptel))
            Return LoadDispo(numeroCheptel, bDisponible, bUtilise, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal bDisponible As Boolean, ByVal bUtilise As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException(NameOf(numeroCheptel))
            Return LoadDispo(numeroCheptel, bDisponible, bUtilise, handler)
        End Function

        ''' <summary>
        ''' Charge une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see>
        ''' </summary>
        ''' <param name="chept"><see cref="Cheptel">Cheptel</see> : le cheptel dont on veut charger les jeunes bovins</param>
        ''' <param name="dtMinAttribution"><see cref="DateTime">DateTime</see> : La date minimale d'attribution des bovins</param>
        ''' <param name="dtMaxAttribution"><see cref="DateTime">DateTime</see> : La date maximale d'attribution des bovins</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, ByVal dtMinAttribution As Nullable(Of DateTime), ByVal dtMaxAttribution As Nullable(Of DateTime)) As BoucleNaissBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException(NameOf(chept))
            Return LoadDt(chept.NumeroCheptel, dtMinAttribution, dtMaxAttribution, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal chept As Cheptel, ByVal dtMinAttribution As Nullable(Of DateTime), ByVal dtMaxAttribution As Nullable(Of DateTime), ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException(NameOf(chept))
            Return LoadDt(chept.NumeroCheptel, dtMinAttribution, dtMaxAttribution, handler)
        End Function
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMinAttribution As Nullable(Of DateTime), ByVal dtMaxAttribution As Nullable(Of DateTime)) As BoucleNaissBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException(NameOf(numeroCheptel))
            Return LoadDt(numeroCheptel, dtMinAttribution, dtMaxAttribution, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMinAttribution As Nullable(Of DateTime), ByVal dtMaxAttribution As Nullable(Of DateTime), ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException(NameOf(numeroCheptel))
            Return LoadDt(numeroCheptel, dtMinAttribution, dtMaxAttribution, handler)
        End Function

#End Region

#Region "Data methods"
        ''' <summary>
        ''' Charge une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see>
        ''' </summary>
        ''' <param name="numeroCheptel"><see cref="IdentifiantCheptel">IdentifiantCheptel</see> : l'identifiant du cheptel dont on veut charger les jeunes bovins</param>
        ''' <param name="bDisponible"><see cref="System.Boolean">Bolean</see> True : on retourne les bovins disponibles; False on ne retourne pas les bovins disponibles.</param>
        ''' <param name="bUtilise"><see cref="System.Boolean">Bolean</see> True : on retourne les bovins déjà utilisés; False on ne retourne pas les bovins déjà utilisés.</param>
        ''' <returns>Une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see></returns>
        ''' <remarks></remarks>
        Private Shared Function LoadDispo(ByVal numeroCheptel As IdentifiantCheptel, ByVal bDisponible As Boolean, ByVal bUtilise As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            ' Déclaration des variables
            Dim dt As DataTable
            ' parms(2) holds three parameters, because the upper bound is inclusive.
            Dim parms(2) As SqlParameter
            Dim belterexDW As BelterexDataWorker
            Dim belterexBVC As BoucleNaissBovinCollection
            ' Initialisation des variables
            belterexDW = BelterexDataWorker.NewInstance()
            belterexBVC = NewInstance()
            ' Events are wired before the query so the handler receives the notifications raised
            ' while the table is read. They are unwired after the fill.
            ConnectDataProcessingEvents(belterexBVC, belterexDW, handler)
            ' Construction de la commande
            parms(0) = New SqlParameter("@Cheptel", numeroCheptel.Numero)
            ' Availability and usage are sent as two independent flags.
            parms(1) = New SqlParameter("@Disponible", bDisponible)
            parms(2) = New SqlParameter("@Utilise", bUtilise)
            ' Exécution de la proc stock
            dt = belterexDW.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_SKB_Naiss", parms)
            ' On met les données dans la collection
            If dt Is Nothing Then
                ' A missing table gives Nothing, not an empty collection. Callers must test for
                ' both cases.
                belterexBVC = Nothing
            Else
                belterexBVC.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(belterexBVC, belterexDW, handler)
            ' On retourne le résultat
            Return belterexBVC
        End Function
        ''' <summary>
        ''' Charge une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see>
        ''' </summary>
        ''' <param name="numeroCheptel"><see cref="IdentifiantCheptel">IdentifiantCheptel</see> : l'identifiant du cheptel dont on veut charger les jeunes bovins</param>
        ''' <param name="dtMinAttribution"><see cref="DateTime">DateTime</see> : La date minimale d'attribution des bovins</param>
        ''' <param name="dtMaxAttribution"><see cref="DateTime">DateTime</see> : La date maximale d'attribution des bovins</param>
        ''' <param name="handler">Le handler servant à avoir des informations sur l'exécution de la commande.</param>
        ''' <returns>Une instance de <see cref="BoucleNaissBovinCollection">BoucleNaissBovinCollection</see></returns>
        ''' <remarks></remarks>
        Private Shared Function LoadDt(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMinAttribution As Nullable(Of DateTime), ByVal dtMaxAttribution As Nullable(Of DateTime), ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BoucleNaissBovinCollection
            ' Déclaration des variables
            Dim dt As DataTable
            Dim parms(2) As SqlParameter
            Dim belterexDW As BelterexDataWorker
            Dim belterexBVC As BoucleNaissBovinCollection
            Dim dtMaxAttr As DateTime
            Dim dtMinAttr As DateTime
            ' Initialisation des variables
            belterexDW = BelterexDataWorker.NewInstance()
            belterexBVC = NewInstance()
            ConnectDataProcessingEvents(belterexBVC, belterexDW, handler)
            ' A missing bound defaults to the current time. Example: with no max and a min of one
            ' month ago, the range is one month ago to now. With both missing, the range is just
            ' the current instant.
            dtMaxAttr = If(dtMaxAttribution.HasValue, dtMaxAttribution.GetValueOrDefault, DateTime.Now)
            dtMinAttr = If(dtMinAttribution.HasValue, dtMinAttribution.GetValueOrDefault, DateTime.Now)
            ' Construction de la commande
            parms(0) = New SqlParameter("@NumCheptel", numeroCheptel.Numero)
            parms(1) = New SqlParameter("@MinDtAttribution", dtMinAttr)
            parms(2) = New SqlParameter("@MaxDtAttribution", dtMaxAttr)
            ' Exécution de la proc stock
            dt = belterexDW.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_SKB_CheptelDt", parms)
            ' On met les données dans la collection
            If dt Is Nothing Then
                ' As in LoadDispo, a missing table gives Nothing rather than an empty collection.
                belterexBVC = Nothing
            Else
                belterexBVC.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(belterexBVC, belterexDW, handler)
            ' On retourne le résultat
            Return belterexBVC
        End Function


#End Region

    End Class 'BoucleNaissBovinCollection


End Namespace
