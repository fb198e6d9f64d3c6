' Wraps one liquidation record whose column values arrive in a DataRow, converts them into typed
' fields and exposes them through read-only properties for subclasses to specialise.
' FillEntityFromDataRow maps each column with fixed defaults for nulls and then derives a
' composite identifier from five of the fields, which the Lettrage properties read. The same set
' of fields is written and read back in one fixed order by the fast-serializer overrides, and
' IntegrerTitreMuse copies or clears them all at once. Reloading and saving to a database are
' refused by design. Only UpdateTiers and InternalCodeComptabilite change state after
' construction, the latter rebuilding the identifier.
Imports System.Data

Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Gestion
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Each subclass passes its own Type to a constructor, which stores it in _ParentType; this
    ''' class only serializes that value and never reads it for any other purpose. Apart from the
    ''' tiers pair and the accounting code, callers can only read the data, so new values normally
    ''' come from a DataRow, a deserialization or IntegrerTitreMuse.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseLiquidationMuse
        Inherits InterServicesUpdatableDataEntity

#Region " Constructeur(s) / Destructeur "

        ''' <summary>
        ''' Used when the record comes from a query result; the row and its position go to the base
        ''' entity, and the column mapping itself lives in FillEntityFromDataRow.
        ''' </summary>
        Protected Sub New(ByVal tParentType As Type, ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
            _ParentType = tParentType
        End Sub

        ''' <summary>
        ''' Builds a record with no backing row: the establishment, accounting, type and journal
        ''' codes get fixed literal strings, the year comes from the date and the piece number from
        ''' numTitre, while every other field stays at its type default (Nothing for strings, 0,
        ''' Date.MinValue).
        ''' </summary>
        Protected Sub New(ByVal tParentType As Type, ByVal dtTitre As Date, ByVal numTitre As Integer)
            MyBase.new()
            _ParentType = tParentType

            _COETAB = "XXXXX"
            _COCOMP = "XX"
            _TYLIQU = "XX"
            ' Date.Year is an Integer from 1 to 9999, so the narrowing to the Short field cannot
            ' overflow.
            _EXERCI = dtTitre.Year
            _JOLIQU = "XX"
            ' _NUMAND is not set and stays 0, and _IdentifiantTitre is never built here, so
            ' IdentifiantTitre is Nothing and all three Lettrage properties return String.Empty
            ' for an instance made this way.
            _NULIQU = numTitre
        End Sub

        ''' <summary>
        ''' Serialization constructor paired with GetObjectData; it only defers to the base, and any
        ''' field that the fast serializer does not carry would need to be initialised here.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            'Initialiser ici les propriétés et champs non sérialisés
        End Sub

        ''' <summary>
        ''' Overridden only to forward to the base implementation; the SecurityCritical attribute is
        ''' kept so the override has the same security level as the method it replaces.
        ''' </summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The write order below is a contract with InternalDeserializeOwnedData: each value must
        ''' be read back at the same position with a matching reader method. A new field has to be
        ''' added to both methods at the same place, and also to IntegrerTitreMuse and
        ''' FillEntityFromDataRow, or the stream shifts and every later field is read wrong.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            'On utilise la méthode SerializationWriter.WriteOptimized(<type>) à la place de writer.Write(<type>)
            'car elle peut sérialiser n'importe quelle donnée sans avoir à connaître s'il s'agit d'un type de référence ou de
            ' valeur ni sa taille réelle. Sauf cas particulier, on ne privilégiera l'utlisation de SerializationWriter.WriteUnoptimized
            ' car si le type des éléments est de taille fixe, l'appel à WriteOptimized n'aura aucun impact dans les faits.

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' The base entity's data goes first, so the reader must also consume the base part
            ' before reading the fields of this class.
            MyBase.InternalSerializeOwnedData(writer, context)

            'Sérialiser ici les variables privées de la classe : writer.WriteOptimized(<variable>)
            writer.WriteObject(_IdentifiantTitre)
            ' The accounting code is serialized raw; InternalComptabilite resolves it again on
            ' each access, so no Comptabilite object travels in the stream.
            writer.WriteOptimized(_InternalCdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_COCOMP)
            writer.WriteOptimized(_TYLIQU)
            ' _EXERCI is a Short, so the Short overload is chosen; it must stay paired with
            ' ReadOptimizedInt16 on the read side.
            writer.WriteOptimized(_EXERCI)
            writer.WriteOptimized(_JOLIQU)
            writer.WriteOptimized(_NULIQU)
            writer.WriteOptimized(_NUBORD)
            writer.WriteOptimized(_DASAIS)
            writer.WriteOptimized(_NUPRMA)
            writer.WriteOptimized(_NUMAND)
            writer.WriteOptimized(_REMAND)
            writer.WriteOptimized(_COBILA)
            writer.WriteOptimized(_NATIER)
            writer.WriteOptimized(_COTIER)
            writer.WriteOptimized(_ANREMA)
            writer.WriteOptimized(_TYMARC)
            writer.WriteOptimized(_NUMARC)
            writer.WriteOptimized(_NUFACT)
            writer.WriteOptimized(_DAFACT)
            ' Decimal amounts from here on are paired with ReadOptimizedDecimal; changing a
            ' field's type means changing both sides.
            writer.WriteOptimized(_MONTTC)
            writer.WriteOptimized(_CODEVI)
            writer.WriteOptimized(_TACHAN)
            writer.WriteOptimized(_MOTTEU)
            writer.WriteOptimized(_DAECHE)
            writer.WriteOptimized(_ZOUTI1)
            writer.WriteOptimized(_ZOUTI2)
            writer.WriteOptimized(_ZOUTI3)
            writer.WriteOptimized(_STLIQU)
            writer.WriteOptimized(_AVANCE)
            writer.WriteOptimized(_DENULI)
            writer.WriteOptimized(_NOLIGN)
            writer.WriteOptimized(_MOHTLI)
            writer.WriteOptimized(_MOTTLI)
            writer.WriteOptimized(_MORETE)
            writer.WriteOptimized(_ZOCOCH)
            writer.WriteOptimized(_CLLIQU)
            writer.WriteOptimized(_TYCOMM)
            writer.WriteOptimized(_NUCOMM)
            writer.WriteOptimized(_REOPRE)
            writer.WriteOptimized(_NUTIPA)
            writer.WriteOptimized(_TYTIRE)
            writer.WriteOptimized(_ARFACT)
            writer.WriteOptimized(_COBUDG)
            writer.WriteOptimized(_NUPIVE)
            writer.WriteOptimized(_COREPA)
            writer.WriteOptimized(_DESTIN)
            writer.WriteOptimized(_LIBEL1)
            writer.WriteOptimized(_LIBEL2)
            writer.WriteOptimized(_LIBEL3)
            writer.WriteOptimized(_LIBEL4)
            writer.WriteOptimized(_LIBEL5)
            writer.WriteOptimized(CShort(_CHPAPR))
            writer.WriteOptimized(_COCOEX)
            writer.WriteOptimized(CShort(_PIREEX))
            writer.WriteOptimized(CShort(_PODEST))
            writer.WriteOptimized(CShort(_PRINTE))
            writer.WriteOptimized(_DASEFA)
            writer.WriteOptimized(_OBSERV)
            writer.WriteOptimized(_DELAI1)
            writer.WriteOptimized(CShort(_LIINMO))
            writer.WriteOptimized(_NUMAIM)
            writer.WriteOptimized(_LIVIRE)
            writer.WriteOptimized(_NUCHEP)
            writer.WriteOptimized(_RASOTI)
            writer.WriteOptimized(_ADTIE1)
            writer.WriteOptimized(_ADTIE2)
            writer.WriteOptimized(_ADTIE3)
            writer.WriteOptimized(_ADTIE4)
            writer.WriteOptimized(_ADTIE5)
            writer.WriteOptimized(_COPOTI)
            writer.WriteOptimized(_VITIER)
            writer.WriteOptimized(_PATIER)
            ' The parent type is written last and read last by ReadOptimizedType; new fields
            ' should go before it only if the reader is changed in step.
            writer.WriteOptimized(_ParentType)
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: the base data is read first, then each field in
        ''' exactly the order it was written, with reader methods chosen to match the field types.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            'Initialiser ici les variables privée de la classe à partir du lecteur : <Variable> = reader.ReadOptimized<type>()
            With reader
                ' The identifier was written with WriteObject, so it comes back whole through
                ' ReadObject and is not rebuilt from the key fields read afterwards.
                _IdentifiantTitre = .ReadObject
                _InternalCdComptabilite = .ReadOptimizedString
                _COETAB = .ReadOptimizedString
                _COCOMP = .ReadOptimizedString
                _TYLIQU = .ReadOptimizedString
                ' Int16 read to match the Short overload used when _EXERCI was written.
                _EXERCI = .ReadOptimizedInt16
                _JOLIQU = .ReadOptimizedString
                _NULIQU = .ReadOptimizedInt32
                _NUBORD = .ReadOptimizedString
                _DASAIS = .ReadOptimizedDateTime
                _NUPRMA = .ReadOptimizedInt32
                _NUMAND = .ReadOptimizedInt32
                _REMAND = .ReadOptimizedInt32
                _COBILA = .ReadOptimizedString
                _NATIER = .ReadOptimizedString
                _COTIER = .ReadOptimizedString
                _ANREMA = .ReadOptimizedInt16
                _TYMARC = .ReadOptimizedString
                _NUMARC = .ReadOptimizedInt32
                _NUFACT = .ReadOptimizedString
                _DAFACT = .ReadOptimizedDateTime
                _MONTTC = .ReadOptimizedDecimal
                _CODEVI = .ReadOptimizedString
                _TACHAN = .ReadOptimizedDecimal
                _MOTTEU = .ReadOptimizedDecimal
                _DAECHE = .ReadOptimizedDateTime
                _ZOUTI1 = .ReadOptimizedString
                _ZOUTI2 = .ReadOptimizedString
                _ZOUTI3 = .ReadOptimizedString
                _STLIQU = .ReadOptimizedString
                _AVANCE = .ReadOptimizedString
                _DENULI = .ReadOptimizedInt16
                _NOLIGN = .ReadOptimizedInt16
                _MOHTLI = .ReadOptimizedDecimal
                _MOTTLI = .ReadOptimizedDecimal
                _MORETE = .ReadOptimizedDecimal
                _ZOCOCH = .ReadOptimizedString
                _CLLIQU = .ReadOptimizedString
                _TYCOMM = .ReadOptimizedString
                _NUCOMM = .ReadOptimizedInt32
                _REOPRE = .ReadOptimizedString
                _NUTIPA = .ReadOptimizedInt16
                _TYTIRE = .ReadOptimizedString
                _ARFACT = .ReadOptimizedDateTime
                _COBUDG = .ReadOptimizedString
                _NUPIVE = .ReadOptimizedInt32
                _COREPA = .ReadOptimizedString
                _DESTIN = .ReadOptimizedString
                _LIBEL1 = .ReadOptimizedString
                _LIBEL2 = .ReadOptimizedString
                _LIBEL3 = .ReadOptimizedString
                _LIBEL4 = .ReadOptimizedString
                _LIBEL5 = .ReadOptimizedString
                _CHPAPR = .ReadByte
                _COCOEX = .ReadOptimizedString
                _PIREEX = .ReadByte
                _PODEST = .ReadByte
                _PRINTE = .ReadByte
                _DASEFA = .ReadOptimizedDateTime
                _OBSERV = .ReadOptimizedString
                _DELAI1 = .ReadOptimizedInt16
                _LIINMO = .ReadByte
                _NUMAIM = .ReadOptimizedInt32
                _LIVIRE = .ReadOptimizedString
                _NUCHEP = .ReadOptimizedString
                _RASOTI = .ReadOptimizedString
                _ADTIE1 = .ReadOptimizedString
                _ADTIE2 = .ReadOptimizedString
                _ADTIE3 = .ReadOptimizedString
                _ADTIE4 = .ReadOptimizedString
                _ADTIE5 = .ReadOptimizedString
                _COPOTI = .ReadOptimizedString
                _VITIER = .ReadOptimizedString
                _PATIER = .ReadOptimizedString
                ' Last value in the stream; reading anything after it would consume data that
                ' belongs to whatever follows this entity.
                _ParentType = .ReadOptimizedType
            End With
        End Sub

#End Region

#Region " Public MustOverride "

        ''' <summary>
        ''' The entity cannot be refreshed from its source; the getter delegates to the base helper,
        ''' and Nothing is returned only if that helper comes back without throwing.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Saving is not supported whatever the mode; the base helper is called first, and False is
        ''' returned only if that helper comes back without throwing.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ThrowNoSaveToDatabaseSupportException()
            Return False
        End Function

        ''' <summary>
        ''' Every column named below must exist in the row's table, since DataRow.IsNull(String) and
        ''' the string indexer raise ArgumentException for an unknown column. A null value gives
        ''' String.Empty for text, 0 for numbers, 0D for amounts and Date.MinValue for dates, the
        ''' same values IntegrerTitreMuse uses when clearing. CShort, CInt and CByte raise
        ''' OverflowException or InvalidCastException on out-of-range or non-numeric data.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' correction des erreurs de LORDAREN à l'éxtraction : OBSERV -> OBESRV
            If dRow.Table.Columns.Contains("OBESRV") Then dRow.Table.Columns("OBESRV").ColumnName = "OBSERV"
            ' The column rename on the line above changes the shared DataTable, so every row of
            ' that table and any other reader of it see the column as OBSERV afterwards; for later
            ' rows Contains returns False and the rename is skipped.
            _COETAB = If(Not dRow.IsNull("COETAB"), dRow("COETAB").ToString, String.Empty)
            _COCOMP = If(Not dRow.IsNull("COCOMP"), dRow("COCOMP").ToString, String.Empty)
            _TYLIQU = If(Not dRow.IsNull("TYLIQU"), dRow("TYLIQU").ToString, String.Empty)
            ' The year is narrowed to Short; a database value above 32767 raises OverflowException
            ' instead of being truncated.
            _EXERCI = If(Not dRow.IsNull("EXERCI"), CShort(dRow("EXERCI")), 0)
            _JOLIQU = If(Not dRow.IsNull("JOLIQU"), dRow("JOLIQU").ToString, String.Empty)
            _NULIQU = If(Not dRow.IsNull("NULIQU"), CInt(dRow("NULIQU")), 0)
            _NUBORD = If(Not dRow.IsNull("NUBORD"), dRow("NUBORD").ToString, String.Empty)
            ' Date columns go through TransformDateFromDatabase rather than a direct cast, so both
            ' real dates and numeric date encodings are accepted, and anything unparseable becomes
            ' Date.MinValue instead of an error.
            _DASAIS = If(Not dRow.IsNull("DASAIS"), TransformDateFromDatabase(dRow("DASAIS")), Date.MinValue)
            _NUPRMA = If(Not dRow.IsNull("NUPRMA"), CInt(dRow("NUPRMA")), 0)
            _NUMAND = If(Not dRow.IsNull("NUMAND"), CInt(dRow("NUMAND")), 0)
            _REMAND = If(Not dRow.IsNull("REMAND"), CInt(dRow("REMAND")), 0)
            _COBILA = If(Not dRow.IsNull("COBILA"), dRow("COBILA").ToString, String.Empty)
            _NATIER = If(Not dRow.IsNull("NATIER"), dRow("NATIER").ToString, String.Empty)
            _COTIER = If(Not dRow.IsNull("COTIER"), dRow("COTIER").ToString, String.Empty)
            _ANREMA = If(Not dRow.IsNull("ANREMA"), CShort(dRow("ANREMA")), 0)
            _TYMARC = If(Not dRow.IsNull("TYMARC"), dRow("TYMARC").ToString, String.Empty)
            _NUMARC = If(Not dRow.IsNull("NUMARC"), CInt(dRow("NUMARC")), 0)
            _NUFACT = If(Not dRow.IsNull("NUFACT"), dRow("NUFACT").ToString, String.Empty)
            _DAFACT = If(Not dRow.IsNull("DAFACT"), TransformDateFromDatabase(dRow("DAFACT")), Date.MinValue)
            ' CDec keeps the full decimal precision of the column value; a null amount becomes 0D,
            ' so a zero here does not tell a stored zero apart from a missing value.
            _MONTTC = If(Not dRow.IsNull("MONTTC"), CDec(dRow("MONTTC")), 0D)
            _CODEVI = If(Not dRow.IsNull("CODEVI"), dRow("CODEVI").ToString, String.Empty)
            _TACHAN = If(Not dRow.IsNull("TACHAN"), CDec(dRow("TACHAN")), 0D)
            _MOTTEU = If(Not dRow.IsNull("MOTTEU"), CDec(dRow("MOTTEU")), 0D)
            _DAECHE = If(Not dRow.IsNull("DAECHE"), TransformDateFromDatabase(dRow("DAECHE")), Date.MinValue)
            _ZOUTI1 = If(Not dRow.IsNull("ZOUTI1"), dRow("ZOUTI1").ToString, String.Empty)
            _ZOUTI2 = If(Not dRow.IsNull("ZOUTI2"), dRow("ZOUTI2").ToString, String.Empty)
            _ZOUTI3 = If(Not dRow.IsNull("ZOUTI3"), dRow("ZOUTI3").ToString, String.Empty)
            _STLIQU = If(Not dRow.IsNull("STLIQU"), dRow("STLIQU").ToString, String.Empty)
            _AVANCE = If(Not dRow.IsNull("AVANCE"), dRow("AVANCE").ToString, String.Empty)
            _DENULI = If(Not dRow.IsNull("DENULI"), CShort(dRow("DENULI")), 0)
            _NOLIGN = If(Not dRow.IsNull("NOLIGN"), CShort(dRow("NOLIGN")), 0)
            _MOHTLI = If(Not dRow.IsNull("MOHTLI"), CDec(dRow("MOHTLI")), 0D)
            _MOTTLI = If(Not dRow.IsNull("MOTTLI"), CDec(dRow("MOTTLI")), 0D)
            _MORETE = If(Not dRow.IsNull("MORETE"), CDec(dRow("MORETE")), 0D)
            _ZOCOCH = If(Not dRow.IsNull("ZOCOCH"), dRow("ZOCOCH").ToString, String.Empty)
            _CLLIQU = If(Not dRow.IsNull("CLLIQU"), dRow("CLLIQU").ToString, String.Empty)
            _TYCOMM = If(Not dRow.IsNull("TYCOMM"), dRow("TYCOMM").ToString, String.Empty)
            _NUCOMM = If(Not dRow.IsNull("NUCOMM"), CInt(dRow("NUCOMM")), 0)
            _REOPRE = If(Not dRow.IsNull("REOPRE"), dRow("REOPRE").ToString, String.Empty)
            _NUTIPA = If(Not dRow.IsNull("NUTIPA"), CShort(dRow("NUTIPA")), 0)
            _TYTIRE = If(Not dRow.IsNull("TYTIRE"), dRow("TYTIRE").ToString, String.Empty)
            _ARFACT = If(Not dRow.IsNull("ARFACT"), TransformDateFromDatabase(dRow("ARFACT")), Date.MinValue)
            _COBUDG = If(Not dRow.IsNull("COBUDG"), dRow("COBUDG").ToString, String.Empty)
            _NUPIVE = If(Not dRow.IsNull("NUPIVE"), CInt(dRow("NUPIVE")), 0)
            _COREPA = If(Not dRow.IsNull("COREPA"), dRow("COREPA").ToString, String.Empty)
            _DESTIN = If(Not dRow.IsNull("DESTIN"), dRow("DESTIN").ToString, String.Empty)
            _LIBEL1 = If(Not dRow.IsNull("LIBEL1"), dRow("LIBEL1").ToString, String.Empty)
            _LIBEL2 = If(Not dRow.IsNull("LIBEL2"), dRow("LIBEL2").ToString, String.Empty)
            _LIBEL3 = If(Not dRow.IsNull("LIBEL3"), dRow("LIBEL3").ToString, String.Empty)
            _LIBEL4 = If(Not dRow.IsNull("LIBEL4"), dRow("LIBEL4").ToString, String.Empty)
            _LIBEL5 = If(Not dRow.IsNull("LIBEL5"), dRow("LIBEL5").ToString, String.Empty)
            ' The flag-like Byte columns go through CByte, so a stored value outside 0 to 255
            ' raises OverflowException.
            _CHPAPR = If(Not dRow.IsNull("CHPAPR"), CByte(dRow("CHPAPR")), 0)
            _COCOEX = If(Not dRow.IsNull("COCOEX"), dRow("COCOEX").ToString, String.Empty)
            _PIREEX = If(Not dRow.IsNull("PIREEX"), CByte(dRow("PIREEX")), 0)
            _PODEST = If(Not dRow.IsNull("PODEST"), CByte(dRow("PODEST")), 0)
            _PRINTE = If(Not dRow.IsNull("PRINTE"), CByte(dRow("PRINTE")), 0)
            _DASEFA = If(Not dRow.IsNull("DASEFA"), TransformDateFromDatabase(dRow("DASEFA")), Date.MinValue)
            ' Read under the corrected name, which works because the rename above has already run
            ' on this table.
            _OBSERV = If(Not dRow.IsNull("OBSERV"), dRow("OBSERV").ToString, String.Empty)
            _DELAI1 = If(Not dRow.IsNull("DELAI1"), CShort(dRow("DELAI1")), 0)
            _LIINMO = If(Not dRow.IsNull("LIINMO"), CByte(dRow("LIINMO")), 0)
            _NUMAIM = If(Not dRow.IsNull("NUMAIM"), CInt(dRow("NUMAIM")), 0)
            _LIVIRE = If(Not dRow.IsNull("LIVIRE"), dRow("LIVIRE").ToString, String.Empty)
            _NUCHEP = If(Not dRow.IsNull("NUCHEP"), dRow("NUCHEP").ToString, String.Empty)
            _RASOTI = If(Not dRow.IsNull("RASOTI"), dRow("RASOTI").ToString, String.Empty)
            _ADTIE1 = If(Not dRow.IsNull("ADTIE1"), dRow("ADTIE1").ToString, String.Empty)
            _ADTIE2 = If(Not dRow.IsNull("ADTIE2"), dRow("ADTIE2").ToString, String.Empty)
            _ADTIE3 = If(Not dRow.IsNull("ADTIE3"), dRow("ADTIE3").ToString, String.Empty)
            _ADTIE4 = If(Not dRow.IsNull("ADTIE4"), dRow("ADTIE4").ToString, String.Empty)
            _ADTIE5 = If(Not dRow.IsNull("ADTIE5"), dRow("ADTIE5").ToString, String.Empty)
            _COPOTI = If(Not dRow.IsNull("COPOTI"), dRow("COPOTI").ToString, String.Empty)
            _VITIER = If(Not dRow.IsNull("VITIER"), dRow("VITIER").ToString, String.Empty)
            _PATIER = If(Not dRow.IsNull("PATIER"), dRow("PATIER").ToString, String.Empty)

            ' The identifier is built only when the liquidation type and MUSE accounting code are
            ' non-empty and both the mandate number and year are positive; otherwise it is
            ' Nothing. For example, TYLIQU "A", COCOMP "B", EXERCI 2010 but a null NUMAND (read as
            ' 0) gives Nothing. Or evaluates every test, which is harmless since none has side
            ' effects. InternalComptabilite is resolved from _InternalCdComptabilite as it stands
            ' at this moment; setting InternalCodeComptabilite later rebuilds the identifier.
            _IdentifiantTitre = If(String.IsNullOrEmpty(_TYLIQU) Or String.IsNullOrEmpty(_COCOMP) Or _NUMAND <= 0 Or _EXERCI <= 0, Nothing, New IdentifiantTitreMuse(InternalComptabilite, _COETAB, _TYLIQU, New Annee(_EXERCI), _COCOMP, _JOLIQU, _NULIQU, _NUMAND))

        End Sub

#End Region

#Region " Public Member Properties "

        ''' <summary>
        ''' Nothing whenever FillEntityFromDataRow found the key incomplete, when the title
        ''' constructor was used, or after IntegrerTitreMuse(Nothing); callers must test for Nothing
        ''' before use.
        ''' </summary>
        Public ReadOnly Property IdentifiantTitre() As IdentifiantTitreMuse
            Get
                Return _IdentifiantTitre
            End Get
        End Property

        ''' <summary>
        ''' Forwarded from the identifier; String.Empty stands for a missing identifier, so an empty
        ''' result does not mean the identifier holds an empty value.
        ''' </summary>
        Public ReadOnly Property Lettrage() As String
            Get
                Return If(_IdentifiantTitre IsNot Nothing, _IdentifiantTitre.Lettrage, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Same Nothing-to-empty rule as Lettrage, reading the identifier's LettrageCARA value.
        ''' </summary>
        Public ReadOnly Property LettrageCARA() As String
            Get
                Return If(_IdentifiantTitre IsNot Nothing, _IdentifiantTitre.LettrageCARA, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Same Nothing-to-empty rule as Lettrage, reading the identifier's LettrageCAIA value.
        ''' </summary>
        Public ReadOnly Property LettrageCAIA() As String
            Get
                Return If(_IdentifiantTitre IsNot Nothing, _IdentifiantTitre.LettrageCAIA, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Looked up again through Comptabilite.GetComptabilite on every access rather than cached,
        ''' so it always follows the current _InternalCdComptabilite.
        ''' </summary>
        Protected Friend ReadOnly Property InternalComptabilite() As Comptabilite
            Get
                Return Comptabilite.GetComptabilite(_InternalCdComptabilite)
            End Get
        End Property

        ''' <summary>
        ''' The only way outside this class to set the accounting code; the setter does not raise
        ''' property change notifications.
        ''' </summary>
        Protected Friend Property InternalCodeComptabilite() As String
            Get
                Return _InternalCdComptabilite
            End Get
            Set(ByVal value As String)
                _InternalCdComptabilite = value

                ' The identifier holds a Comptabilite, so after the code changes it is rebuilt
                ' from the old identifier plus the new accounting; when it was Nothing it stays
                ' Nothing, because the key fields are not checked again here.
                If _IdentifiantTitre IsNot Nothing Then _IdentifiantTitre = New IdentifiantTitreMuse(InternalComptabilite, _IdentifiantTitre)
            End Set
        End Property

        Public ReadOnly Property CodeEtablissement() As String
            Get
                Return _COETAB
            End Get
        End Property

        Public ReadOnly Property CodeComptabiliteMuse() As String
            Get
                Return _COCOMP
            End Get
        End Property

        Public ReadOnly Property TypeLiquidation() As String
            Get
                Return _TYLIQU
            End Get
        End Property

        ''' <summary>
        ''' Zero when the column was null, and such a record never receives an identifier.
        ''' </summary>
        Public ReadOnly Property ExerciceMuse() As Short
            Get
                Return _EXERCI
            End Get
        End Property

        Public ReadOnly Property JournalLiquidation() As String
            Get
                Return _JOLIQU
            End Get
        End Property

        Public ReadOnly Property NumeroLiquidation() As Integer
            Get
                Return _NULIQU
            End Get
        End Property

        Public ReadOnly Property NumeroBordereau() As String
            Get
                Return _NUBORD
            End Get
        End Property

        Public ReadOnly Property DateSaisie() As Date
            Get
                Return _DASAIS
            End Get
        End Property

        Public ReadOnly Property NumeroPreMandat() As Integer
            Get
                Return _NUPRMA
            End Get
        End Property

        ''' <summary>
        ''' A value of 0 or below is one of the conditions that leaves IdentifiantTitre at Nothing.
        ''' </summary>
        Public ReadOnly Property NumeroMandat() As Integer
            Get
                Return _NUMAND
            End Get
        End Property

        Public ReadOnly Property ReferenceMandat() As Integer
            Get
                Return _REMAND
            End Get
        End Property

        Public ReadOnly Property CompteBilan() As String
            Get
                Return _COBILA
            End Get
        End Property

        Public ReadOnly Property NatureTiers() As String
            Get
                Return _NATIER
            End Get
        End Property

        Public ReadOnly Property CodeTiers() As String
            Get
                Return _COTIER
            End Get
        End Property

        Public ReadOnly Property AnneeReferenceMarche() As Short
            Get
                Return _ANREMA
            End Get
        End Property

        Public ReadOnly Property TypeMarche() As String
            Get
                Return _TYMARC
            End Get
        End Property

        Public ReadOnly Property NumeroMarche() As Integer
            Get
                Return _NUMARC
            End Get
        End Property

        Public ReadOnly Property NumeroFacture() As String
            Get
                Return _NUFACT
            End Get
        End Property

        Public ReadOnly Property DateFacture() As Date
            Get
                Return _DAFACT
            End Get
        End Property

        ''' <summary>
        ''' Amount as stored, with no conversion; MontantEuro is a separate stored column and is not
        ''' computed from this value and TauxChange.
        ''' </summary>
        Public ReadOnly Property MontantTtc() As Decimal
            Get
                Return _MONTTC
            End Get
        End Property

        Public ReadOnly Property CodeDevise() As String
            Get
                Return _CODEVI
            End Get
        End Property

        Public ReadOnly Property TauxChange() As Decimal
            Get
                Return _TACHAN
            End Get
        End Property

        Public ReadOnly Property MontantEuro() As Decimal
            Get
                Return _MOTTEU
            End Get
        End Property

        Public ReadOnly Property DateEcheance() As Date
            Get
                Return _DAECHE
            End Get
        End Property

        Public ReadOnly Property ZoneUtilitaire1() As String
            Get
                Return _ZOUTI1
            End Get
        End Property

        Public ReadOnly Property ZoneUtilitaire2() As String
            Get
                Return _ZOUTI2
            End Get
        End Property

        Public ReadOnly Property ZoneUtilitaire3() As String
            Get
                Return _ZOUTI3
            End Get
        End Property

        Public ReadOnly Property StatutLiquidation() As String
            Get
                Return _STLIQU
            End Get
        End Property

        Public ReadOnly Property Avancement() As String
            Get
                Return _AVANCE
            End Get
        End Property

        ''' <summary>
        ''' Read from the row as given; nothing here checks it against NombreLigne.
        ''' </summary>
        Public ReadOnly Property DernierNumeroLigne() As Short
            Get
                Return _DENULI
            End Get
        End Property

        Public ReadOnly Property NombreLigne() As Short
            Get
                Return _NOLIGN
            End Get
        End Property

        Public ReadOnly Property MontantHTLigne() As Decimal
            Get
                Return _MOHTLI
            End Get
        End Property

        Public ReadOnly Property MontantTtcLigne() As Decimal
            Get
                Return _MOTTLI
            End Get
        End Property

        Public ReadOnly Property MontantRetenues() As Decimal
            Get
                Return _MORETE
            End Get
        End Property

        Public ReadOnly Property ZoneACocher() As String
            Get
                Return _ZOCOCH
            End Get
        End Property

        Public ReadOnly Property ClefLiquidation() As String
            Get
                Return _CLLIQU
            End Get
        End Property

        Public ReadOnly Property TypeCommande() As String
            Get
                Return _TYCOMM
            End Get
        End Property

        Public ReadOnly Property NumeroCommande() As Integer
            Get
                Return _NUCOMM
            End Get
        End Property

        Public ReadOnly Property ReferenceOpRecouv() As String
            Get
                Return _REOPRE
            End Get
        End Property

        Public ReadOnly Property NumeroRibTiersPaiement() As Short
            Get
                Return _NUTIPA
            End Get
        End Property

        Public ReadOnly Property TypeTitreReference() As String
            Get
                Return _TYTIRE
            End Get
        End Property

        Public ReadOnly Property DateArriveeFact() As Date
            Get
                Return _ARFACT
            End Get
        End Property

        Public ReadOnly Property CompteBudgetaire() As String
            Get
                Return _COBUDG
            End Get
        End Property

        Public ReadOnly Property NumeroPieceVente() As Integer
            Get
                Return _NUPIVE
            End Get
        End Property

        Public ReadOnly Property CodeRegroupementPaiement() As String
            Get
                Return _COREPA
            End Get
        End Property

        Public ReadOnly Property Destinataire() As String
            Get
                Return _DESTIN
            End Get
        End Property

        Public ReadOnly Property Libelle1() As String
            Get
                Return _LIBEL1
            End Get
        End Property

        Public ReadOnly Property Libelle2() As String
            Get
                Return _LIBEL2
            End Get
        End Property

        Public ReadOnly Property Libelle3() As String
            Get
                Return _LIBEL3
            End Get
        End Property

        Public ReadOnly Property Libelle4() As String
            Get
                Return _LIBEL4
            End Get
        End Property

        Public ReadOnly Property Libelle5() As String
            Get
                Return _LIBEL5
            End Get
        End Property

        ''' <summary>
        ''' Raw byte flag from the row, 0 when the column was null.
        ''' </summary>
        Public ReadOnly Property ChargeAPayerProdARecevoir() As Byte
            Get
                Return _CHPAPR
            End Get
        End Property

        Public ReadOnly Property CompteContreExtourne() As String
            Get
                Return _COCOEX
            End Get
        End Property

        Public ReadOnly Property PieceReferenceExtourne() As Byte
            Get
                Return _PIREEX
            End Get
        End Property

        Public ReadOnly Property PositionDestinataire() As Byte
            Get
                Return _PODEST
            End Get
        End Property

        Public ReadOnly Property PrestationInterne() As Byte
            Get
                Return _PRINTE
            End Get
        End Property

        Public ReadOnly Property DateServiceFait() As Date
            Get
                Return _DASEFA
            End Get
        End Property

        Public ReadOnly Property Observations() As String
            Get
                Return _OBSERV
            End Get
        End Property

        Public ReadOnly Property Delai() As Short
            Get
                Return _DELAI1
            End Get
        End Property

        Public ReadOnly Property LiquidationInteretMoratoire() As Byte
            Get
                Return _LIINMO
            End Get
        End Property

        Public ReadOnly Property NumeroMandatInitInteretMoratoire() As Integer
            Get
                Return _NUMAIM
            End Get
        End Property

        Public ReadOnly Property LibelleVirement() As String
            Get
                Return _LIVIRE
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As String
            Get
                Return _NUCHEP
            End Get
        End Property

        Public ReadOnly Property RaisonSociale() As String
            Get
                Return _RASOTI
            End Get
        End Property

        Public ReadOnly Property Adresse1() As String
            Get
                Return _ADTIE1
            End Get
        End Property

        Public ReadOnly Property Adresse2() As String
            Get
                Return _ADTIE2
            End Get
        End Property

        Public ReadOnly Property Adresse3() As String
            Get
                Return _ADTIE3
            End Get
        End Property

        Public ReadOnly Property Adresse4() As String
            Get
                Return _ADTIE4
            End Get
        End Property

        Public ReadOnly Property Adresse5() As String
            Get
                Return _ADTIE5
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String
            Get
                Return _COPOTI
            End Get
        End Property

        Public ReadOnly Property Ville() As String
            Get
                Return _VITIER
            End Get
        End Property

        Public ReadOnly Property Pays() As String
            Get
                Return _PATIER
            End Get
        End Property

#End Region

#Region " Shared Method(s) "

        ''' <summary>
        ''' Converts a raw column value to a Date in three tries: Nothing gives Date.MinValue; a
        ''' value whose text Date.TryParse accepts under the current culture is returned as parsed;
        ''' otherwise a text that Integer.TryParse accepts goes to the ToOracleDate extension;
        ''' anything else gives Date.MinValue. Callers filter DBNull first, but a DBNull would also
        ''' end as Date.MinValue because its text is empty and both parses fail.
        ''' </summary>
        Private Shared Function TransformDateFromDatabase(ByVal value As Object) As Date
            If value Is Nothing Then Return Date.MinValue

            Dim dt As Date
            ' A DateTime column value is turned into text and parsed back under the same culture,
            ' so parts that ToString does not print, such as milliseconds, are lost.
            If Date.TryParse(value.ToString, dt) Then
                Return dt
            Else
                Dim nb As Integer
                ' Only reached for text that is not a recognisable date, so a numeric encoding is
                ' tried before giving up.
                If Integer.TryParse(value.ToString, nb) Then
                    Return nb.ToOracleDate(True)
                Else
                    Return Date.MinValue
                End If
            End If
        End Function

#End Region

#Region " Protected Methods "

        ''' <summary>
        ''' Copies every field of another record into this one through its public properties, or
        ''' clears them all when given Nothing, so one instance can take over another's data in
        ''' place. _ParentType is left unchanged in both branches, and no property change
        ''' notification is raised.
        ''' </summary>
        Protected Sub IntegrerTitreMuse(ByVal titMuse As BaseLiquidationMuse)
            ' The cleared values match the null defaults of FillEntityFromDataRow, except that
            ' _InternalCdComptabilite becomes Nothing instead of an empty string.
            If titMuse Is Nothing Then
                _IdentifiantTitre = Nothing
                _InternalCdComptabilite = Nothing
                _COETAB = String.Empty
                _COCOMP = String.Empty
                _TYLIQU = String.Empty
                _EXERCI = 0
                _JOLIQU = String.Empty
                _NULIQU = 0
                _NUBORD = String.Empty
                _DASAIS = Date.MinValue
                _NUPRMA = 0
                _NUMAND = 0
                _REMAND = 0
                _COBILA = String.Empty
                _NATIER = String.Empty
                _COTIER = String.Empty
                _ANREMA = 0
                _TYMARC = String.Empty
                _NUMARC = 0
                _NUFACT = String.Empty
                _DAFACT = Date.MinValue
                _MONTTC = 0D
                _CODEVI = String.Empty
                _TACHAN = 0D
                _MOTTEU = 0D
                _DAECHE = Date.MinValue
                _ZOUTI1 = String.Empty
                _ZOUTI2 = String.Empty
                _ZOUTI3 = String.Empty
                _STLIQU = String.Empty
                _AVANCE = String.Empty
                _DENULI = 0
                _NOLIGN = 0
                _MOHTLI = 0D
                _MOTTLI = 0D
                _MORETE = 0D
                _ZOCOCH = String.Empty
                _CLLIQU = String.Empty
                _TYCOMM = String.Empty
                _NUCOMM = 0
                _REOPRE = String.Empty
                _NUTIPA = 0
                _TYTIRE = String.Empty
                _ARFACT = Date.MinValue
                _COBUDG = String.Empty
                _NUPIVE = 0
                _COREPA = String.Empty
                _DESTIN = String.Empty
                _LIBEL1 = String.Empty
                _LIBEL2 = String.Empty
                _LIBEL3 = String.Empty
                _LIBEL4 = String.Empty
                _LIBEL5 = String.Empty
                _CHPAPR = 0
                _COCOEX = String.Empty
                _PIREEX = 0
                _PODEST = 0
                _PRINTE = 0
                _DASEFA = Date.MinValue
                _OBSERV = String.Empty
                _DELAI1 = 0
                _LIINMO = 0
                _NUMAIM = 0
                _LIVIRE = String.Empty
                _NUCHEP = String.Empty
                _RASOTI = String.Empty
                _ADTIE1 = String.Empty
                _ADTIE2 = String.Empty
                _ADTIE3 = String.Empty
                _ADTIE4 = String.Empty
                _ADTIE5 = String.Empty
                _COPOTI = String.Empty
                _VITIER = String.Empty
                _PATIER = String.Empty
            Else
                ' The identifier is taken from the source as it is, not rebuilt, so it stays
                ' consistent with the copied key fields only if the source's was.
                _IdentifiantTitre = titMuse.IdentifiantTitre
                _InternalCdComptabilite = titMuse.InternalCodeComptabilite
                _COETAB = titMuse.CodeEtablissement
                _COCOMP = titMuse.CodeComptabiliteMuse
                _TYLIQU = titMuse.TypeLiquidation
                _EXERCI = titMuse.ExerciceMuse
                _JOLIQU = titMuse.JournalLiquidation
                _NULIQU = titMuse.NumeroLiquidation
                _NUBORD = titMuse.NumeroBordereau
                _DASAIS = titMuse.DateSaisie
                _NUPRMA = titMuse.NumeroPreMandat
                _NUMAND = titMuse.NumeroMandat
                _REMAND = titMuse.ReferenceMandat
                _COBILA = titMuse.CompteBilan
                _NATIER = titMuse.NatureTiers
                _COTIER = titMuse.CodeTiers
                _ANREMA = titMuse.AnneeReferenceMarche
                _TYMARC = titMuse.TypeMarche
                _NUMARC = titMuse.NumeroMarche
                _NUFACT = titMuse.NumeroFacture
                _DAFACT = titMuse.DateFacture
                _MONTTC = titMuse.MontantTtc
                _CODEVI = titMuse.CodeDevise
                _TACHAN = titMuse.TauxChange
                _MOTTEU = titMuse.MontantEuro
                _DAECHE = titMuse.DateEcheance
                _ZOUTI1 = titMuse.ZoneUtilitaire1
                _ZOUTI2 = titMuse.ZoneUtilitaire2
                _ZOUTI3 = titMuse.ZoneUtilitaire3
                _STLIQU = titMuse.StatutLiquidation
                _AVANCE = titMuse.Avancement
                _DENULI = titMuse.DernierNumeroLigne
                _NOLIGN = titMuse.NombreLigne
                _MOHTLI = titMuse.MontantHTLigne
                _MOTTLI = titMuse.MontantTtcLigne
                _MORETE = titMuse.MontantRetenues
                _ZOCOCH = titMuse.ZoneACocher
                _CLLIQU = titMuse.ClefLiquidation
                _TYCOMM = titMuse.TypeCommande
                _NUCOMM = titMuse.NumeroCommande
                _REOPRE = titMuse.ReferenceOpRecouv
                _NUTIPA = titMuse.NumeroRibTiersPaiement
                _TYTIRE = titMuse.TypeTitreReference
                _ARFACT = titMuse.DateArriveeFact
                _COBUDG = titMuse.CompteBudgetaire
                _NUPIVE = titMuse.NumeroPieceVente
                _COREPA = titMuse.CodeRegroupementPaiement
                _DESTIN = titMuse.Destinataire
                _LIBEL1 = titMuse.Libelle1
                _LIBEL2 = titMuse.Libelle2
                _LIBEL3 = titMuse.Libelle3
                _LIBEL4 = titMuse.Libelle4
                _LIBEL5 = titMuse.Libelle5
                _CHPAPR = titMuse.ChargeAPayerProdARecevoir
                _COCOEX = titMuse.CompteContreExtourne
                _PIREEX = titMuse.PieceReferenceExtourne
                _PODEST = titMuse.PositionDestinataire
                _PRINTE = titMuse.PrestationInterne
                _DASEFA = titMuse.DateServiceFait
                _OBSERV = titMuse.Observations
                _DELAI1 = titMuse.Delai
                _LIINMO = titMuse.LiquidationInteretMoratoire
                _NUMAIM = titMuse.NumeroMandatInitInteretMoratoire
                _LIVIRE = titMuse.LibelleVirement
                _NUCHEP = titMuse.NumeroCheptel
                _RASOTI = titMuse.RaisonSociale
                _ADTIE1 = titMuse.Adresse1
                _ADTIE2 = titMuse.Adresse2
                _ADTIE3 = titMuse.Adresse3
                _ADTIE4 = titMuse.Adresse4
                _ADTIE5 = titMuse.Adresse5
                _COPOTI = titMuse.CodePostal
                _VITIER = titMuse.Ville
                _PATIER = titMuse.Pays
            End If
        End Sub

#End Region

#Region " Internal Method(s) "

        ''' <summary>
        ''' Changes the tiers pair and raises the property events only for a value that actually
        ''' differs, Changing before the assignment and Changed after it, so listeners see the old
        ''' value first. Object.Equals handles Nothing, but Nothing and String.Empty count as
        ''' different values. The identifier does not depend on these fields and is not rebuilt.
        ''' </summary>
        Protected Sub UpdateTiers(ByVal natureTiers As String, ByVal codeTiers As String)
            If Not Object.Equals(_NATIER, natureTiers) Then
                OnPropertyChanging("NatureTiers")
                _NATIER = natureTiers
                OnPropertyChanged("NatureTiers")
            End If
            ' Checked separately from the nature, so changing only the code raises events for
            ' CodeTiers alone.
            If Not Object.Equals(_COTIER, codeTiers) Then
                OnPropertyChanging("CodeTiers")
                _COTIER = codeTiers
                OnPropertyChanged("CodeTiers")
            End If
        End Sub

#End Region

#Region " Private Declarations (incluant StateTransition) "

        ''' <summary>
        ''' Derived from the key fields by FillEntityFromDataRow, rebuilt when the accounting code
        ''' changes, copied by IntegrerTitreMuse and serialized whole; it is not refreshed when the
        ''' fields it was built from change afterwards.
        ''' </summary>
        Private _IdentifiantTitre As IdentifiantTitreMuse
        ''' <summary>
        ''' Not filled from the DataRow; it is set through InternalCodeComptabilite or copied by
        ''' IntegrerTitreMuse, and Comptabilite.GetComptabilite resolves it on each read of
        ''' InternalComptabilite.
        ''' </summary>
        Private _InternalCdComptabilite As String

        Private _COETAB As String       'Code établissement
        Private _COCOMP As String       'Code comptabilite MUSE
        Private _TYLIQU As String       'Type liquidation
        Private _EXERCI As Short        'exercice
        Private _JOLIQU As String       'Journal liquidation
        Private _NULIQU As Integer      'Numero piece liquidation
        Private _NUBORD As String       'Numero de bordereau
        Private _DASAIS As Date         ' Date saisie
        Private _NUPRMA As Integer      'Numero Pre mandat
        Private _NUMAND As Integer      'Numero mandat
        Private _REMAND As Integer      'Reference du mandat
        Private _COBILA As String       'Compte bilan
        Private _NATIER As String       'Nature tiers
        Private _COTIER As String       'Code tiers
        Private _ANREMA As Short        'Annee ref marche
        Private _TYMARC As String       'Type marche
        Private _NUMARC As Integer      'Numéro Marche
        Private _NUFACT As String       'Numero facture
        Private _DAFACT As Date         'Date facture
        Private _MONTTC As Decimal      'Nontant TTC
        Private _CODEVI As String       'Code deviese
        Private _TACHAN As Decimal      'Taux de change
        Private _MOTTEU As Decimal      'Montant euro
        Private _DAECHE As Date         'Date échéance
        Private _ZOUTI1 As String       'zone utilitaire 1
        Private _ZOUTI2 As String       'zone utilitaire 2
        Private _ZOUTI3 As String       'zone utilitaire 3
        Private _STLIQU As String       'statut liquidation
        Private _AVANCE As String       'avancement de la 3eme étape
        Private _DENULI As Short        'dernier numéro de la ligne
        Private _NOLIGN As Short        'nombre de ligne mandatées
        Private _MOHTLI As Decimal      'mont HT ligne
        Private _MOTTLI As Decimal      'mont TTC ligne
        Private _MORETE As Decimal      'Montant des retenues TTC
        Private _ZOCOCH As String       'zone comptable à chozir
        Private _CLLIQU As String       'clé Liquidation
        Private _TYCOMM As String       'type de la commande
        Private _NUCOMM As Integer      'nuémro de la commande
        Private _REOPRE As String       'base valeur variable
        Private _NUTIPA As Short        'numéro de rib tiers payeur
        Private _TYTIRE As String       'type titre de reference
        Private _ARFACT As Date         'date arrivée de la facture
        Private _COBUDG As String       'compte budgétaire
        Private _NUPIVE As Integer      'numero piece de vente
        Private _COREPA As String       'code regroupement pour le paiement
        Private _DESTIN As String       'code repertoire (interne à DTI)
        Private _LIBEL1 As String       'libellé1
        Private _LIBEL2 As String       'libellé2
        Private _LIBEL3 As String       'libellé3
        Private _LIBEL4 As String       'libellé4
        Private _LIBEL5 As String       'libellé5
        Private _CHPAPR As Byte         '1-charge à payer, 2-produits à recevoir
        Private _COCOEX As String       'compte contre extourne
        Private _PIREEX As Byte         'indic Piece rérference d'extourne = 1
        Private _PODEST As Byte         'indic position destinataire de l'envoi
        Private _PRINTE As Byte         'indic prestation interne si PODEST = 4
        Private _DASEFA As Date         'date service fait pour une extourne
        Private _OBSERV As String       'observation
        Private _DELAI1 As Short        'delai de paiement décalé
        Private _LIINMO As Byte         'libre
        Private _NUMAIM As Integer      'numero mandat d'intéret moratoire
        Private _LIVIRE As String       'libellé paiement virement
        Private _NUCHEP As String       'numéro cheptel si tiers éleveur
        Private _RASOTI As String       'raison sociale du tiers
        Private _ADTIE1 As String       'Adresse ligne1
        Private _ADTIE2 As String       'Adresse ligne2
        Private _ADTIE3 As String       'Adresse ligne3
        Private _ADTIE4 As String       'Adresse ligne4
        Private _ADTIE5 As String       'Adresse ligne5
        Private _COPOTI As String       'code postal
        Private _VITIER As String       'ville
        Private _PATIER As String       'code pays
        ''' <summary>
        ''' Set only by the two typed constructors and by deserialization; IntegrerTitreMuse does
        ''' not copy it, so after integration an instance keeps its own parent type.
        ''' </summary>
        Private _ParentType As Type

#End Region

    End Class

End Namespace
