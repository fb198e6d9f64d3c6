' Holds one herd's characteristics, read from the belterex.sp_get_CHS stored procedure, and
' provides a typed collection of such snapshots. Shared Load takes a herd or its identifier and
' calls ReadData, which runs the procedure and returns a DataRow. If a row comes back, the private
' row constructor builds a new InfoCheptel, and FillEntityFromDataRow maps the columns into
' fields, giving defaults for the columns it tests for null. The same fields also travel through
' the fast serializer, where InternalSerializeOwnedData and InternalDeserializeOwnedData must
' write and read them in exactly the same sequence. ReloadDataRow reuses ReadData with the stored
' identifier, so every refresh depends on that identifier.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.SqlTypes
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer

Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions.Core
Imports Lordaren.Core

Imports Lordaren.Belterex.Data

Namespace Belterex

    ''' <summary>
    ''' Read-only snapshot of one herd's characteristics as returned by belterex.sp_get_CHS. No
    ''' property has a setter, so values change only by reloading or deserializing.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class InfoCheptel
        Inherits GallaTor.Objets.Core.DataEntity
        Implements ICheptelInfo
        Implements GallaTor.Objets.Core.ICopyable(Of InfoCheptel)

#Region " Déclaration des variables "

        ''' <summary>
        ''' Key of the snapshot. It is built from the CpCheptel and Cheptel columns, reported as
        ''' text by IdentiteEntiteMetier and passed to ReadData by ReloadDataRow. While it is
        ''' Nothing, ReadData returns Nothing without querying.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _AdhHCP As Boolean
        ''' <summary>
        ''' Membership flags behind EstAdherantCcbv, EstAdherantFiliation, EstAdherantCia,
        ''' EstAdherantGds and EstAdherantCL. Of these and _AdhHCP, only the GDS and HCP properties
        ''' implement ICheptelInfo.
        ''' </summary>
        Private _AdhCCBV, _AdhFil, _AdhCIA, _AdhGDS, _AdhCL As Boolean
        Private _AtelEngr As Boolean
        Private _ProdComm As Boolean
        Private _ProdEmb As Boolean
        Private _GenVia, _GenLai As Boolean
        Private _ProdRepro As Boolean
        Private _NaisEngr As Boolean
        Private _VacLai As Boolean
        Private _VeauSSMer, _VeauSev, _BovPens, _VeauBouc As Boolean
        Private _NaisBrout As Boolean
        Private _CaprinLai, _CaprinVia As Boolean
        Private _OvinLai, _OvinVia As Boolean
        Private _Chevaux As Boolean
        Private _AviCuni As Boolean
        Private _Apicult As Boolean
        Private _Piscicult As Boolean
        ''' <summary>
        ''' Backs EstFlaguePasseport, so the field name does not match the property name.
        ''' </summary>
        Private _FlagDAB As Boolean
        ''' <summary>
        ''' Backs EstHabiliteN98, which is separate from _HabilR2 behind EstHabiliteR2.
        ''' </summary>
        Private _Habilit As Boolean

        Private _PorcEngr, _PorcNaisEng, _PorcNais As Boolean
        ''' <summary>
        ''' String fields become String.Empty when their column is null. _TypeRecap and _TypExp take
        ''' the column's ToString() without a null test, and for DBNull that also yields an empty
        ''' string.
        ''' </summary>
        Private _Agenthabit As String
        Private _TypeRecap As String
        Private _LambX As String
        Private _LambY As String
        Private _LambRef As String
        Private _TypExp As String
        Private _CodEdiRecap As Boolean
        Private _GrpV As String
        Private _Categorie As String
        ''' <summary>
        ''' Activity flags behind the EstActif* properties, each of which implements ICheptelInfo.
        ''' </summary>
        Private _GrBovins, _GrOvins, _GrCaprins, _GrPorcins, _GrVolailleLapin As Boolean
        Private _GrPisciculture, _GrApiculture, _GrEquins As Boolean

        ''' <summary>
        ''' Folio counters. Both are 0 when the column is null, so a stored 0 cannot be told apart
        ''' from a missing value.
        ''' </summary>
        Private _DerNumFolEdi, _DerNumFolSai As Integer
        ''' <summary>
        ''' Date.MinValue marks a null column for every Date field in this block.
        ''' </summary>
        Private _TDaAniListe, _TDaDerEdiListe As Date
        Private _TDaAniLivBov, _TDaDerEdiLivBov As Date
        Private _TDContratDet As Date
        ''' <summary>
        ''' Read with CBool and no null test, like the other Boolean flags, so a null HabilR2 column
        ''' makes the load throw.
        ''' </summary>
        Private _HabilR2 As Boolean
        Private _Electro As String
        Private _TDContratCPB As Date
        Private _FabR2 As String
        Private _FabN98 As String
        Private _TDElectro As Date

#End Region

#Region " Méthodes de sérialisation "

        ''' <summary>
        ''' Row constructor called by Load. It hands the row and its position to the base
        ''' constructor; the mapping of columns to fields lives in FillEntityFromDataRow.
        ''' </summary>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        ''' <summary>
        ''' Deserialization constructor for runtime serialization. The runtime finds it by
        ''' reflection, so its Private access does not block it.
        ''' </summary>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' <summary>
        ''' Adds nothing to info beyond what the base class writes.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
        ''' <summary>
        ''' Writes the fields in a fixed order that differs from the declaration order. The order
        ''' is: the identifier object, all plain Boolean flags, eight strings, two folio integers
        ''' and five dates. Then come _HabilR2, the _Electro string, a date, two manufacturer
        ''' strings and a final date. InternalDeserializeOwnedData reads this sequence by position,
        ''' so adding, removing or moving a field here requires the same change at the same spot
        ''' there, or every later value is read as the wrong field.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            ' Checked before the base writes anything, so a null writer leaves no partial output
            ' from this object.
            If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The identifier is a reference type, so it is written with WriteObject; the reader
            ' casts it back with CType.
            writer.WriteObject(_NumeroCheptel)
            writer.Write(_AdhHCP)
            writer.Write(_AdhCCBV)
            writer.Write(_AdhFil)
            writer.Write(_AdhCIA)
            writer.Write(_AdhGDS)
            writer.Write(_AdhCL)
            writer.Write(_AtelEngr)
            writer.Write(_ProdComm)
            writer.Write(_ProdEmb)
            writer.Write(_GenVia)
            writer.Write(_GenLai)
            writer.Write(_ProdRepro)
            writer.Write(_NaisEngr)
            writer.Write(_VacLai)
            writer.Write(_VeauSSMer)
            writer.Write(_VeauSev)
            writer.Write(_BovPens)
            writer.Write(_VeauBouc)
            writer.Write(_NaisBrout)
            writer.Write(_CaprinLai)
            writer.Write(_CaprinVia)
            writer.Write(_OvinLai)
            writer.Write(_OvinVia)
            writer.Write(_Chevaux)
            writer.Write(_AviCuni)
            writer.Write(_Apicult)
            writer.Write(_Piscicult)
            writer.Write(_FlagDAB)
            writer.Write(_Habilit)
            writer.Write(_PorcEngr)
            writer.Write(_PorcNaisEng)
            writer.Write(_PorcNais)
            writer.Write(_CodEdiRecap)
            writer.Write(_GrBovins)
            writer.Write(_GrOvins)
            writer.Write(_GrCaprins)
            writer.Write(_GrPorcins)
            writer.Write(_GrVolailleLapin)
            writer.Write(_GrPisciculture)
            writer.Write(_GrApiculture)
            writer.Write(_GrEquins)
            ' Strings are written with WriteOptimized and must be read back with
            ' ReadOptimizedString, which is what the reader does at the matching position.
            writer.WriteOptimized(_Agenthabit)
            writer.WriteOptimized(_TypeRecap)
            writer.WriteOptimized(_LambX)
            writer.WriteOptimized(_LambY)
            writer.WriteOptimized(_LambRef)
            writer.WriteOptimized(_TypExp)
            writer.WriteOptimized(_GrpV)
            writer.WriteOptimized(_Categorie)
            ' The two Integer counters use WriteOptimized, paired with ReadOptimizedInt32 on the
            ' reading side.
            writer.WriteOptimized(_DerNumFolEdi)
            writer.WriteOptimized(_DerNumFolSai)
            ' Five dates written with WriteOptimized, matched one for one by ReadOptimizedDateTime
            ' in the same order.
            writer.WriteOptimized(_TDaAniListe)
            writer.WriteOptimized(_TDaDerEdiListe)
            writer.WriteOptimized(_TDaAniLivBov)
            writer.WriteOptimized(_TDaDerEdiLivBov)
            writer.WriteOptimized(_TDContratDet)
            ' _HabilR2 sits between the date block and _Electro in the stream, not with the other
            ' Booleans, and the reader expects it exactly here.
            writer.Write(_HabilR2)
            writer.WriteOptimized(_Electro)
            writer.WriteOptimized(_TDContratCPB)
            writer.WriteOptimized(_FabR2)
            writer.WriteOptimized(_FabN98)
            writer.WriteOptimized(_TDElectro)
        End Sub
        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: the base data is read first, then each field in
        ''' the written order with the read method that matches its write call.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New System.ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' CType throws InvalidCastException if the stream holds an object of another type
                ' at this position, and it yields Nothing if Nothing was written.
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _AdhHCP = .ReadBoolean()
                _AdhCCBV = .ReadBoolean()
                _AdhFil = .ReadBoolean()
                _AdhCIA = .ReadBoolean()
                _AdhGDS = .ReadBoolean()
                _AdhCL = .ReadBoolean()
                _AtelEngr = .ReadBoolean()
                _ProdComm = .ReadBoolean()
                _ProdEmb = .ReadBoolean()
                _GenVia = .ReadBoolean()
                _GenLai = .ReadBoolean()
                _ProdRepro = .ReadBoolean()
                _NaisEngr = .ReadBoolean()
                _VacLai = .ReadBoolean()
                _VeauSSMer = .ReadBoolean()
                _VeauSev = .ReadBoolean()
                _BovPens = .ReadBoolean()
                _VeauBouc = .ReadBoolean()
                _NaisBrout = .ReadBoolean()
                _CaprinLai = .ReadBoolean()
                _CaprinVia = .ReadBoolean()
                _OvinLai = .ReadBoolean()
                _OvinVia = .ReadBoolean()
                _Chevaux = .ReadBoolean()
                _AviCuni = .ReadBoolean()
                _Apicult = .ReadBoolean()
                _Piscicult = .ReadBoolean()
                _FlagDAB = .ReadBoolean()
                _Habilit = .ReadBoolean()
                _PorcEngr = .ReadBoolean()
                _PorcNaisEng = .ReadBoolean()
                _PorcNais = .ReadBoolean()
                _CodEdiRecap = .ReadBoolean()
                _GrBovins = .ReadBoolean()
                _GrOvins = .ReadBoolean()
                _GrCaprins = .ReadBoolean()
                _GrPorcins = .ReadBoolean()
                _GrVolailleLapin = .ReadBoolean()
                _GrPisciculture = .ReadBoolean()
                _GrApiculture = .ReadBoolean()
                _GrEquins = .ReadBoolean()
                ' From here the reader switches from ReadBoolean to optimized reads. The positions
                ' must stay aligned with the WriteOptimized calls in the writer.
                _Agenthabit = .ReadOptimizedString()
                _TypeRecap = .ReadOptimizedString()
                _LambX = .ReadOptimizedString()
                _LambY = .ReadOptimizedString()
                _LambRef = .ReadOptimizedString()
                _TypExp = .ReadOptimizedString()
                _GrpV = .ReadOptimizedString()
                _Categorie = .ReadOptimizedString()
                _DerNumFolEdi = .ReadOptimizedInt32()
                _DerNumFolSai = .ReadOptimizedInt32()
                _TDaAniListe = .ReadOptimizedDateTime()
                _TDaDerEdiListe = .ReadOptimizedDateTime()
                _TDaAniLivBov = .ReadOptimizedDateTime()
                _TDaDerEdiLivBov = .ReadOptimizedDateTime()
                _TDContratDet = .ReadOptimizedDateTime()
                ' Read between the dates and _Electro, matching the writer's placement of
                ' _HabilR2.
                _HabilR2 = .ReadBoolean()
                _Electro = .ReadOptimizedString()
                _TDContratCPB = .ReadOptimizedDateTime()
                _FabR2 = .ReadOptimizedString()
                _FabN98 = .ReadOptimizedString()
                _TDElectro = .ReadOptimizedDateTime()
            End With
        End Sub


#End Region

#Region " Constructeurs... "

        ''' <summary>
        ''' Returns the base's CopyCore result cast to InfoCheptel; CType throws if the base hands
        ''' back another type.
        ''' </summary>
        Public Function Copy() As InfoCheptel Implements GallaTor.Objets.Core.ICopyable(Of InfoCheptel).Copy
            Return CType(MyBase.CopyCore(), InfoCheptel)
        End Function

#End Region

#Region " Propriétés surchargées "
        ''' <summary>
        ''' Text of the identifier, or String.Empty when no identifier is set, so callers never get
        ''' Nothing here.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If _NumeroCheptel IsNot Nothing Then Return _NumeroCheptel.ToString()
                Return String.Empty
            End Get
        End Property
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' Fixed label that is the same for every instance.
                Return "Caractéristiques d'un cheptel"
            End Get
        End Property
#End Region

#Region " Méthodes d'instance surchargées... "

        ''' <summary>
        ''' Fills the fields from one belterex.sp_get_CHS row. Each Boolean column is read with
        ''' CBool and no null test, so it must be non-null or CBool throws InvalidCastException.
        ''' Most other columns are tested with IsNull and receive String.Empty, 0 or Date.MinValue.
        ''' A missing column name makes the DataRow indexer throw.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New System.ArgumentNullException("dRow")

            ' Item(name) and the default indexer are the same lookup. Both parts are turned into
            ' text first, so a DBNull part gives an empty string to the identifier rather than
            ' throwing.
            _NumeroCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString(), dRow("Cheptel").ToString())
            _AtelEngr = CBool(dRow("AtelEngr"))
            _ProdComm = CBool(dRow("ProdComm"))
            _ProdEmb = CBool(dRow("ProdEmb"))
            _GenVia = CBool(dRow("GenVia"))
            _GenLai = CBool(dRow("GenLai"))
            _ProdRepro = CBool(dRow("ProdRepro"))
            _NaisEngr = CBool(dRow("NaisEngr"))
            _VacLai = CBool(dRow("VacLai"))
            _VeauSSMer = CBool(dRow("VeauSSMer"))
            _VeauSev = CBool(dRow("VeauSev"))
            _BovPens = CBool(dRow("BovPens"))
            _VeauBouc = CBool(dRow("VeauBouc"))
            _NaisBrout = CBool(dRow("NaisBrout"))
            _CaprinLai = CBool(dRow("CaprinLai"))
            _CaprinVia = CBool(dRow("CaprinVia"))
            _OvinLai = CBool(dRow("OvinLai"))
            _OvinVia = CBool(dRow("OvinVia"))
            _Chevaux = CBool(dRow("Chevaux"))
            _AviCuni = CBool(dRow("AviCuni"))
            _Apicult = CBool(dRow("Apicult"))
            _Piscicult = CBool(dRow("Piscicult"))
            _FlagDAB = CBool(dRow("FlagDAB"))
            _Habilit = CBool(dRow("Habilit"))
            _PorcEngr = CBool(dRow("PorcEngr"))
            _PorcNaisEng = CBool(dRow("PorcNaisEng"))
            _PorcNais = CBool(dRow("PorcNais"))
            _CodEdiRecap = CBool(dRow("CodEdiRecap"))
            _GrBovins = CBool(dRow("GrBovins"))
            _GrOvins = CBool(dRow("GrOvins"))
            _GrCaprins = CBool(dRow("GrCaprins"))
            _GrPorcins = CBool(dRow("GrPorcins"))
            _GrVolailleLapin = CBool(dRow("GrVolailleLapin"))
            _GrPisciculture = CBool(dRow("GrPisciculture"))
            _GrApiculture = CBool(dRow("GrApiculture"))
            _GrEquins = CBool(dRow("GrEquins"))

            _AdhHCP = CBool(dRow("AdhHCP"))
            _AdhCCBV = CBool(dRow("AdhCCBV"))
            _AdhFil = CBool(dRow("AdhFil"))
            _AdhCIA = CBool(dRow("AdhCIA"))
            _AdhGDS = CBool(dRow("AdhGDS"))
            _AdhCL = CBool(dRow("AdhCL"))
            _GrpV = If(dRow.IsNull("GrpV"), String.Empty, dRow("GrpV").ToString())
            _Categorie = If(dRow.IsNull("Categorie"), String.Empty, dRow("Categorie").ToString())
            _Agenthabit = If(dRow.IsNull("Agenthabit"), String.Empty, dRow("Agenthabit").ToString())
            ' No null test here: a DBNull TypeRecap becomes String.Empty through ToString(), the
            ' same result the If-guarded columns give.
            _TypeRecap = dRow("TypeRecap").ToString()
            _LambX = If(dRow.IsNull("LambX"), String.Empty, dRow("LambX").ToString())
            _LambY = If(dRow.IsNull("LambY"), String.Empty, dRow("LambY").ToString())
            _LambRef = If(dRow.IsNull("LambRef"), String.Empty, dRow("LambRef").ToString())
            ' Same as TypeRecap: DBNull turns into String.Empty through ToString().
            _TypExp = dRow("TypExp").ToString()
            ' Converted through text. A stored 42 becomes "42", and CInt turns it back into 42; a
            ' null column gives 0. Text that CInt cannot read as a number makes it throw.
            _DerNumFolEdi = If(dRow.IsNull("DerNumFolEdi"), 0, CInt(dRow("DerNumFolEdi").ToString()))
            _DerNumFolSai = If(dRow.IsNull("DerNumFolSai"), 0, CInt(dRow("DerNumFolSai").ToString()))
            ' Dates also go through ToString() and CDate, so they are formatted and parsed as text
            ' under the current culture; a null column gives Date.MinValue. The assignment order
            ' differs from the serialization order, but each field is set by name, so that has no
            ' effect.
            _TDaAniLivBov = If(dRow.IsNull("TDaAniLivBov"), Date.MinValue, CDate(dRow("TDaAniLivBov").ToString()))
            _TDaDerEdiLivBov = If(dRow.IsNull("TDaDerEdiLivBov"), Date.MinValue, CDate(dRow("TDaDerEdiLivBov").ToString()))
            _TDaAniListe = If(dRow.IsNull("TDaAniListe"), Date.MinValue, CDate(dRow("TDaAniListe").ToString()))
            _TDaDerEdiListe = If(dRow.IsNull("TDaDerEdiListe"), Date.MinValue, CDate(dRow("TDaDerEdiListe").ToString()))
            _TDContratDet = If(dRow.IsNull("TDContratDet"), Date.MinValue, CDate(dRow("TDContratDet").ToString()))
            ' Unlike the nearby columns, HabilR2 has no IsNull guard, so a null value throws here.
            _HabilR2 = CBool(dRow("HabilR2"))
            _Electro = If(dRow.IsNull("Electro"), String.Empty, dRow("Electro").ToString())
            _TDContratCPB = If(dRow.IsNull("TDContratCPB"), Date.MinValue, CDate(dRow("TDContratCPB").ToString()))
            _FabR2 = If(dRow.IsNull("FabR2"), String.Empty, dRow("FabR2").ToString())
            _FabN98 = If(dRow.IsNull("FabN98"), String.Empty, dRow("FabN98").ToString())
            _TDElectro = If(dRow.IsNull("TDElectro"), Date.MinValue, CDate(dRow("TDElectro").ToString()))

        End Sub
        ''' <summary>
        ''' Row used to refresh the entity: a new query through ReadData for the stored identifier.
        ''' It is Nothing when the identifier is Nothing.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(_NumeroCheptel)
            End Get
        End Property

#End Region

#Region " Propriétés... "

        ''' <summary>
        ''' The identifier as filled from the row or the stream. This property is not part of
        ''' ICheptelInfo.
        ''' </summary>
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property
        Public ReadOnly Property EstAdherantHcp() As Boolean Implements ICheptelInfo.EstAdherantHcp
            Get
                Return _AdhHCP
            End Get
        End Property
        Public ReadOnly Property EstAdherantCcbv() As Boolean
            Get
                Return _AdhCCBV
            End Get
        End Property
        Public ReadOnly Property EstAdherantFiliation() As Boolean
            Get
                Return _AdhFil
            End Get
        End Property
        Public ReadOnly Property EstAdherantCia() As Boolean
            Get
                Return _AdhCIA
            End Get
        End Property
        Public ReadOnly Property EstAdherantGds() As Boolean Implements ICheptelInfo.EstAdherantGds
            Get
                Return _AdhGDS
            End Get
        End Property
        Public ReadOnly Property EstAdherantCL() As Boolean
            Get
                Return _AdhCL
            End Get
        End Property
        Public ReadOnly Property EstAtelierEngraisseur() As Boolean
            Get
                Return _AtelEngr
            End Get
        End Property
        Public ReadOnly Property EstProducteurCommercial() As Boolean Implements ICheptelInfo.EstProducteurCommercial
            Get
                Return _ProdComm
            End Get
        End Property
        Public ReadOnly Property EstProducteurEmbouche() As Boolean
            Get
                Return _ProdEmb
            End Get
        End Property
        Public ReadOnly Property GenisseViande() As Boolean
            Get
                Return _GenVia
            End Get
        End Property
        Public ReadOnly Property GenisseLaitiere() As Boolean
            Get
                Return _GenLai
            End Get
        End Property
        Public ReadOnly Property EstProducteurReproducteurs() As Boolean Implements ICheptelInfo.EstProducteurReproducteurs
            Get
                Return _ProdRepro
            End Get
        End Property
        Public ReadOnly Property EstNaisseurEngraisseur() As Boolean
            Get
                Return _NaisEngr
            End Get
        End Property
        Public ReadOnly Property VacheLaitiere() As Boolean
            Get
                Return _VacLai
            End Get
        End Property
        Public ReadOnly Property VeauSousMere() As Boolean
            Get
                Return _VeauSSMer
            End Get
        End Property
        Public ReadOnly Property VeauSevre() As Boolean
            Get
                Return _VeauSev
            End Get
        End Property
        Public ReadOnly Property BovinPension() As Boolean
            Get
                Return _BovPens
            End Get
        End Property
        Public ReadOnly Property VeauBoucherie() As Boolean
            Get
                Return _VeauBouc
            End Get
        End Property
        Public ReadOnly Property NaisseurBroutards() As Boolean Implements ICheptelInfo.NaisseurBroutards
            Get
                Return _NaisBrout
            End Get
        End Property
        Public ReadOnly Property CaprinLait() As Boolean Implements ICheptelInfo.CaprinLait
            Get
                Return _CaprinLai
            End Get
        End Property
        Public ReadOnly Property CaprinViande() As Boolean Implements ICheptelInfo.CaprinViande
            Get
                Return _CaprinVia
            End Get
        End Property
        Public ReadOnly Property OvinLait() As Boolean Implements ICheptelInfo.OvinLait
            Get
                Return _OvinLai
            End Get
        End Property
        Public ReadOnly Property OvinViande() As Boolean Implements ICheptelInfo.OvinViande
            Get
                Return _OvinVia
            End Get
        End Property
        Public ReadOnly Property Chevaux() As Boolean Implements ICheptelInfo.Chevaux
            Get
                Return _Chevaux
            End Get
        End Property
        Public ReadOnly Property AvicultureCuniculture() As Boolean Implements ICheptelInfo.AvicultureCuniculture
            Get
                Return _AviCuni
            End Get
        End Property

        Public ReadOnly Property Apiculture() As Boolean
            Get
                Return _Apicult
            End Get
        End Property
        Public ReadOnly Property Pisciculture() As Boolean Implements ICheptelInfo.Pisciculture
            Get
                Return _Piscicult
            End Get
        End Property
        ''' <summary>
        ''' Returns _FlagDAB.
        ''' </summary>
        Public ReadOnly Property EstFlaguePasseport() As Boolean Implements ICheptelInfo.EstFlaguePasseport
            Get
                Return _FlagDAB
            End Get
        End Property
        ''' <summary>
        ''' Returns _Habilit; the R2 authorisation has its own field and property further down.
        ''' </summary>
        Public ReadOnly Property EstHabiliteN98() As Boolean Implements ICheptelInfo.EstHabiliteN98
            Get
                Return _Habilit
            End Get
        End Property
        Public ReadOnly Property EstPorcinEngraisseur() As Boolean
            Get
                Return _PorcEngr
            End Get
        End Property
        Public ReadOnly Property EstPorcinNaisseurEngraisseur() As Boolean
            Get
                Return _PorcNaisEng
            End Get
        End Property
        Public ReadOnly Property EstPorcinNaisseur() As Boolean
            Get
                Return _PorcNais
            End Get
        End Property
        Public ReadOnly Property EditerRecapitulatifFiscal() As Boolean Implements ICheptelInfo.EditerRecapitulatifFiscal
            Get
                Return _CodEdiRecap
            End Get
        End Property
        Public ReadOnly Property EstActifBovins() As Boolean Implements ICheptelInfo.EstActifBovins
            Get
                Return _GrBovins
            End Get
        End Property
        Public ReadOnly Property EstActifOvins() As Boolean Implements ICheptelInfo.EstActifOvins
            Get
                Return _GrOvins
            End Get
        End Property
        Public ReadOnly Property EstActifCaprins() As Boolean Implements ICheptelInfo.EstActifCaprins
            Get
                Return _GrCaprins
            End Get
        End Property
        Public ReadOnly Property EstActifPorcins() As Boolean Implements ICheptelInfo.EstActifPorcins
            Get
                Return _GrPorcins
            End Get
        End Property
        Public ReadOnly Property EstActifVolailleLapin() As Boolean Implements ICheptelInfo.EstActifVolailleLapin
            Get
                Return _GrVolailleLapin
            End Get
        End Property
        Public ReadOnly Property EstActifPisciculture() As Boolean Implements ICheptelInfo.EstActifPisciculture
            Get
                Return _GrPisciculture
            End Get
        End Property
        Public ReadOnly Property EstActifApiculture() As Boolean Implements ICheptelInfo.EstActifApiculture
            Get
                Return _GrApiculture
            End Get
        End Property
        Public ReadOnly Property EstActifEquins() As Boolean Implements ICheptelInfo.EstActifEquins
            Get
                Return _GrEquins
            End Get
        End Property
        Public ReadOnly Property CodeAgentHabituel() As String Implements ICheptelInfo.CodeAgentHabituel
            Get
                Return _Agenthabit
            End Get
        End Property
        Public ReadOnly Property TypeRecapitulatifFiscal() As String
            Get
                Return _TypeRecap
            End Get
        End Property
        Public ReadOnly Property CoordoneesLambertX() As String
            Get
                Return _LambX
            End Get
        End Property
        Public ReadOnly Property CoordoneesLambertY() As String
            Get
                Return _LambY
            End Get
        End Property
        Public ReadOnly Property CoordoneesLambertReference() As String
            Get
                Return _LambRef
            End Get
        End Property
        Public ReadOnly Property TypeExploitation() As String Implements ICheptelInfo.TypeExploitation
            Get
                Return _TypExp
            End Get
        End Property
        Public ReadOnly Property GroupeViande() As String
            Get
                Return _GrpV
            End Get
        End Property
        Public ReadOnly Property Categorie() As String Implements ICheptelInfo.Categorie
            Get
                Return _Categorie
            End Get
        End Property
        ''' <summary>
        ''' 0 when the source column was null.
        ''' </summary>
        Public ReadOnly Property DernierNumeroFolioEdite() As Integer
            Get
                Return _DerNumFolEdi
            End Get
        End Property
        ''' <summary>
        ''' 0 when the source column was null, as with the edited folio number.
        ''' </summary>
        Public ReadOnly Property DernierNumeroFolioSaisi() As Integer
            Get
                Return _DerNumFolSai
            End Get
        End Property
        ''' <summary>
        ''' Date.MinValue when the source column was null; the same holds for every Date property
        ''' below.
        ''' </summary>
        Public ReadOnly Property DateAnniversaireListeBovins() As Date
            Get
                Return _TDaAniListe
            End Get
        End Property
        Public ReadOnly Property DateDerniereEditionListeBovins() As Date
            Get
                Return _TDaDerEdiListe
            End Get
        End Property
        Public ReadOnly Property DateAnniversaireLivreBovins() As Date
            Get
                Return _TDaAniLivBov
            End Get
        End Property
        Public ReadOnly Property DateDerniereEditionLivreBovins() As Date
            Get
                Return _TDaDerEdiLivBov
            End Get
        End Property
        Public ReadOnly Property DateSignatureEngagementDetenteur() As Date
            Get
                Return _TDContratDet
            End Get
        End Property
        Public ReadOnly Property EstHabiliteR2() As Boolean Implements ICheptelInfo.EstHabiliteR2
            Get
                Return _HabilR2
            End Get
        End Property
        ''' <summary>
        ''' String.Empty when the Electro column was null.
        ''' </summary>
        Public ReadOnly Property TypeBoucleElectroniqueBovine() As String Implements ICheptelInfo.TypeBoucleElectroniqueBovine
            Get
                Return _Electro
            End Get
        End Property
        Public ReadOnly Property DateSignatureContratCpb() As Date
            Get
                Return _TDContratCPB
            End Get
        End Property
        Public ReadOnly Property FabricantR2() As String
            Get
                Return _FabR2
            End Get
        End Property
        Public ReadOnly Property FabricantN98() As String
            Get
                Return _FabN98
            End Get
        End Property
        Public ReadOnly Property DateSignatureElectronique() As Date
            Get
                Return _TDElectro
            End Get
        End Property

#End Region

#Region " Méthodes partagées... "

        ''' <summary>
        ''' Returns Nothing without querying when no identifier is given. Otherwise it calls
        ''' belterex.sp_get_CHS with the country code and the number as parameters.
        ''' </summary>
        Private Shared Function ReadData(numeroCheptel As IdentifiantCheptel) As DataRow
            If numeroCheptel Is Nothing Then Return Nothing
            Dim parameters As New List(Of SqlParameter)
            ' CodePays goes to @CpCheptel and Numero to @Cheptel. The SqlParameter(name, value)
            ' constructor infers each parameter's SQL type from the value.
            parameters.Add(New SqlParameter("@CpCheptel", numeroCheptel.CodePays))
            parameters.Add(New SqlParameter("@Cheptel", numeroCheptel.Numero))
            ' A new BelterexDataWorker is created for each call, and its GetDataRow result is
            ' returned as is. Load treats a Nothing result as no herd found.
            Return BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                            "belterex.sp_get_CHS", _
                                                            parameters.ToArray())
        End Function

        ''' <summary>
        ''' Loads by the herd's NumeroCheptel. If that identifier is Nothing, the other overload
        ''' throws ArgumentNullException naming numeroCheptel, not chept.
        ''' </summary>
        Public Shared Function Load(chept As Cheptel) As InfoCheptel
            If chept Is Nothing Then Throw New System.ArgumentNullException("chept")
            Return Load(chept.NumeroCheptel)
        End Function

        ''' <summary>
        ''' Unlike ReadData, this throws on a null identifier instead of returning Nothing. It
        ''' returns Nothing only when ReadData yields no row.
        ''' </summary>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel) As InfoCheptel
            If numeroCheptel Is Nothing Then Throw New System.ArgumentNullException("numeroCheptel")
            Dim caracDataRow As DataRow = ReadData(numeroCheptel)
            ' Passes 1 as the row position for this single-row load; the row itself is mapped by
            ' FillEntityFromDataRow.
            If caracDataRow IsNot Nothing Then Return New InfoCheptel(caracDataRow, 1)

            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Typed collection of InfoCheptel snapshots. With both constructors private, code outside the
    ''' class creates one only through NewInstance.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class InfoCheptelCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of InfoCheptel)

#Region " Méthodes de sérialisation "

        Private Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Deserialization constructor. The runtime calls it by reflection despite its Private
        ''' access.
        ''' </summary>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' <summary>
        ''' Adds nothing to info beyond what the base collection writes.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Constructeurs... "

        ''' <summary>
        ''' Returns a new, empty collection.
        ''' </summary>
        Public Shared Function NewInstance() As InfoCheptelCollection
            Return New InfoCheptelCollection
        End Function
        ''' <summary>
        ''' Creates an empty collection through NewInstance, then fills it from the given sequence
        ''' with the base's InitializeCollection, for example from the result of a LINQ query over
        ''' loaded snapshots.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As Global.System.Collections.Generic.IEnumerable(Of InfoCheptel)) As InfoCheptelCollection
            Dim instance As InfoCheptelCollection = InfoCheptelCollection.NewInstance()
            instance.InitializeCollection(queryResult)
            Return instance
        End Function

#End Region

    End Class

End Namespace
