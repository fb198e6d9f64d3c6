Option Compare Binary
Option Explicit On
Option Strict On

Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Elevage.Objets.Gds
    ''' <summary>
    ''' Informations ASDA pour un cheptel.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CheptelAsda
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of CheptelAsda)

#Region "Variables globales"

        ''' <summary> Numéro de cheptel.</summary>
        Private _NumCheptel As IdentifiantCheptel
        ''' <summary> Date de début de validité.</summary>
        Private _DtDebut As DateTime
        ''' <summary> Date de fin de validité.</summary>
        Private _DtFin As DateTime
        ''' <summary> Type d'ASDA possédé.</summary>
        Private _TypeAsda As String


        ''' <summary> Indique si les données pour <see cref="Cheptel"/> sont chargées.</summary>
        Private _LoadedCheptel As Boolean
        ''' <summary> Cheptel sous-jacent.</summary>
        Private _Cheptel As Cheptel

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="CheptelAsda" /> class. 
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="CheptelAsda" /> class. 
        ''' <para>Cannot be called except from inside this class (Factory Method Pattern). </para>
        ''' </summary>
        ''' <param name="dRow">La datarow associée aux champs de la BD.</param>
        ''' <param name="rowPosition">Position dans la datatable.</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Prevents a default instance of the <see cref="CheptelAsda" /> class from being created. 
        ''' <para>Used for deserialization. </para>
        ''' </summary>
        ''' <param name="info">The object that holds the serialized object data.</param>
        ''' <param name="context">The <see cref="StreamingContext" /> that contains contextual information about the source or destination.</param>
        ''' <remarks>Do not use explicitly except by deserialization routines.</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>
        ''' Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The <see cref="SerializationInfo"/> to populate with data.</param>
        ''' <param name="context">The destination (see <see cref="StreamingContext"/>) for this serialization.</param>
        ''' <remarks>Do not use explicitly except by deserialization routines.</remarks>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Methodes sérialisation "

        ''' <summary>
        ''' Sérialise les données propres à cet objet dans le flux.
        ''' <para>A utiliser implémentation de sérialisation de son propre format.</para>
        ''' </summary>
        ''' <param name="writer">flux de sérialisation.</param>
        ''' <param name="context">paramètre de contexte (peut valoir nothing/null).</param>
        ''' <exception cref="ArgumentNullException"><paramref name="writer"/> <c>null</c>.</exception>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException(NameOf(writer))

            ' Base data is written first, and InternalDeserializeOwnedData reads it first too.
            ' Both sides must keep this order.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Field order must match the read side exactly: cheptel, start, end, type. A new field
            ' goes at the same position in both methods.
            writer.WriteObject(_NumCheptel)
            writer.WriteOptimized(_DtDebut)
            writer.WriteOptimized(_DtFin)
            writer.WriteOptimized(_TypeAsda)
        End Sub

        ''' <summary>
        ''' Désérialise les données propres à cet objet dans le flux.
        ''' <para>A utiliser implémentation de désérialisation de son propre format.</para>
        ''' </summary>
        ''' <param name="reader">flux de désérialisation.</param>
        ''' <param name="context">paramètre de contexte (peut valoir nothing/null).</param>
        ''' <exception cref="ArgumentNullException"><paramref name="reader"/> <c>null</c>.</exception>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException(NameOf(reader))

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Reads in the order written: cheptel, start, end, type. _LoadedCheptel is not
                ' restored, so Cheptel reloads on first access.
                _NumCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                _DtDebut = .ReadOptimizedDateTime()
                _DtFin = .ReadOptimizedDateTime()
                _TypeAsda = .ReadOptimizedString()
            End With
        End Sub

#End Region

#Region " Methodes "

        ''' <summary>
        ''' Retourne une copie de l'objet.
        ''' </summary>
        ''' <returns>une copie de l'objet.</returns>
        Public Function Copy() As CheptelAsda Implements ICopyable(Of CheptelAsda).Copy
            Return DirectCast(CopyCore(), CheptelAsda)
        End Function

        ''' <inheritdoc />
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Rereads the row by primary key through the same procedure that Load(id) uses.
                Return ReadData(IdGdsCheptelAsda)
            End Get
        End Property

        ''' <inheritdoc />
        ''' <exception cref="ArgumentNullException"><paramref name="dRow"/> <c>null</c>.</exception>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException(NameOf(dRow))

            ' A garder !
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdGdsCheptelAsda")))
            ' The country is always "FR". Only the cheptel number comes from the row.
            _NumCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString())
            _DtDebut = CDate(dRow("DtDebut"))
            ' A NULL end date becomes Date.MinValue, which EstActif and OnValidating treat as an
            ' open period.
            _DtFin = If(dRow.IsNull("DtFin"), Date.MinValue, CDate(dRow("DtFin")))
            ' Trimmed so the V, J and R flag letters are not mixed with padding.
            _TypeAsda = dRow("TypeAsda").ToString().Trim()

            ' Invalide le cheptel.
            _LoadedCheptel = False
        End Sub

        ''' <inheritdoc />
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException(NameOf(e))

            ' Checks run in order and only the first failure is reported. The database overlap
            ' check runs only after all local checks pass.
            MyBase.OnValidating(e)

            ' Reading Cheptel loads it, so a number that resolves to no cheptel fails here as
            ' well.
            If (_NumCheptel Is Nothing OrElse Cheptel Is Nothing) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, System.String.Concat("Le cheptel est obligatoire !"))
                e.Validated = False
            ElseIf (_DtDebut = Date.MinValue) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, System.String.Concat("La date de début est obligatoire !"))
                e.Validated = False
            ElseIf (_DtFin <> Date.MinValue AndAlso _DtFin <= _DtDebut) Then
                ' A filled end date must be strictly after the start; an equal value is refused.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, System.String.Concat("La date de fin ne peut être inférieure ou égale à la date de début !"))
                e.Validated = False
            ElseIf EstChevauchement(Me) Then
                ' Overlap with other periods of the same cheptel is decided by a stored procedure.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, System.String.Concat("La période de validité pour ce cheptel est incompatible avec les autres périodes pour ce cheptel !"))
                e.Validated = False
            End If
        End Sub
#End Region

#Region " Properties "

        ''' <summary>
        ''' Retourne l'identifiant de l'objet.
        ''' <para>En cas de création de base de données, retourne toujours <see cref="String.Empty"/>.</para>
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return IdGdsCheptelAsda.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nom logique de l'objet pour les messages d'erreur.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Info ASDA pour un cheptel"
            End Get
        End Property

        ''' <summary> Identifiant. </summary>
        Public ReadOnly Property IdGdsCheptelAsda() As Int32
            Get
                ' The key is set in FillEntityFromDataRow from the IdGdsCheptelAsda column.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary> Numéro de cheptel.</summary>
        ''' <value>Une valeur <see cref="IdentifiantCheptel" />.</value>
        ''' <remarks>Déclenche les événements PropertyChanged et PropertyChanging.</remarks>
        Public Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumCheptel
            End Get
            Set(ByVal value As IdentifiantCheptel)
                ' Changing the number invalidates the cached cheptel. Cheptel is announced along
                ' with NumeroCheptel because its value derives from it.
                If Not Equals(_NumCheptel, value) Then
                    OnPropertyChanging(NameOf(NumeroCheptel), NameOf(Cheptel))
                    _NumCheptel = value
                    _LoadedCheptel = False
                    OnPropertyChanged(NameOf(NumeroCheptel), NameOf(Cheptel))
                End If
            End Set
        End Property

        ''' <summary>Cheptel associé.</summary>
        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Loaded lazily on first read and after each invalidation.
                If Not _LoadedCheptel Then LoadCheptel()
                Return _Cheptel
            End Get
        End Property

        ''' <summary>
        ''' Date de début.
        ''' </summary>
        Public Property DateDebut() As Date
            Get
                Return _DtDebut
            End Get
            Set(ByVal value As Date)
                If Not Equals(_DtDebut, value) Then
                    OnPropertyChanging(NameOf(DateDebut))
                    _DtDebut = value
                    OnPropertyChanged(NameOf(DateDebut))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date de fin (peut valoir <see cref="Date.MinValue"/>).
        ''' </summary>
        Public Property DateFin() As Date
            Get
                Return _DtFin
            End Get
            Set(ByVal value As Date)
                If Not Equals(_DtFin, value) Then
                    OnPropertyChanging(NameOf(DateFin))
                    _DtFin = value
                    OnPropertyChanged(NameOf(DateFin))
                End If
            End Set
        End Property

        ''' <summary> Indicateur ASDA Verte. </summary>
        Public Property AsdaVerte() As Boolean
            Get
                Dim res As Boolean
                ' Flags are letters inside _TypeAsda and can coexist. For example, "VR" makes
                ' AsdaVerte and AsdaRouge true and AsdaJaune false.
                If String.IsNullOrEmpty(_TypeAsda) Then
                    res = False
                Else
                    res = _TypeAsda.Contains("V")
                End If
                Return res
            End Get
            Set(ByVal value As Boolean)
                ' Only acts on a real change, so the setter never appends a second "V".
                If Not Equals(AsdaVerte, value) Then
                    OnPropertyChanging(NameOf(AsdaVerte))
                    ' Setting True appends at the end, so "J" becomes "JV", and Nothing & "V"
                    ' gives "V". Setting False is only reached when a "V" is present, so Replace
                    ' never runs on Nothing.
                    _TypeAsda = If(value, _TypeAsda & "V", _TypeAsda.Replace("V", ""))
                    OnPropertyChanged(NameOf(AsdaVerte))
                End If
            End Set
        End Property

        ''' <summary> Indicateur ASDA Jaune. </summary>
        Public Property AsdaJaune() As Boolean
            Get
                Dim res As Boolean
                If String.IsNullOrEmpty(_TypeAsda) Then
                    res = False
                Else
                    res = _TypeAsda.Contains("J")
                End If
                Return res
            End Get
            Set(ByVal value As Boolean)
                If Not Equals(AsdaJaune, value) Then
                    OnPropertyChanging(NameOf(AsdaJaune))
                    ' Same scheme as AsdaVerte, with the letter "J".
                    _TypeAsda = If(value, _TypeAsda & "J", _TypeAsda.Replace("J", ""))
                    OnPropertyChanged(NameOf(AsdaJaune))
                End If
            End Set
        End Property

        ''' <summary> Indicateur ASDA Rouge. </summary>
        Public Property AsdaRouge() As Boolean
            Get
                Dim res As Boolean
                If String.IsNullOrEmpty(_TypeAsda) Then
                    res = False
                Else
                    res = _TypeAsda.Contains("R")
                End If
                Return res
            End Get
            Set(ByVal value As Boolean)
                If Not Equals(AsdaRouge, value) Then
                    OnPropertyChanging(NameOf(AsdaRouge))
                    ' Same scheme as AsdaVerte, with the letter "R".
                    _TypeAsda = If(value, _TypeAsda & "R", _TypeAsda.Replace("R", ""))
                    OnPropertyChanged(NameOf(AsdaRouge))
                End If
            End Set
        End Property

        ''' <summary>Indique si l'intervalle est ouvert.</summary>
        Public ReadOnly Property EstActif() As Boolean
            Get
                ' Open means no end date, stored as Date.MinValue.
                Return _DtFin = Date.MinValue
            End Get
        End Property

#End Region

#Region " Fonctions "

        ''' <summary> Chargement du cheptel.</summary>
        Private Sub LoadCheptel()
            If (_NumCheptel Is Nothing) Then
                _LoadedCheptel = False
                _Cheptel = Nothing
            End If
            If Not _LoadedCheptel Then
                ' Marked loaded even when Load returns Nothing. A missing cheptel is not queried
                ' again until NumeroCheptel changes or the row is refilled.
                _Cheptel = Belterex.Cheptel.Load(_NumCheptel)
                _LoadedCheptel = True
            End If
        End Sub

        ''' <summary>
        ''' Lecture des données.
        ''' </summary>
        ''' <param name="id">Identifiant demandé.</param>
        ''' <returns>les données.</returns>
        Private Shared Function ReadData(ByVal id As Integer) As DataRow
            Dim dataWorker As SqlServerWorker = Lordaren.Elevage.Data.EdeDataWorker.NewInstance()
            ' Load tests the returned row for Nothing.
            Return dataWorker.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_GDS_CHEPTEL_ASDA_Id",
                                        New SqlParameter("@IdGdsCheptelAsda", id))
        End Function

        ''' <summary>
        ''' Charge un objet à partir de la clef primaire.
        ''' </summary>
        ''' <param name="id">identifiant à charger.</param>
        ''' <returns>un objet ou <c>null</c> en cas d'échec.</returns>
        Public Shared Function Load(ByVal id As Int32) As CheptelAsda
            Dim dRow As DataRow = ReadData(id)
            If (dRow IsNot Nothing) Then
                ' A single row is wrapped with row position 1.
                Return New CheptelAsda(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Retourne l'ASDA, à une certaine date (ou <c>null</c>/<c>nothing</c> si non trouvé, ou difficultés pour le trouver)
        ''' </summary>
        ''' <param name="chept">le cheptel concerné.</param>
        ''' <param name="dt">la date.</param>
        ''' <returns>un objet ou <c>null</c> en cas d'échec.</returns>
        ''' <exception cref="ArgumentNullException">chept ou dt null.</exception>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dt As Date) As CheptelAsda
            If (chept Is Nothing) Then Throw New ArgumentNullException(NameOf(chept))
            ' Date.MinValue counts as "no date" and is rejected the same way as a null argument.
            If (dt = Date.MinValue) Then Throw New ArgumentNullException(NameOf(dt))
            Return Load(chept.NumeroCheptel, dt)
        End Function

        ''' <summary>
        ''' Retourne l'ASDA, à une certaine date (ou <c>null</c>/<c>nothing</c> si non trouvé, ou difficultés pour le trouver)
        ''' </summary>
        ''' <param name="numeroCheptel">le cheptel concerné.</param>
        ''' <param name="dt">la date.</param>
        ''' <returns>un objet ou <c>null</c> en cas d'échec.</returns>
        ''' <exception cref="ArgumentNullException">numeroCheptel ou dt null.</exception>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dt As Date) As CheptelAsda
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException(NameOf(numeroCheptel))
            If (dt = Date.MinValue) Then Throw New ArgumentNullException(NameOf(dt))

            Const SP_NAME As String = "ede.sp_get_GDS_CHEPTEL_ASDA_CheptelDtRech"
            Dim dataWorker As SqlServerWorker = Lordaren.Elevage.Data.EdeDataWorker.NewInstance()
            ' Only one row is used even if the procedure returns several.
            Dim dRow As DataRow = dataWorker.GetDataRow(CommandType.StoredProcedure, SP_NAME,
                                        New SqlParameter("@Cheptel", numeroCheptel.Numero),
                                        New SqlParameter("@DtRech", dt))

            If (dRow IsNot Nothing) Then
                Return New CheptelAsda(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Vérifie si l'asda est chevauchante.
        ''' </summary>
        ''' <param name="asda">l'asda à vérifier.</param>
        ''' <returns><c>vrai</c> si l'asda est chevauchante, <c>faux</c> sinon.</returns>
        ''' <exception cref="ArgumentNullException">asda null.</exception>
        Public Shared Function EstChevauchement(ByVal asda As CheptelAsda) As Boolean
            If (asda Is Nothing) Then Throw New ArgumentNullException(NameOf(asda))
            Const SP_NAME As String = "ede.sp_getchevauchement_GDS_CHEPTEL_ASDA"
            Dim lIdGdsCheptelAsdar As New SqlParameter("@IdGdsCheptelAsda", SqlDbType.Int)
            ' The cheptel number is sent as char(8).
            Dim lNumCheptelr As New SqlParameter("@Cheptel", SqlDbType.Char, 8)
            Dim lDtDebutr As New SqlParameter("@DtDebut", SqlDbType.DateTime)
            Dim lDtFinr As New SqlParameter("@DtFin", SqlDbType.DateTime)

            Dim dataWorker As Lordaren.Elevage.Data.EdeDataWorker = Lordaren.Elevage.Data.EdeDataWorker.NewInstance()
            lIdGdsCheptelAsdar.Value = SqlServerWorker.FillParameter(asda.IdGdsCheptelAsda)
            ' In OnValidating this runs only after _NumCheptel has been checked for Nothing.
            lNumCheptelr.Value = SqlServerWorker.FillParameter(asda.NumeroCheptel.Numero)
            lDtDebutr.Value = SqlServerWorker.FillParameter(asda.DateDebut)
            lDtFinr.Value = SqlServerWorker.FillParameter(asda.DateFin)
            ' A scalar greater than zero counts as an overlap.
            Return CInt(dataWorker.ExecuteScalar(CommandType.StoredProcedure, SP_NAME,
                                        lIdGdsCheptelAsdar, lNumCheptelr, lDtDebutr, lDtFinr)) > 0
        End Function
#End Region

    End Class

End Namespace
