Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer

Namespace Belterex

    ''' <summary>
    ''' Représente un document de circulation d'ovins et/ou de caprins
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class DocumentCircOC
        Inherits DataEntity
        Implements ICopyable(Of DocumentCircOC)

#Region "Champs entité BO"
        ''' <summary>
        ''' Identifiant techniqe (RD_CI_ID) du document de circulation OC
        ''' </summary>
        Private _Identifiant As String
        ''' <summary>
        ''' Read from column TypeExpNot and exposed as TypeExploitationNotif.
        ''' </summary>
        Private _TypeExpNot As String
        ''' <summary>
        ''' Numéro du cheptel notifiant la circulation OC
        ''' </summary>
        Private _NumeroCheptelNot As IdentifiantCheptel
        ''' <summary>
        ''' Clé étrangère vers le numéro court du pays dont est issu le numéro
        ''' d'agrément de l'exploitation notifiant la circulation OC
        ''' </summary>
        Private _CpNumAgrementNot As String
        ''' <summary>
        ''' Numéro d'agrément de l'exploitation notifiant la circulation OC
        ''' </summary>
        Private _NumAgrementNot As String
        Private _SirenNot As String
        Private _RefExt As String
        Private _TypeCirc As String
        ''' <summary>
        ''' Date de notification de la circulation OC
        ''' </summary>
        Private _TDNotif As Date
        ''' <summary>
        ''' Type de notification (C_ML_STANDARD : 01 ou C_ML_AUTRE : 99)
        ''' </summary>
        Private _ModeNotif As String
        ''' <summary>
        ''' These counts are filled with CInt and no null check, so NbOvins, NbCaprins and NbMorts
        ''' must not be null.
        ''' </summary>
        Private _NbOvins As Integer
        Private _NbCaprins As Integer
        Private _NbMorts As Integer
        ''' <summary>
        ''' Précise si la remorque de transport est vide ('S' ou 'N')
        ''' </summary>
        Private _CamionVide As String
        Private _Observation As String
        ''' <summary>
        ''' Date à laquelle la notification a été envoyée à la BDNI
        ''' </summary>
        Private _TDEnvoi As Date
        Private _Departement As String
        ''' <summary>
        ''' Holds 0 when the column is null.
        ''' </summary>
        Private _IdentifiantNumerique As Integer
        ''' <summary>
        ''' Week and month values are kept as the strings read from the row, with no parsing.
        ''' </summary>
        Private _SemaineNotif As String
        Private _MoisNotif As String
        ''' <summary>
        ''' Date de création (ou modification) du document de circulation OC
        ''' </summary>
        Private _DateHeureEvt As Date
        Private _SemaineEvt As String
        Private _MoisEvt As String
#End Region

        ''' <summary>
        ''' Only Load calls this, always with row position 1. Filling from the row is left to the
        ''' DataEntity base.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor for the Serializable type. Without it, binary
        ''' deserialization of this class fails.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#Region "ISerializable"
        ''' <summary>
        ''' SecurityCritical matches the criticality of the overridden GetObjectData. Fields are
        ''' written through InternalSerializeOwnedData, not through info.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

        ''' <summary>
        ''' Méthode appelée pour sérialiser les données internes
        ''' </summary>
        ''' <param name="writer">Serialization writer</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' The stream holds no field names. The base data comes first, then each field in
            ' exactly the order InternalDeserializeOwnedData reads them. Adding, removing or
            ' reordering a field means changing both methods together, and streams written with
            ' the old layout will no longer read back.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_Identifiant)
            writer.WriteOptimized(_TypeExpNot)
            ' This value is written as an object, so it is read back with ReadObject and a cast.
            ' Any other type in that slot makes the DirectCast throw.
            writer.WriteObject(_NumeroCheptelNot)
            writer.WriteOptimized(_CpNumAgrementNot)
            writer.WriteOptimized(_NumAgrementNot)
            writer.WriteOptimized(_SirenNot)
            writer.WriteOptimized(_RefExt)
            writer.WriteOptimized(_TypeCirc)
            ' Dates and integers use the Date and Integer overloads of WriteOptimized. Each must
            ' stay paired with ReadOptimizedDateTime or ReadOptimizedInt32 on the reading side.
            writer.WriteOptimized(_TDNotif)
            writer.WriteOptimized(_ModeNotif)
            writer.WriteOptimized(_NbOvins)
            writer.WriteOptimized(_NbCaprins)
            writer.WriteOptimized(_NbMorts)
            writer.WriteOptimized(_CamionVide)
            writer.WriteOptimized(_Observation)
            writer.WriteOptimized(_TDEnvoi)
            writer.WriteOptimized(_Departement)
            writer.WriteOptimized(_IdentifiantNumerique)
            writer.WriteOptimized(_SemaineNotif)
            writer.WriteOptimized(_MoisNotif)
            writer.WriteOptimized(_DateHeureEvt)
            writer.WriteOptimized(_SemaineEvt)
            writer.WriteOptimized(_MoisEvt)
        End Sub

        ''' <summary>
        ''' Méthode appelée pour déserialiser les données internes
        ''' </summary>
        ''' <param name="reader">Serialization reader</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Mirrors the write order above, with exactly one read per field.
            With reader
                _Identifiant = .ReadOptimizedString()
                _TypeExpNot = .ReadOptimizedString()
                _NumeroCheptelNot = DirectCast(.ReadObject(), IdentifiantCheptel)
                _CpNumAgrementNot = .ReadOptimizedString()
                _NumAgrementNot = .ReadOptimizedString()
                _SirenNot = .ReadOptimizedString()
                _RefExt = .ReadOptimizedString()
                _TypeCirc = .ReadOptimizedString()
                _TDNotif = .ReadOptimizedDateTime()
                _ModeNotif = .ReadOptimizedString()
                _NbOvins = .ReadOptimizedInt32()
                _NbCaprins = .ReadOptimizedInt32()
                _NbMorts = .ReadOptimizedInt32()
                _CamionVide = .ReadOptimizedString()
                _Observation = .ReadOptimizedString()
                _TDEnvoi = .ReadOptimizedDateTime()
                _Departement = .ReadOptimizedString()
                _IdentifiantNumerique = .ReadOptimizedInt32()
                _SemaineNotif = .ReadOptimizedString()
                _MoisNotif = .ReadOptimizedString()
                _DateHeureEvt = .ReadOptimizedDateTime()
                _SemaineEvt = .ReadOptimizedString()
                _MoisEvt = .ReadOptimizedString()
            End With
        End Sub

        ''' <summary>
        ''' Crée une copie de cet objet, y compris des entitées Owned
        ''' </summary>
        Public Shadows Function Copy() As DocumentCircOC Implements GallaTor.Objets.Core.ICopyable(Of DocumentCircOC).Copy
            ' Shadows the base Copy so callers get a DocumentCircOC without casting. The
            ' DirectCast throws if CopyCore returns another type.
            Return DirectCast(CopyCore(), DocumentCircOC)
        End Function

#Region "DataEntity"
        ''' <summary>
        ''' Retourne l'identité métier de l'entité
        ''' </summary>
        ''' <returns>Chaine de caractère qui identifie de façon unique cette entité métier</returns>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The same identifier is passed to ReadData when the row is reloaded.
                Return _Identifiant
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nom du type d'entité métier {"Document de circulation OC"}
        ''' </summary>
        ''' <returns>Nom du type de l'entité métier</returns>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Document de circulation OC"
            End Get
        End Property

        ''' <summary>
        ''' Remplit les propriétés de l'objet avec les informations issues de la dataRow
        ''' </summary>
        ''' <param name="dRow">Data row contenant les données du document de circulation OC</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' DBNull.ToString() returns an empty string, so a null column read with plain ToString
            ' becomes "". TDNotif, NbOvins, NbCaprins, NbMorts and DateHeureEvt have no null
            ' check, so a null in any of them makes CDate or CInt throw.
            _Identifiant = dRow.Item("Identifiant").ToString()
            _TypeExpNot = dRow.Item("TypeExpNot").ToString()
            ' Built from the two columns CpCheptelNot and CheptelNot. A null in either one reaches
            ' the IdentifiantCheptel constructor as an empty string.
            _NumeroCheptelNot = New IdentifiantCheptel(dRow.Item("CpCheptelNot").ToString(), dRow.Item("CheptelNot").ToString())
            _CpNumAgrementNot = If(Not dRow.IsNull("CpNumAgrementNot"), dRow.Item("CpNumAgrementNot").ToString(), String.Empty)
            _NumAgrementNot = If(Not dRow.IsNull("NumAgrementNot"), dRow.Item("NumAgrementNot").ToString(), String.Empty)
            _SirenNot = If(Not dRow.IsNull("SirenNot"), dRow.Item("SirenNot").ToString(), String.Empty)
            _RefExt = If(Not dRow.IsNull("RefExt"), dRow.Item("RefExt").ToString(), String.Empty)
            _TypeCirc = dRow.Item("TypeCirc").ToString()
            _TDNotif = CDate(dRow.Item("TDNotif"))
            _ModeNotif = dRow.Item("ModeNotif").ToString()
            _NbOvins = CInt(dRow.Item("NbOvins"))
            _NbCaprins = CInt(dRow.Item("NbCaprins"))
            _NbMorts = CInt(dRow.Item("NbMorts"))
            _CamionVide = If(Not dRow.IsNull("CamionVide"), dRow.Item("CamionVide").ToString(), String.Empty)
            _Observation = If(Not dRow.IsNull("Observation"), dRow.Item("Observation").ToString(), String.Empty)
            ' A null TDEnvoi becomes Date.MinValue, so DateEnvoiBdni is never null. Compare with
            ' Date.MinValue to detect a row whose send date was null.
            _TDEnvoi = If(Not dRow.IsNull("TDEnvoi"), CDate(dRow.Item("TDEnvoi")), Date.MinValue)
            _Departement = dRow.Item("Departement").ToString()
            ' A null column maps to 0, so a stored 0 cannot be told apart from a missing value.
            _IdentifiantNumerique = If(Not dRow.IsNull("IdentifiantNumerique"), CInt(dRow.Item("IdentifiantNumerique")), 0)
            _SemaineNotif = dRow.Item("SemaineNotif").ToString()
            _MoisNotif = dRow.Item("MoisNotif").ToString()
            _DateHeureEvt = CDate(dRow.Item("DateHeureEvt"))
            _SemaineEvt = dRow.Item("SemaineEvt").ToString()
            _MoisEvt = dRow.Item("MoisEvt").ToString()
        End Sub

        ''' <summary>
        ''' Recharge la DataRow utilisée par le DataEntity
        ''' </summary>
        ''' <returns>DataRow rechargée à partir de la base de données</returns>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Reloading goes through the same stored procedure as Load, keyed on the
                ' identifier.
                Return ReadData(_Identifiant)
            End Get
        End Property
#End Region

#Region "Public properties"
        Public ReadOnly Property Identifiant() As String
            Get
                Return _Identifiant
            End Get
        End Property

        Public ReadOnly Property TypeExploitationNotif() As String
            Get
                Return _TypeExpNot
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptelNot
            End Get
        End Property

        Public ReadOnly Property PaysNumAgrementNotif() As String
            Get
                Return _CpNumAgrementNot
            End Get
        End Property

        Public ReadOnly Property NumAgrementNotif() As String
            Get
                Return _NumAgrementNot
            End Get
        End Property

        Public ReadOnly Property SirenNotif() As String
            Get
                Return _SirenNot
            End Get
        End Property

        Public ReadOnly Property ReferenceExterne() As String
            Get
                Return _RefExt
            End Get
        End Property

        Public ReadOnly Property TypeCirculation() As String
            Get
                Return _TypeCirc
            End Get
        End Property

        Public ReadOnly Property DateNotif() As Date
            Get
                Return _TDNotif
            End Get
        End Property

        Public ReadOnly Property ModeNotification() As String
            Get
                Return _ModeNotif
            End Get
        End Property

        Public ReadOnly Property NombreOvins() As Integer
            Get
                Return _NbOvins
            End Get
        End Property

        Public ReadOnly Property NombreCaprins() As Integer
            Get
                Return _NbCaprins
            End Get
        End Property

        Public ReadOnly Property NombreMorts() As Integer
            Get
                Return _NbMorts
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when CamionVide was null in the row.
        ''' </summary>
        Public ReadOnly Property CamionVide() As String
            Get
                Return _CamionVide
            End Get
        End Property

        Public ReadOnly Property Observations() As String
            Get
                Return _Observation
            End Get
        End Property

        ''' <summary>
        ''' Returns Date.MinValue when TDEnvoi was null in the row.
        ''' </summary>
        Public ReadOnly Property DateEnvoiBdni() As Date
            Get
                Return _TDEnvoi
            End Get
        End Property

        Public ReadOnly Property Departement() As String
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property IdentifiantNumerique() As Integer
            Get
                Return _IdentifiantNumerique
            End Get
        End Property

        Public ReadOnly Property SemaineNotif() As String
            Get
                Return _SemaineNotif
            End Get
        End Property

        Public ReadOnly Property MoisNotif() As String
            Get
                Return _MoisNotif
            End Get
        End Property

        Public ReadOnly Property DateHeureEvenement() As Date
            Get
                Return _DateHeureEvt
            End Get
        End Property

        Public ReadOnly Property SemaineEvenement() As String
            Get
                Return _SemaineEvt
            End Get
        End Property

        Public ReadOnly Property MoisEvenement() As String
            Get
                Return _MoisEvt
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Charge une data row contenant les informations relatives à un document
        ''' de circulation 
        ''' </summary>
        ''' <param name="identifiant">Identifiant du document de circulation OC à charger</param>
        ''' <returns>Data row</returns>
        Private Shared Function ReadData(ByVal identifiant As String) As DataRow
            ' Calls belterex.sp_get_CIRC with its single parameter @Identifiant. The DirectCast
            ' throws if BelterexDataWorker.NewInstance() does not return a SqlServerWorker.
            Return BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                                                          "belterex.sp_get_CIRC",
                                                          New Microsoft.Data.SqlClient.SqlParameter("@Identifiant", identifiant))
        End Function

        ''' <summary>
        ''' Charge une instance depuis la base de données
        ''' </summary>
        ''' <returns>Une instance pleinement peuplée le cas échéant</returns>
        Public Shared Function Load(identifiant As String) As DocumentCircOC
            ' Row position 1 is passed along with the single row that ReadData returns.
            Return New DocumentCircOC(ReadData(identifiant), 1)
        End Function

    End Class

End Namespace
