' Holds one read-only set of figures for a cheptel identifier and a control date, loaded from the
' stored procedure belterex.sp_get_V_CL_REFLETS and exposed through get-only properties. A Load
' overload reduces a Cheptel or UniteLaitiere to its IdentifiantCheptel. ReadData then fetches a
' single DataRow for that identifier and date, and the private constructor passes the row to the
' DataEntity base. FillEntityFromDataRow, which takes the same row and position, maps each column
' to a private field and turns database nulls into zero, empty text, Date.MinValue or Nothing. The
' same fields go through InternalSerializeOwnedData and InternalDeserializeOwnedData in one fixed
' order, and ReloadDataRow queries again with the stored identifier and control date.
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.References

Imports Microsoft.Data.SqlClient

Namespace Belterex
    ''' <summary>
    ''' Sealed, so these serialization overrides end the override chain. Serializable adds the
    ''' formatter path (GetObjectData plus the private info/context constructor) next to the
    ''' GallaTor fast-serializer path. Copy comes from ICopyable and returns the concrete type.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class RefletCL
        Inherits DataEntity
        Implements ICopyable(Of RefletCL)

#Region " Attributes "
        ''' <summary>
        ''' Every field below is written in only two places: FillEntityFromDataRow and
        ''' InternalDeserializeOwnedData. No property has a setter, so an instance does not change
        ''' after it is loaded. Adding a field means touching the fill method, both serialization
        ''' methods and a property, keeping the same position in both serialization lists.
        ''' </summary>
        Private _Adresse As String
        Private _Adresse2 As String
        Private _NivEtA As Integer
        Private _Baisse As Integer
        Private _MG12 As Decimal
        Private _MP12 As Decimal
        Private _CeKgLa As Integer
        Private _Cell12 As Integer
        Private _Civili As String
        Private _CoutCompl As Decimal
        Private _PrixMoyConc As Decimal
        Private _CoefTraiteAT As String
        Private _TotCompl As Integer
        Private _Commune As String
        Private _CoProd As Integer
        Private _CPostal As String
        ''' <summary>
        ''' Required column. Together with _NumeroCheptel it is the key ReloadDataRow sends back to
        ''' the database, and it forms the date half of IdentiteEntiteMetier.
        ''' </summary>
        Private _DaCtle As Date
        Private _EuroKgLa As Integer
        Private _GrouAli As String
        Private _GrouProd As String
        Private _LaitAuton As Decimal
        Private _Lait12 As Decimal
        Private _LaitTot As Decimal
        Private _LPUFCO As Decimal
        Private _LPUFFG As Decimal
        Private _LaitVT As Decimal
        Private _CellMoyMu As Integer
        Private _CellMoyPri As Integer
        Private _CellMoyT As Integer
        Private _RgMoyLac As Decimal
        Private _MMC As Decimal
        Private _MSU12 As Decimal
        Private _NB300T As Integer
        Private _NB800T As Integer
        Private _NB300M As Integer
        Private _NB380M As Integer
        Private _NB800M As Integer
        Private _NB300P As Integer
        Private _NB380P As Integer
        Private _NB800P As Integer
        Private _NbL1C1Vel As Integer
        Private _NbLXC1Vel As Integer
        Private _NbC1Vel As Integer
        Private _NbVTMu As Integer
        Private _NbNC As Integer
        Private _NbTaries As Integer
        Private _NbVP As Integer
        Private _NbVT As Integer
        Private _NiVePri As Decimal
        Private _NiVeMu As Decimal
        Private _NomPre As String
        Private _UL As String
        Private _NumMicro As String
        Private _Origine As String
        Private _PC300T As Decimal
        Private _PC800T As Decimal
        Private _PCLI80 As Decimal
        Private _PCL1 As Decimal
        Private _PrixLait As Decimal
        Private _ProdLaHCon As Decimal
        Private _RaceDom As String
        Private _RappTrait As Decimal
        Private _SectCL As String
        Private _TotLaiPri As Decimal
        Private _Uree As Decimal
        Private _TB12 As Decimal
        Private _TBmoy As Decimal
        Private _TBmoyVelPri As Decimal
        Private _CellPriVel As Decimal
        Private _DaCes As Date
        Private _DaCrea As Date
        Private _TotDurLact As Integer
        Private _TP12 As Decimal
        Private _TPmoy As Decimal
        Private _TPmoyVelPri As Decimal
        Private _PerTraite As String
        Private _ValEnergFour As Decimal
        Private _ZoneCL As String
        Private _EdiReflet As Integer
        ''' <summary>
        ''' Built in FillEntityFromDataRow with the fixed "FR" first argument. ReadData sends only
        ''' its Numero part back to the database.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        ''' <summary>
        ''' Takes only two named values from the row; any other text leaves the enum's zero value.
        ''' </summary>
        Private _Departement As Departement
        ''' <summary>
        ''' Stays nullable, unlike the other numeric fields, so a database null is kept as Nothing
        ''' instead of becoming 0. This holds for _Ecart_SigCon as well.
        ''' </summary>
        Private _Ecart_PCon As Integer?
        Private _Ecart_SigCon As Integer?
        Private _3Traites As Boolean
        Private _MonoTraite As String
        Private _NbHeurRobot As Decimal
        Private _ECM As Decimal
        Private _Date_Trait_SIG As Date
        Private _Date_Chgt_List_Pesee As Date
        Private _Date_Chgt_Labo As Date
        Private _Date_Analyse_Labo As Date

#End Region

#Region " Constructors "
        ''' <summary>
        ''' Private, so the only way to build an instance from a row is through the shared Load
        ''' functions. The row and its position go to the base class unchanged.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ' Required for deserialization
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Private is enough here: the runtime formatter finds this constructor by reflection,
            ' not by a direct call.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Serialization "
        ' Overrides the GetObjectData method to serialize custom values.
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds no values of its own. Inside this class, the fields are written only by
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first and then every field in one fixed sequence.
        ''' InternalDeserializeOwnedData reads the sequence back positionally, with no names or
        ''' tags. Inserting, removing, reordering or retyping a single entry on one side shifts
        ''' every later value on the other side.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' The base part must come first because the reader also calls its base before reading
            ' the fields. Putting this later would misalign the stream.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The sequence follows the field declaration order. Strings, Int32s, Decimals and
            ' Dates use WriteOptimized, and each one must be matched by the same-typed
            ' ReadOptimized call at the same index.
            writer.WriteOptimized(_Adresse)
            writer.WriteOptimized(_Adresse2)
            writer.WriteOptimized(_NivEtA)
            writer.WriteOptimized(_Baisse)
            writer.WriteOptimized(_MG12)
            writer.WriteOptimized(_MP12)
            writer.WriteOptimized(_CeKgLa)
            writer.WriteOptimized(_Cell12)
            writer.WriteOptimized(_Civili)
            writer.WriteOptimized(_CoutCompl)
            writer.WriteOptimized(_PrixMoyConc)
            writer.WriteOptimized(_CoefTraiteAT)
            writer.WriteOptimized(_TotCompl)
            writer.WriteOptimized(_Commune)
            writer.WriteOptimized(_CoProd)
            writer.WriteOptimized(_CPostal)
            writer.WriteOptimized(_DaCtle)
            writer.WriteOptimized(_EuroKgLa)
            writer.WriteOptimized(_GrouAli)
            writer.WriteOptimized(_GrouProd)
            writer.WriteOptimized(_LaitAuton)
            writer.WriteOptimized(_Lait12)
            writer.WriteOptimized(_LaitTot)
            writer.WriteOptimized(_LPUFCO)
            writer.WriteOptimized(_LPUFFG)
            writer.WriteOptimized(_LaitVT)
            writer.WriteOptimized(_CellMoyMu)
            writer.WriteOptimized(_CellMoyPri)
            writer.WriteOptimized(_CellMoyT)
            writer.WriteOptimized(_RgMoyLac)
            writer.WriteOptimized(_MMC)
            writer.WriteOptimized(_MSU12)
            writer.WriteOptimized(_NB300T)
            writer.WriteOptimized(_NB800T)
            writer.WriteOptimized(_NB300M)
            writer.WriteOptimized(_NB380M)
            writer.WriteOptimized(_NB800M)
            writer.WriteOptimized(_NB300P)
            writer.WriteOptimized(_NB380P)
            writer.WriteOptimized(_NB800P)
            writer.WriteOptimized(_NbL1C1Vel)
            writer.WriteOptimized(_NbLXC1Vel)
            writer.WriteOptimized(_NbC1Vel)
            writer.WriteOptimized(_NbVTMu)
            writer.WriteOptimized(_NbNC)
            writer.WriteOptimized(_NbTaries)
            writer.WriteOptimized(_NbVP)
            writer.WriteOptimized(_NbVT)
            writer.WriteOptimized(_NiVePri)
            writer.WriteOptimized(_NiVeMu)
            writer.WriteOptimized(_NomPre)
            writer.WriteOptimized(_UL)
            writer.WriteOptimized(_NumMicro)
            writer.WriteOptimized(_Origine)
            writer.WriteOptimized(_PC300T)
            writer.WriteOptimized(_PC800T)
            writer.WriteOptimized(_PCLI80)
            writer.WriteOptimized(_PCL1)
            writer.WriteOptimized(_PrixLait)
            writer.WriteOptimized(_ProdLaHCon)
            writer.WriteOptimized(_RaceDom)
            writer.WriteOptimized(_RappTrait)
            writer.WriteOptimized(_SectCL)
            writer.WriteOptimized(_TotLaiPri)
            writer.WriteOptimized(_Uree)
            writer.WriteOptimized(_TB12)
            writer.WriteOptimized(_TBmoy)
            writer.WriteOptimized(_TBmoyVelPri)
            writer.WriteOptimized(_CellPriVel)
            writer.WriteOptimized(_DaCes)
            writer.WriteOptimized(_DaCrea)
            writer.WriteOptimized(_TotDurLact)
            writer.WriteOptimized(_TP12)
            writer.WriteOptimized(_TPmoy)
            writer.WriteOptimized(_TPmoyVelPri)
            writer.WriteOptimized(_PerTraite)
            writer.WriteOptimized(_ValEnergFour)
            writer.WriteOptimized(_ZoneCL)
            writer.WriteOptimized(_EdiReflet)
            ' WriteObject is used here instead of WriteOptimized because this reference can be
            ' Nothing. The reader matches it with ReadObject plus a DirectCast.
            writer.WriteObject(_NumeroCheptel)
            ' The enum is stored as its Int32 value. The reader turns it back with CType, so
            ' renumbering Departement members would change the meaning of data already serialized.
            writer.WriteOptimized(CInt(_Departement))
            ' The nullable integers go through WriteObject so that Nothing and a stored value can
            ' both round-trip. ReadObject followed by DirectCast to Integer? restores either case.
            writer.WriteObject(_Ecart_PCon)
            writer.WriteObject(_Ecart_SigCon)
            ' A plain Write for the Boolean, paired with ReadBoolean. It is the only non-optimized
            ' primitive in the sequence.
            writer.Write(_3Traites)
            writer.WriteOptimized(_MonoTraite)
            writer.WriteOptimized(_NbHeurRobot)
            writer.WriteOptimized(_ECM)
            ' The four trailing dates may hold Date.MinValue when the column was null. That value
            ' is written like any other date.
            writer.WriteOptimized(_Date_Trait_SIG)
            writer.WriteOptimized(_Date_Chgt_List_Pesee)
            writer.WriteOptimized(_Date_Chgt_Labo)
            writer.WriteOptimized(_Date_Analyse_Labo)
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: the base part first, then one read per field in
        ''' exactly the write order. The reader keeps no field names, so position alone decides
        ''' which field each value goes to.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Each Read call must match the type of the value written at the same position. For
            ' example, _NivEtA was written as an Integer, so ReadOptimizedInt32 is required here;
            ' ReadOptimizedDecimal would consume the wrong bytes.
            With reader
                _Adresse = .ReadOptimizedString
                _Adresse2 = .ReadOptimizedString
                _NivEtA = .ReadOptimizedInt32
                _Baisse = .ReadOptimizedInt32
                _MG12 = .ReadOptimizedDecimal
                _MP12 = .ReadOptimizedDecimal
                _CeKgLa = .ReadOptimizedInt32
                _Cell12 = .ReadOptimizedInt32
                _Civili = .ReadOptimizedString
                _CoutCompl = .ReadOptimizedDecimal
                _PrixMoyConc = .ReadOptimizedDecimal
                _CoefTraiteAT = .ReadOptimizedString
                _TotCompl = .ReadOptimizedInt32
                _Commune = .ReadOptimizedString
                _CoProd = .ReadOptimizedInt32
                _CPostal = .ReadOptimizedString
                _DaCtle = .ReadOptimizedDateTime
                _EuroKgLa = .ReadOptimizedInt32
                _GrouAli = .ReadOptimizedString
                _GrouProd = .ReadOptimizedString
                _LaitAuton = .ReadOptimizedDecimal
                _Lait12 = .ReadOptimizedDecimal
                _LaitTot = .ReadOptimizedDecimal
                _LPUFCO = .ReadOptimizedDecimal
                _LPUFFG = .ReadOptimizedDecimal
                _LaitVT = .ReadOptimizedDecimal
                _CellMoyMu = .ReadOptimizedInt32
                _CellMoyPri = .ReadOptimizedInt32
                _CellMoyT = .ReadOptimizedInt32
                _RgMoyLac = .ReadOptimizedDecimal
                _MMC = .ReadOptimizedDecimal
                _MSU12 = .ReadOptimizedDecimal
                _NB300T = .ReadOptimizedInt32
                _NB800T = .ReadOptimizedInt32
                _NB300M = .ReadOptimizedInt32
                _NB380M = .ReadOptimizedInt32
                _NB800M = .ReadOptimizedInt32
                _NB300P = .ReadOptimizedInt32
                _NB380P = .ReadOptimizedInt32
                _NB800P = .ReadOptimizedInt32
                _NbL1C1Vel = .ReadOptimizedInt32
                _NbLXC1Vel = .ReadOptimizedInt32
                _NbC1Vel = .ReadOptimizedInt32
                _NbVTMu = .ReadOptimizedInt32
                _NbNC = .ReadOptimizedInt32
                _NbTaries = .ReadOptimizedInt32
                _NbVP = .ReadOptimizedInt32
                _NbVT = .ReadOptimizedInt32
                _NiVePri = .ReadOptimizedDecimal
                _NiVeMu = .ReadOptimizedDecimal
                _NomPre = .ReadOptimizedString
                _UL = .ReadOptimizedString
                _NumMicro = .ReadOptimizedString
                _Origine = .ReadOptimizedString
                _PC300T = .ReadOptimizedDecimal
                _PC800T = .ReadOptimizedDecimal
                _PCLI80 = .ReadOptimizedDecimal
                _PCL1 = .ReadOptimizedDecimal
                _PrixLait = .ReadOptimizedDecimal
                _ProdLaHCon = .ReadOptimizedDecimal
                _RaceDom = .ReadOptimizedString
                _RappTrait = .ReadOptimizedDecimal
                _SectCL = .ReadOptimizedString
                _TotLaiPri = .ReadOptimizedDecimal
                _Uree = .ReadOptimizedDecimal
                _TB12 = .ReadOptimizedDecimal
                _TBmoy = .ReadOptimizedDecimal
                _TBmoyVelPri = .ReadOptimizedDecimal
                _CellPriVel = .ReadOptimizedDecimal
                _DaCes = .ReadOptimizedDateTime
                _DaCrea = .ReadOptimizedDateTime
                _TotDurLact = .ReadOptimizedInt32
                _TP12 = .ReadOptimizedDecimal
                _TPmoy = .ReadOptimizedDecimal
                _TPmoyVelPri = .ReadOptimizedDecimal
                _PerTraite = .ReadOptimizedString
                _ValEnergFour = .ReadOptimizedDecimal
                _ZoneCL = .ReadOptimizedString
                _EdiReflet = .ReadOptimizedInt32
                ' DirectCast lets Nothing through unchanged. It throws InvalidCastException if the
                ' object read is some other type, which happens when the stream is misaligned.
                _NumeroCheptel = DirectCast(.ReadObject, IdentifiantCheptel)
                ' CType to an enum does not validate the number. An Int32 with no matching member
                ' is stored as-is, and Case Else rows come back as the zero value.
                _Departement = CType(.ReadOptimizedInt32, Departement)
                ' Unboxing a Nothing object to Integer? gives Nothing. A boxed Integer gives a
                ' Integer? that has a value, so the nullable state survives the round trip.
                _Ecart_PCon = DirectCast(.ReadObject(), Integer?)
                _Ecart_SigCon = DirectCast(.ReadObject(), Integer?)
                _3Traites = .ReadBoolean
                _MonoTraite = .ReadOptimizedString
                _NbHeurRobot = .ReadOptimizedDecimal
                _ECM = .ReadOptimizedDecimal
                _Date_Trait_SIG = .ReadOptimizedDateTime
                _Date_Chgt_List_Pesee = .ReadOptimizedDateTime
                _Date_Chgt_Labo = .ReadOptimizedDateTime
                _Date_Analyse_Labo = .ReadOptimizedDateTime
            End With

        End Sub
#End Region

#Region " Copy "
        ''' <summary>
        ''' Shadows the base Copy with a typed version. The DirectCast relies on CopyCore returning
        ''' a RefletCL and would throw InvalidCastException for any other type.
        ''' </summary>
        Public Shadows Function Copy() As RefletCL Implements ICopyable(Of RefletCL).Copy
            Return DirectCast(Me.CopyCore(), RefletCL)
        End Function
#End Region

#Region " Properties "
        ''' <summary>
        ''' Text that identifies this instance for the DataEntity machinery: the NumeroUL value, a
        ''' slash, then the control date.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' ToShortDateString follows the current culture, so the same record gives
                ' different text under different culture settings. With _UL "A1" the result is
                ' "A1/" followed by the short date. With an empty UL it starts directly with "/".
                Return _UL & "/" & _DaCtle.ToShortDateString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' Fixed label, the same for every instance.
                Return "Reflet C.L"
            End Get
        End Property
#End Region

#Region " Filling Methods "
        ''' <summary>
        ''' Maps one row of the stored procedure result to the fields. Columns read without an
        ''' IsNull test are required: CInt, CDec, CDate or CBool on DBNull throws
        ''' InvalidCastException, and the whole load fails. Guarded columns fall back to 0,
        ''' Decimal.Zero, String.Empty, Date.MinValue or Nothing, so afterwards a stored zero cannot
        ''' be told apart from a missing value, except for the two Ecart fields.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' ToString on DBNull gives an empty string, so the unguarded string columns (Adresse,
            ' Civili, Commune, NomPre, UL, SectCL) cannot throw on null. They simply become empty.
            _Adresse = dRow("Adresse").ToString
            _Adresse2 = If(dRow.IsNull("Adresse2"), String.Empty, dRow("Adresse2").ToString)
            ' First of the required numeric columns. A null here throws instead of defaulting,
            ' unlike the guarded pattern starting at CeKgLa.
            _NivEtA = CInt(dRow("NivEtA"))
            _Baisse = CInt(dRow("Baisse"))
            _MG12 = CDec(dRow("MG12"))
            _MP12 = CDec(dRow("MP12"))
            ' Guarded pattern: a null column gives 0, otherwise the value is converted. CInt
            ' rounds a fractional source value to the nearest integer, with ties going to the even
            ' number, so 2.5 becomes 2 and 3.5 becomes 4.
            _CeKgLa = If(dRow.IsNull("CeKgLa"), 0, CInt(dRow("CeKgLa")))
            _Cell12 = If(dRow.IsNull("Cell12"), 0, CInt(dRow("Cell12")))
            _Civili = dRow("Civili").ToString
            _CoutCompl = If(dRow.IsNull("CoutCompl"), Decimal.Zero, CDec(dRow("CoutCompl")))
            _PrixMoyConc = If(dRow.IsNull("PrixMoyConc"), Decimal.Zero, CDec(dRow("PrixMoyConc")))
            _CoefTraiteAT = If(dRow.IsNull("CoefTraiteAT"), String.Empty, dRow("CoefTraiteAT").ToString)
            _TotCompl = If(dRow.IsNull("TotCompl"), 0, CInt(dRow("TotCompl")))
            _Commune = dRow("Commune").ToString
            _CoProd = If(dRow.IsNull("CoProd"), 0, CInt(dRow("CoProd")))
            _CPostal = If(dRow.IsNull("CPostal"), String.Empty, dRow("CPostal").ToString)
            ' Required, and it becomes half of the reload key. A null control date stops
            ' construction here.
            _DaCtle = CDate(dRow("DaCtle"))
            _EuroKgLa = If(dRow.IsNull("EuroKgLa"), 0, CInt(dRow("EuroKgLa")))
            _GrouAli = If(dRow.IsNull("GrouAli"), String.Empty, dRow("GrouAli").ToString)
            _GrouProd = If(dRow.IsNull("GrouProd"), String.Empty, dRow("GrouProd").ToString)
            _LaitAuton = If(dRow.IsNull("LaitAuton"), Decimal.Zero, CDec(dRow("LaitAuton")))
            _Lait12 = CDec(dRow("Lait12"))
            _LaitTot = CDec(dRow("LaitTot"))
            _LPUFCO = If(dRow.IsNull("LPUFCO"), Decimal.Zero, CDec(dRow("LPUFCO")))
            _LPUFFG = If(dRow.IsNull("LPUFFG"), Decimal.Zero, CDec(dRow("LPUFFG")))
            _LaitVT = CDec(dRow("LaitVT"))
            _CellMoyMu = If(dRow.IsNull("CellMoyMu"), 0, CInt(dRow("CellMoyMu")))
            _CellMoyPri = If(dRow.IsNull("CellMoyPri"), 0, CInt(dRow("CellMoyPri")))
            _CellMoyT = CInt(dRow("CellMoyT"))
            _RgMoyLac = CDec(dRow("RgMoyLac"))
            _MMC = CDec(dRow("MMC"))
            _MSU12 = CDec(dRow("MSU12"))
            _NB300T = CInt(dRow("NB300T"))
            _NB800T = CInt(dRow("NB800T"))
            _NB300M = If(dRow.IsNull("NB300M"), 0, CInt(dRow("NB300M")))
            _NB380M = If(dRow.IsNull("NB380M"), 0, CInt(dRow("NB380M")))
            _NB800M = If(dRow.IsNull("NB800M"), 0, CInt(dRow("NB800M")))
            _NB300P = If(dRow.IsNull("NB300P"), 0, CInt(dRow("NB300P")))
            _NB380P = If(dRow.IsNull("NB380P"), 0, CInt(dRow("NB380P")))
            _NB800P = If(dRow.IsNull("NB800P"), 0, CInt(dRow("NB800P")))
            _NbL1C1Vel = CInt(dRow("NbL1C1Vel"))
            _NbLXC1Vel = CInt(dRow("NbLXC1Vel"))
            _NbC1Vel = If(dRow.IsNull("NbC1Vel"), 0, CInt(dRow("NbC1Vel")))
            _NbVTMu = If(dRow.IsNull("NbVTMu"), 0, CInt(dRow("NbVTMu")))
            _NbNC = If(dRow.IsNull("NbNC"), 0, CInt(dRow("NbNC")))
            _NbTaries = If(dRow.IsNull("NbTaries"), 0, CInt(dRow("NbTaries")))
            _NbVP = CInt(dRow("NbVP"))
            _NbVT = CInt(dRow("NbVT"))
            _NiVePri = CDec(dRow("NiVePri"))
            _NiVeMu = CDec(dRow("NiVeMu"))
            _NomPre = dRow("NomPre").ToString
            _UL = dRow("UL").ToString
            _NumMicro = If(dRow.IsNull("NumMicro"), String.Empty, dRow("NumMicro").ToString)
            _Origine = If(dRow.IsNull("Origine"), String.Empty, dRow("Origine").ToString)
            _PC300T = CDec(dRow("PC300T"))
            _PC800T = CDec(dRow("PC800T"))
            _PCLI80 = If(dRow.IsNull("PCLI80"), Decimal.Zero, CDec(dRow("PCLI80")))
            _PCL1 = If(dRow.IsNull("PCL1"), Decimal.Zero, CDec(dRow("PCL1")))
            _PrixLait = CDec(dRow("PrixLait"))
            _ProdLaHCon = If(dRow.IsNull("ProdLaHCon"), Decimal.Zero, CDec(dRow("ProdLaHCon")))
            _RaceDom = If(dRow.IsNull("RaceDom"), String.Empty, dRow("RaceDom").ToString)
            _RappTrait = If(dRow.IsNull("RappTrait"), Decimal.Zero, CDec(dRow("RappTrait")))
            _SectCL = dRow("SectCL").ToString
            _TotLaiPri = If(dRow.IsNull("TotLaiPri"), Decimal.Zero, CDec(dRow("TotLaiPri")))
            _Uree = If(dRow.IsNull("Uree"), Decimal.Zero, CDec(dRow("Uree")))
            _TB12 = CDec(dRow("TB12"))
            _TBmoy = CDec(dRow("TBmoy"))
            _TBmoyVelPri = If(dRow.IsNull("TBmoyVelPri"), Decimal.Zero, CDec(dRow("TBmoyVelPri")))
            _CellPriVel = If(dRow.IsNull("CellPriVel"), Decimal.Zero, CDec(dRow("CellPriVel")))
            ' A null DaCes becomes Date.MinValue, so callers test DateCessation against
            ' Date.MinValue to detect the absence of a date.
            _DaCes = If(dRow.IsNull("DaCes"), Date.MinValue, CDate(dRow("DaCes")))
            _DaCrea = CDate(dRow("DaCrea"))
            _TotDurLact = If(dRow.IsNull("TotDurLact"), 0, CInt(dRow("TotDurLact")))
            _TP12 = CDec(dRow("TP12"))
            _TPmoy = CDec(dRow("TPmoy"))
            _TPmoyVelPri = If(dRow.IsNull("TPmoyVelPri"), Decimal.Zero, CDec(dRow("TPmoyVelPri")))
            _PerTraite = If(dRow.IsNull("PerTraite"), String.Empty, dRow("PerTraite").ToString)
            _ValEnergFour = If(dRow.IsNull("ValEnergFour"), Decimal.Zero, CDec(dRow("ValEnergFour")))
            _ZoneCL = If(dRow.IsNull("ZoneCL"), String.Empty, dRow("ZoneCL").ToString)
            _EdiReflet = If(dRow.IsNull("EdiReflet"), 0, CInt(dRow("EdiReflet")))
            ' The country part is always "FR". The Cheptel column is taken as text, so a null
            ' column gives an identifier with an empty number.
            _NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString)

            ' Text comparison on the column value. "67" gives DalteRio, "68" gives Haut_Rhin, and
            ' anything else, including a null column (ToString gives ""), falls to Case Else.
            ' Because the whole Select is text-based, a numeric column holding 67 still matches
            ' once converted to "67".
            Select Case dRow("Departement").ToString
                Case "67" : _Departement = Departement.DalteRio
                Case "68" : _Departement = Departement.Haut_Rhin
                ' Assigning Nothing to an enum stores its zero value, which is also what
                ' deserialization restores for these rows.
                Case Else : _Departement = Nothing
            End Select

            ' The CType(Nothing, Integer?) is needed so that If infers Integer? for both branches.
            ' With a bare Nothing, If would infer Integer, and a null column would silently become
            ' 0 instead of Nothing.
            _Ecart_PCon = If(dRow.IsNull("Ecart_PCon"), CType(Nothing, Integer?), CInt(dRow("Ecart_PCon")))
            _Ecart_SigCon = If(dRow.IsNull("Ecart_SigCon"), CType(Nothing, Integer?), CInt(dRow("Ecart_SigCon")))
            ' The column name keeps the leading underscore. It is required: CBool on DBNull
            ' throws, while numeric 0 or 1 and the strings "True" and "False" convert.
            _3Traites = CBool(dRow("_3Traites"))
            _MonoTraite = If(dRow.IsNull("MonoTraite"), String.Empty, dRow("MonoTraite").ToString)
            _NbHeurRobot = If(dRow.IsNull("NbHeurRobot"), Decimal.Zero, CDec(dRow("NbHeurRobot")))
            _ECM = If(dRow.IsNull("ECM"), Decimal.Zero, CDec(dRow("ECM")))
            ' The four trailing dates default to Date.MinValue when null, the same sentinel as
            ' DaCes. The matching properties return it unchanged.
            _Date_Trait_SIG = If(dRow.IsNull("Date_Trait_SIG"), Date.MinValue, CDate(dRow("Date_Trait_SIG")))
            _Date_Chgt_List_Pesee = If(dRow.IsNull("Date_Chgt_List_Pesee"), Date.MinValue, CDate(dRow("Date_Chgt_List_Pesee")))
            _Date_Chgt_Labo = If(dRow.IsNull("Date_Chgt_Labo"), Date.MinValue, CDate(dRow("Date_Chgt_Labo")))
            _Date_Analyse_Labo = If(dRow.IsNull("Date_Analyse_Labo"), Date.MinValue, CDate(dRow("Date_Analyse_Labo")))
        End Sub
#End Region

#Region " Declarations relatives à ReloadDataRow "
        ''' <summary>
        ''' Gives the base class a fresh copy of this entity's row, using the same stored procedure
        ''' as Load. The key is the identifier and control date captured at load time.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Returns Nothing when _NumeroCheptel is Nothing. Otherwise it returns whatever
                ' GetDataRow yields for that key, which may differ from the current fields if the
                ' database has changed since load.
                Return RefletCL.ReadData(_NumeroCheptel, _DaCtle)
            End Get
        End Property
#End Region

#Region " Accesseurs publics "
        ''' <summary>
        ''' The getters below return the fields as filled or deserialized, with no conversion. A
        ''' null column shows up as the fallback value chosen in FillEntityFromDataRow.
        ''' </summary>
        Public ReadOnly Property Adresse() As String
            Get
                Return _Adresse
            End Get
        End Property
        Public ReadOnly Property Adresse2() As String
            Get
                Return _Adresse2
            End Get
        End Property
        Public ReadOnly Property NiveauEtableBelterex() As Integer
            Get
                Return _NivEtA
            End Get
        End Property
        Public ReadOnly Property Baisse() As Integer
            Get
                Return _Baisse
            End Get
        End Property
        Public ReadOnly Property MG12() As Decimal
            Get
                Return _MG12
            End Get
        End Property
        Public ReadOnly Property MP12() As Decimal
            Get
                Return _MP12
            End Get
        End Property
        ''' <summary>
        ''' The property name differs from the field name (_CeKgLa). A null column reads as 0.
        ''' </summary>
        Public ReadOnly Property CentimesKGLait() As Integer
            Get
                Return _CeKgLa
            End Get
        End Property
        Public ReadOnly Property Cell12() As Integer
            Get
                Return _Cell12
            End Get
        End Property
        Public ReadOnly Property Civilite() As String
            Get
                Return _Civili
            End Get
        End Property
        Public ReadOnly Property CoutCompl() As Decimal
            Get
                Return _CoutCompl
            End Get
        End Property
        Public ReadOnly Property PrixMoyConc() As Decimal
            Get
                Return _PrixMoyConc
            End Get
        End Property
        Public ReadOnly Property CoefTraiteAT() As String
            Get
                Return _CoefTraiteAT
            End Get
        End Property
        Public ReadOnly Property TotCompl() As Integer
            Get
                Return _TotCompl
            End Get
        End Property
        Public ReadOnly Property Commune() As String
            Get
                Return _Commune
            End Get
        End Property
        ''' <summary>
        ''' Exposes _CoProd under a differently cased name. A null column reads as 0.
        ''' </summary>
        Public ReadOnly Property COProd() As Integer
            Get
                Return _CoProd
            End Get
        End Property
        Public ReadOnly Property CodePostal() As String
            Get
                Return _CPostal
            End Get
        End Property
        ''' <summary>
        ''' Always a real database value, because the fill method requires the DaCtle column. It
        ''' never holds the MinValue fallback used for the other dates.
        ''' </summary>
        Public ReadOnly Property DateControle() As Date
            Get
                Return _DaCtle
            End Get
        End Property
        Public ReadOnly Property EuroKGLait() As Integer
            Get
                Return _EuroKgLa
            End Get
        End Property
        Public ReadOnly Property GroupeAlimentation() As String
            Get
                Return _GrouAli
            End Get
        End Property
        Public ReadOnly Property GroupeProduction() As String
            Get
                Return _GrouProd
            End Get
        End Property
        Public ReadOnly Property LaitAuton() As Decimal
            Get
                Return _LaitAuton
            End Get
        End Property
        Public ReadOnly Property Lait12() As Decimal
            Get
                Return _Lait12
            End Get
        End Property
        Public ReadOnly Property LaitTot() As Decimal
            Get
                Return _LaitTot
            End Get
        End Property
        Public ReadOnly Property LPUFCO() As Decimal
            Get
                Return _LPUFCO
            End Get
        End Property
        Public ReadOnly Property LPUFFG() As Decimal
            Get
                Return _LPUFFG
            End Get
        End Property
        Public ReadOnly Property LaitVT() As Decimal
            Get
                Return _LaitVT
            End Get
        End Property
        Public ReadOnly Property CellMoyMU() As Integer
            Get
                Return _CellMoyMu
            End Get
        End Property
        Public ReadOnly Property CellMoyPri() As Integer
            Get
                Return _CellMoyPri
            End Get
        End Property
        ''' <summary>
        ''' Required column, unlike CellMoyMU and CellMoyPri, which read 0 when null.
        ''' </summary>
        Public ReadOnly Property CellMoyT() As Integer
            Get
                Return _CellMoyT
            End Get
        End Property
        Public ReadOnly Property RangMoyLac() As Decimal
            Get
                Return _RgMoyLac
            End Get
        End Property
        Public ReadOnly Property MMC() As Decimal
            Get
                Return _MMC
            End Get
        End Property
        Public ReadOnly Property Msu12() As Decimal
            Get
                Return _MSU12
            End Get
        End Property
        Public ReadOnly Property NB300T() As Integer
            Get
                Return _NB300T
            End Get
        End Property
        Public ReadOnly Property NB800T() As Integer
            Get
                Return _NB800T
            End Get
        End Property
        Public ReadOnly Property NB300M() As Integer
            Get
                Return _NB300M
            End Get
        End Property
        Public ReadOnly Property NB380M() As Integer
            Get
                Return _NB380M
            End Get
        End Property
        Public ReadOnly Property NB800M() As Integer
            Get
                Return _NB800M
            End Get
        End Property
        Public ReadOnly Property NB300P() As Integer
            Get
                Return _NB300P
            End Get
        End Property
        Public ReadOnly Property NB380P() As Integer
            Get
                Return _NB380P
            End Get
        End Property
        Public ReadOnly Property NB800P() As Integer
            Get
                Return _NB800P
            End Get
        End Property
        Public ReadOnly Property NbL1C1Vel() As Integer
            Get
                Return _NbL1C1Vel
            End Get
        End Property
        Public ReadOnly Property NbLXC1Vel() As Integer
            Get
                Return _NbLXC1Vel
            End Get
        End Property
        Public ReadOnly Property NbC1Vel() As Integer
            Get
                Return _NbC1Vel
            End Get
        End Property
        Public ReadOnly Property NbVTMu() As Integer
            Get
                Return _NbVTMu
            End Get
        End Property
        ''' <summary>
        ''' Returns _NbNC. A null column reads as 0, like the other guarded counts in this group.
        ''' NombreVachesPresentes and NombreVachesTraites are required columns instead.
        ''' </summary>
        Public ReadOnly Property NombreVachesNonControlees() As Integer
            Get
                Return _NbNC
            End Get
        End Property
        Public ReadOnly Property NombreVachesTaries() As Integer
            Get
                Return _NbTaries
            End Get
        End Property
        Public ReadOnly Property NombreVachesPresentes() As Integer
            Get
                Return _NbVP
            End Get
        End Property
        Public ReadOnly Property NombreVachesTraites() As Integer
            Get
                Return _NbVT
            End Get
        End Property
        Public ReadOnly Property NiVePri() As Decimal
            Get
                Return _NiVePri
            End Get
        End Property
        Public ReadOnly Property NiVeMu() As Decimal
            Get
                Return _NiVeMu
            End Get
        End Property
        Public ReadOnly Property NomPre() As String
            Get
                Return _NomPre
            End Get
        End Property
        ''' <summary>
        ''' Returns _UL, which is also the text placed before the slash in IdentiteEntiteMetier.
        ''' </summary>
        Public ReadOnly Property NumeroUL() As String
            Get
                Return _UL
            End Get
        End Property
        Public ReadOnly Property NumeroMicro() As String
            Get
                Return _NumMicro
            End Get
        End Property
        Public ReadOnly Property Origine() As String
            Get
                Return _Origine
            End Get
        End Property
        Public ReadOnly Property PC300T() As Decimal
            Get
                Return _PC300T
            End Get
        End Property
        Public ReadOnly Property PC800T() As Decimal
            Get
                Return _PC800T
            End Get
        End Property
        Public ReadOnly Property PCLI80() As Decimal
            Get
                Return _PCLI80
            End Get
        End Property
        Public ReadOnly Property PCL1() As Decimal
            Get
                Return _PCL1
            End Get
        End Property
        Public ReadOnly Property PrixLait() As Decimal
            Get
                Return _PrixLait
            End Get
        End Property
        Public ReadOnly Property ProdLaHCon() As Decimal
            Get
                Return _ProdLaHCon
            End Get
        End Property
        Public ReadOnly Property RaceDominante() As String
            Get
                Return _RaceDom
            End Get
        End Property
        Public ReadOnly Property RapportTraite() As Decimal
            Get
                Return _RappTrait
            End Get
        End Property
        Public ReadOnly Property SecteurCL() As String
            Get
                Return _SectCL
            End Get
        End Property
        Public ReadOnly Property TotLaiPri() As Decimal
            Get
                Return _TotLaiPri
            End Get
        End Property
        Public ReadOnly Property Uree() As Decimal
            Get
                Return _Uree
            End Get
        End Property
        Public ReadOnly Property TB12() As Decimal
            Get
                Return _TB12
            End Get
        End Property
        Public ReadOnly Property TBmoy() As Decimal
            Get
                Return _TBmoy
            End Get
        End Property
        Public ReadOnly Property TBmoyVelPri() As Decimal
            Get
                Return _TBmoyVelPri
            End Get
        End Property
        Public ReadOnly Property CellPriVel() As Decimal
            Get
                Return _CellPriVel
            End Get
        End Property
        ''' <summary>
        ''' Date.MinValue means the DaCes column was null.
        ''' </summary>
        Public ReadOnly Property DateCessation() As Date
            Get
                Return _DaCes
            End Get
        End Property
        Public ReadOnly Property DateCreation() As Date
            Get
                Return _DaCrea
            End Get
        End Property
        Public ReadOnly Property TotalDureesLactation() As Integer
            Get
                Return _TotDurLact
            End Get
        End Property
        Public ReadOnly Property TP12() As Decimal
            Get
                Return _TP12
            End Get
        End Property
        Public ReadOnly Property TPmoy() As Decimal
            Get
                Return _TPmoy
            End Get
        End Property
        Public ReadOnly Property TPmoyVelPri() As Decimal
            Get
                Return _TPmoyVelPri
            End Get
        End Property
        Public ReadOnly Property PerTraite() As String
            Get
                Return _PerTraite
            End Get
        End Property
        Public ReadOnly Property ValEnergFour() As Decimal
            Get
                Return _ValEnergFour
            End Get
        End Property
        Public ReadOnly Property ZoneCL() As String
            Get
                Return _ZoneCL
            End Get
        End Property
        ''' <summary>
        ''' A null EdiReflet column reads as 0.
        ''' </summary>
        Public ReadOnly Property EditionReflet() As Integer
            Get
                Return _EdiReflet
            End Get
        End Property
        ''' <summary>
        ''' Carries the "FR" prefix added at fill time. It is also the identifier used by
        ''' ReloadDataRow and by the Cheptel property.
        ''' </summary>
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property
        ''' <summary>
        ''' Holds DalteRio or Haut_Rhin only when the column text was "67" or "68". Otherwise it
        ''' holds the enum's zero value.
        ''' </summary>
        Public ReadOnly Property Departement() As Departement
            Get
                Return _Departement
            End Get
        End Property
        ''' <summary>
        ''' Not cached: every read calls Cheptel.Load again with the stored identifier. Code reading
        ''' it in a loop should keep the result in a local variable.
        ''' </summary>
        Public ReadOnly Property Cheptel() As Cheptel
            Get
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property
        ''' <summary>
        ''' Nothing when the column was null. Unlike the other numeric properties, it does not fall
        ''' back to 0. EcartSigCon follows the same rule.
        ''' </summary>
        Public ReadOnly Property EcartPCon() As Integer?
            Get
                Return _Ecart_PCon
            End Get
        End Property
        Public ReadOnly Property EcartSigCon() As Integer?
            Get
                Return _Ecart_SigCon
            End Get
        End Property
        ''' <summary>
        ''' Reads the field named _3Traites. The value comes from a required column and is never
        ''' defaulted.
        ''' </summary>
        Public ReadOnly Property TroisTraites() As Boolean
            Get
                Return _3Traites
            End Get
        End Property
        Public ReadOnly Property MonoTraite() As String
            Get
                Return _MonoTraite
            End Get
        End Property
        Public ReadOnly Property NombreHeuresRobot() As Decimal
            Get
                Return _NbHeurRobot
            End Get
        End Property
        Public ReadOnly Property ECM() As Decimal
            Get
                Return _ECM
            End Get
        End Property
        ''' <summary>
        ''' Like the other three dates that follow, it returns Date.MinValue when the source column
        ''' was null.
        ''' </summary>
        Public ReadOnly Property DateTraitementSig() As Date
            Get
                Return _Date_Trait_SIG
            End Get
        End Property
        Public ReadOnly Property DateChargementListePesee() As Date
            Get
                Return _Date_Chgt_List_Pesee
            End Get
        End Property
        Public ReadOnly Property DateChargementLabo() As Date
            Get
                Return _Date_Chgt_Labo
            End Get
        End Property
        Public ReadOnly Property DateAnalyseLabo() As Date
            Get
                Return _Date_Analyse_Labo
            End Get
        End Property
#End Region

#Region " Data Access "
        ''' <summary>
        ''' Returns Nothing for a Nothing identifier instead of throwing. The public Load overloads
        ''' reject Nothing before reaching this point, while ReloadDataRow relies on this path.
        ''' </summary>
        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtControle As Date) As DataRow
            If numeroCheptel Is Nothing Then
                Return Nothing
            Else
                ' A new worker is created on every call. Nothing is kept between calls, so each
                ' load or reload makes its own database request.
                Dim dataWorker As SqlServerWorker = BelterexDataWorker.NewInstance
                ' Parameter names must match those declared by belterex.sp_get_V_CL_REFLETS. Only
                ' the Numero part of the identifier is sent. The control date is passed as given,
                ' including any time-of-day part it carries.
                Dim cmd As SqlParameter() = New SqlParameter() {
                    New SqlParameter("@Cheptel", numeroCheptel.Numero),
                    New SqlParameter("@DaCtle", dtControle)}
                ' Load treats a Nothing result as "no record for this identifier and date" and
                ' returns Nothing itself.
                Return dataWorker.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_V_CL_REFLETS", cmd)
            End If
        End Function
#End Region

#Region " Load(Cheptel, Date), Load(UniteLaitiere, Date), Load(IdentifiantCheptel, Date) "
        ''' <summary>
        ''' Throws for a Nothing cheptel, then defers to the IdentifiantCheptel overload with its
        ''' NumeroCheptel. A Nothing NumeroCheptel makes that overload throw in turn.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtControle As Date) As RefletCL
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If

            Return RefletCL.Load(chept.NumeroCheptel, dtControle)
        End Function
        ''' <summary>
        ''' Same shape as the Cheptel overload, using the UniteLaitiere's NumeroCheptel.
        ''' </summary>
        Public Shared Function Load(ByVal ul As UniteLaitiere, ByVal dtControle As Date) As RefletCL
            If ul Is Nothing Then
                Throw New ArgumentNullException("ul")
            End If
            Return RefletCL.Load(ul.NumeroCheptel, dtControle)
        End Function
        ''' <summary>
        ''' The only overload that reaches the database: it checks its argument, fetches the row
        ''' through ReadData and builds the instance from it.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtControle As Date) As RefletCL
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Dim dRow As DataRow = RefletCL.ReadData(numeroCheptel, dtControle)
            ' A missing record is reported as Nothing, not as an exception, so every caller of any
            ' Load overload must test the result before use.
            If dRow Is Nothing Then
                Return Nothing
            End If
            ' Passes 1 as the row position, because ReadData returns a single row.
            Return New RefletCL(dRow, 1)
        End Function
#End Region


    End Class
End Namespace
