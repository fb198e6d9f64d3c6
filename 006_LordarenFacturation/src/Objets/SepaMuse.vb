' Holds the SEPA bank details (IBAN, BIC, bank name, mandate reference, RIB number) linked to one
' TitreMuse, whose identifier is the entity's database primary key. A blank instance comes from
' the public constructor; a stored one comes from the shared Load or LoadFirst, which fetch a row
' through InterServicesDataWorker and pass it to the private row constructor. Saving sends the key
' and all five fields to a single stored procedure along with a mode flag, and OnValidating blocks
' it while a required value is missing. The binary serialization pair writes and reads the five
' fields in one fixed order, so the two methods must change together.
Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' Informations Sepa associées à un <see cref="TitreMuse" />
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class SepaMuse
        Inherits SqlServerUpdatableDataEntity
        Implements ICopyable(Of SepaMuse)

#Region " Champs privés "

        ''' <summary>
        ''' Backing fields for the public properties. Their order is also the order the internal
        ''' serialization methods write and read them, so any field added here must be added to both
        ''' methods at the same position.
        ''' </summary>
        Private _Iban As String
        Private _Bic As String
        Private _NomBanque As String
        Private _RefUniqueMandat As String
        Private _NumRibMuse As Integer

#End Region

#Region " Constructeurs "

#Region " D'instance "

        ''' <summary>
        ''' A new instance takes its key from the title's IdMuseTitre. Its fields keep their
        ''' defaults (Nothing strings, zero RIB number), so OnValidating rejects it until the IBAN,
        ''' BIC, mandate reference and RIB number are set.
        ''' </summary>
        Public Sub New(ByVal titMuse As TitreMuse)
            MyBase.New()
            If (titMuse Is Nothing) Then
                Throw New ArgumentNullException("titMuse")
            Else
                ' La clé primaire est le code Muse titre auquel les informations sont rattachées.
                MyBase.SetObjectDatabasePrimaryKeyValue(titMuse.IdMuseTitre, True)
            End If
        End Sub

        ''' <summary>
        ''' Used only by Load and LoadFirst in this class, both of which pass a row position of 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow _
                        , ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
            Return
        End Sub

#End Region

#Region " Custom de sérialisation "

        ''' <summary>
        ''' This deserialization constructor restores only what the base class stored; the class
        ''' adds no state of its own to the SerializationInfo.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Populates a <see cref="SerializationInfo"></see> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The <see cref="SerializationInfo"></see> to populate with data.</param>
        ''' <param name="context">The destination (see <see cref="StreamingContext"></see>) for this serialization.</param>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region " Sérialisation interne "

        ''' <summary>
        ''' Serialization of each instance
        ''' </summary>
        ''' <param name="writer">The <see cref="SerializationWriter"></see> to use.</param>
        ''' <param name="context">The current <see cref="StreamingContext"></see> value.</param>
        Protected Overrides Sub InternalSerializeOwnedData _
            (ByVal writer As GallaTor.FastSerializer.SerializationWriter _
             , ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            ' The base data is written before this class's fields, which is the same order
            ' InternalDeserializeOwnedData reads them back.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Order is IBAN, BIC, bank name, mandate reference, RIB number. Swapping two lines
            ' here without swapping them in the reader would put values into the wrong fields or
            ' misread the rest of the stream.
            With writer
                .WriteOptimized(_Iban)
                .WriteOptimized(_Bic)
                .WriteOptimized(_NomBanque)
                .WriteOptimized(_RefUniqueMandat)
                .WriteOptimized(_NumRibMuse)
            End With

        End Sub

        ''' <summary>
        ''' Deserialization of each instance
        ''' </summary>
        ''' <param name="reader">The <see cref="SerializationReader"></see> to use.</param>
        ''' <param name="context">The current <see cref="StreamingContext"></see> value.</param>
        Protected Overrides Sub InternalDeserializeOwnedData _
            (ByVal reader As GallaTor.FastSerializer.SerializationReader _
             , ByVal context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Each read mirrors one write in InternalSerializeOwnedData: four strings, then one
            ' Int32.
            With reader
                _Iban = .ReadOptimizedString
                _Bic = .ReadOptimizedString
                _NomBanque = .ReadOptimizedString
                _RefUniqueMandat = .ReadOptimizedString
                _NumRibMuse = .ReadOptimizedInt32
            End With
            Return
        End Sub

#End Region


#End Region

#Region " Copy"

        ''' <summary>
        ''' Shadows the base Copy to return the concrete type. The cast assumes CopyCore produces a
        ''' SepaMuse.
        ''' </summary>
        Public Shadows Function Copy() As SepaMuse Implements ICopyable(Of SepaMuse).Copy
            Return CType(MyBase.CopyCore, SepaMuse)
        End Function

#End Region

#End Region

#Region " Surcharges "

        ''' <summary>
        ''' Retrieve the object data access worker instance.
        ''' </summary>
        Protected Function GetDataWorker() As SqlServerWorker
            ' Returns the same worker type used for updates and for the shared reads below.
            Return InterServicesDataWorker.NewInstance
        End Function

        ''' <summary>
        ''' Retrieve a single object
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Reloads by the current key. After SetCodeMuseTitre has changed the key, a reload
                ' therefore reads the row of the new title, not the original one.
                Return SepaMuse.ReadData(Me.CodeMuseTitre)
            End Get
        End Property

        ''' <summary>
        ''' Retrieve the object update worker instance.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' Chargement
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If

            ' Here the key comes from the CdMuseTitre column through the one-argument overload,
            ' whereas the public constructor passes True as a second argument.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("CdMuseTitre"), Integer))
            ' DBNull.ToString returns an empty string, so a null IBAN, BIC or mandate reference
            ' column becomes "" rather than Nothing. NomBanque gets the same result through its
            ' explicit IsNull test.
            _Iban = dRow.Item("Iban").ToString
            _Bic = dRow.Item("Bic").ToString
            _NomBanque = If(dRow.IsNull("NomBanque") _
                            , String.Empty, dRow.Item("NomBanque").ToString)
            _RefUniqueMandat = dRow.Item("RefUniqueMandat").ToString
            ' NumRibMuse must not be null in the row, because CInt on DBNull throws an
            ' InvalidCastException.
            _NumRibMuse = CInt(dRow.Item("NumRibMuse"))

            Return
        End Sub

        ''' <summary>
        ''' Sauvegarde : la clé est le code du titre Muse, rien n'est relu après l'insertion.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key is sent as @CdMuseTitre with the other fields. The declared sizes (34, 11,
            ' 30, 35) are the column widths the procedure receives for the strings. The mode
            ' string is sent as a single Char.
            Dim qr = Me.ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_MUSE_SEPA",
                                        New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = Me.FillParameter(mode)},
                                        New SqlParameter("@CdMuseTitre", SqlDbType.Int) With {.Value = Me.FillParameter(Me.CodeMuseTitre)},
                                        New SqlParameter("@Iban", SqlDbType.VarChar, 34) With {.Value = Me.FillParameter(_Iban)},
                                        New SqlParameter("@Bic", SqlDbType.VarChar, 11) With {.Value = Me.FillParameter(_Bic)},
                                        New SqlParameter("@NomBanque", SqlDbType.VarChar, 30) With {.Value = Me.FillParameter(_NomBanque)},
                                        New SqlParameter("@RefUniqueMandat", SqlDbType.VarChar, 35) With {.Value = Me.FillParameter(_RefUniqueMandat)},
                                        New SqlParameter("@NumRibMuse", SqlDbType.Int) With {.Value = Me.FillParameter(_NumRibMuse)})
            ' The base class turns the procedure's result into the Boolean success flag.
            Return Me.ProcessEntityWithUpdateResults(qr)
        End Function

        ''' <summary>
        ''' Raises the <see cref="E:Validating"></see> event.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            ' Base validation runs first. The checks below then stop at the first failure, so only
            ' one warning is ever shown. For example, with both the IBAN and the BIC empty, the
            ' user sees only the IBAN message.
            MyBase.OnValidating(e)

            ' Code titre Muse requis.
            If (Me.CodeMuseTitre <= 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete _
                                           , "Le code du titre Muse rattaché à cette information SEPA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' IBAN requis.
            If (String.IsNullOrEmpty(_Iban)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete _
                                           , "L'IBAN de cette information SEPA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Code BIC requis.
            If (String.IsNullOrEmpty(_Bic)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete _
                                           , "Le code BIC de cette information SEPA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Numéro unique de mandat SEPA requis.
            If (String.IsNullOrEmpty(_RefUniqueMandat)) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete _
                                           , "Le numéro RUM de cette information SEPA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Numéro de RIB Muse requis.
            If (Me.NumeroRibMuse <= 0) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete _
                                           , "Le numero de RIB Muse rattaché à cette information SEPA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Reaching this point leaves e.Validated as the base class set it.
            Return
        End Sub

        ''' <summary>
        ''' Identité de l'objet métier.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The key is formatted as an invariant-culture number, so title 1234 gives "1234"
                ' whatever the user's culture.
                Return Me.CodeMuseTitre.ToNumberInvariantString
            End Get
        End Property

        ''' <summary>
        ''' Titre de l'objet métier.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "SEPA Muse"
            End Get
        End Property

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property CodeMuseTitre() As Integer
            Get
                ' The key is stored as an Object in the base class and converted back here on
                ' every read.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        Public Property Iban() As String
            Get
                Return _Iban
            End Get
            Set(ByVal value As String)
                ' Object.Equals treats Nothing and "" as different values. Setting "" on a freshly
                ' created instance therefore still raises the changing and changed notifications.
                If Not Object.Equals(_Iban, value) Then
                    MyBase.OnPropertyChanging("Iban")
                    _Iban = value
                    MyBase.OnPropertyChanged("Iban")
                End If
            End Set
        End Property

        Public Property Bic() As String
            Get
                Return _Bic
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Bic, value) Then
                    MyBase.OnPropertyChanging("Bic")
                    _Bic = value
                    MyBase.OnPropertyChanged("Bic")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nom de la banque.
        ''' </summary>
        Public Property NomBanque() As String
            Get
                Return _NomBanque
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NomBanque, value) Then
                    MyBase.OnPropertyChanging("NomBanque")
                    _NomBanque = value
                    MyBase.OnPropertyChanged("NomBanque")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Numéro unique de mandat SEPA.
        ''' </summary>
        Public Property ReferenceUniqueMandat() As String
            Get
                Return _RefUniqueMandat
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_RefUniqueMandat, value) Then
                    ' TypeInitialisationSepa is derived from this field, so both property names
                    ' are signalled together to keep bound views in sync.
                    MyBase.OnPropertyChanging("ReferenceUniqueMandat", "TypeInitialisationSepa")
                    _RefUniqueMandat = value
                    MyBase.OnPropertyChanged("ReferenceUniqueMandat", "TypeInitialisationSepa")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Type de constitution de la mise en place Sepa.
        ''' </summary>
        Public ReadOnly Property TypeInitialisationSepa() As TypeInitSepa
            Get
                ' A Nothing or empty reference gives NonDefini.
                If String.IsNullOrEmpty(_RefUniqueMandat) Then
                    Return TypeInitSepa.NonDefini
                Else
                    ' The prefix test is ordinal. "++X12" gives Constituee and "X12" gives
                    ' EnCours; a single leading "+" also counts as EnCours.
                    Return If(_RefUniqueMandat.StartsWith("++", StringComparison.Ordinal) _
                              , TypeInitSepa.Constituee, TypeInitSepa.EnCours)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Numéro de RIB Muse associé.
        ''' </summary>
        Public Property NumeroRibMuse() As Integer
            Get
                Return _NumRibMuse
            End Get
            Set(ByVal value As Integer)
                ' Both Integers are boxed for the comparison, and equal values compare equal, so
                ' re-assigning the same number raises no notification.
                If Not Object.Equals(_NumRibMuse, value) Then
                    MyBase.OnPropertyChanging("NumeroRibMuse")
                    _NumRibMuse = value
                    MyBase.OnPropertyChanged("NumeroRibMuse")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique s'il s'agit des informations initiales associées au <see cref="RibMuse" /> ou non.
        ''' </summary>
        Public ReadOnly Property IsFirst As Boolean
            Get
                ' Queries the database on every read. If the mandate reference is Nothing,
                ' LoadFirst throws ArgumentNullException, but an empty string is passed to the
                ' procedure as is. Example: titles 10 and 12 share a mandate reference and the
                ' procedure returns title 10, so IsFirst is True for 10 and False for 12. It is
                ' also True when no row comes back.
                Dim sepaInit As SepaMuse = SepaMuse.LoadFirst(Me.ReferenceUniqueMandat)
                Return (sepaInit Is Nothing OrElse sepaInit.CodeMuseTitre = Me.CodeMuseTitre)
            End Get
        End Property

#End Region

#Region " Méthodes publiques "

        ''' <summary>
        ''' Modification technique (changement après duplication de titre pour un changement de meunier)
        ''' </summary>
        ''' <param name="cdMuseTitre">Nouveau code titre Muse.</param>
        Friend Sub SetCodeMuseTitre(ByVal cdMuseTitre As Integer)
            ' Changes the primary key itself, wrapped in change notifications under the name
            ' CodeMuseTitre. Because the method is Friend, only code in this assembly can call it,
            ' and nothing happens when the value is unchanged.
            If Not Object.Equals(Me.CodeMuseTitre, cdMuseTitre) Then
                MyBase.OnPropertyChanging("CodeMuseTitre")
                MyBase.SetObjectDatabasePrimaryKeyValue(cdMuseTitre, True)
                MyBase.OnPropertyChanged("CodeMuseTitre")
            End If
        End Sub

#End Region

#Region " Méthodes partagées "

        ''' <summary>
        ''' Lecture d'informations Sepa.
        ''' </summary>
        ''' <param name="cdMuseTitre">Code titre Muse.</param>
        ''' <returns>Ligne de données avec les informations voulues.</returns>
        Private Shared Function ReadData(ByVal cdMuseTitre As Integer) As DataRow
            ' Shared by Load and ReloadDataRow. GetDataRow can return Nothing, so callers must
            ' test the result.
            Dim dbWrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim arrSqlParam As SqlParameter() = _
                New SqlParameter() {New SqlParameter("@CdMuseTitre" _
                                                     , cdMuseTitre)}
            Return dbWrk.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_MUSE_SEPA" _
                                    , arrSqlParam)
        End Function

        ''' <summary>
        ''' Récupère les informations Sepa associées à un titre Muse donné.
        ''' </summary>
        ''' <param name="titMuse">Le <see cref="TitreMuse" /> concerné.</param>
        ''' <returns>Objet <see cref="SepaMuse" /></returns>
        Public Shared Function Load(ByVal titMuse As TitreMuse) As SepaMuse
            If (titMuse Is Nothing) Then
                Throw New ArgumentNullException("titMuse")
            End If
            ' Reads by the title's identifier. A title with no SEPA row gives Nothing, not an
            ' empty instance.
            Dim dRow As DataRow = SepaMuse.ReadData(titMuse.IdMuseTitre)
            If dRow IsNot Nothing Then Return New SepaMuse(dRow, 1)
            Return Nothing
        End Function

        ''' <summary>
        ''' Récupère les premières informations Sepa associées à un numéro RUM donné.
        ''' </summary>
        ''' <param name="rum">Le numéro RUM associé.</param>
        ''' <returns>Objet <see cref="SepaMuse" /></returns>
        Public Shared Function LoadFirst(ByVal rum As String) As SepaMuse
            ' Only Nothing is rejected here. An empty mandate reference goes to the procedure
            ' unchanged.
            If (rum Is Nothing) Then
                Throw New ArgumentNullException("rum")
            End If
            Dim dbWrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim arrSqlParam As SqlParameter() = _
                New SqlParameter() {New SqlParameter("@RefUniqueMandat", rum)}
            Dim dRow As DataRow = dbWrk.GetDataRow(CommandType.StoredProcedure, "dbo.sp_getfirst_FAC_MUSE_SEPA_Rum" _
                                                   , arrSqlParam)
            ' Which row counts as "first" is decided by the stored procedure. The result is
            ' Nothing when no row matches.
            If dRow IsNot Nothing Then Return New SepaMuse(dRow, 1)
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
