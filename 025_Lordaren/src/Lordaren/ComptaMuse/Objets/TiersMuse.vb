' Represents one third-party account record as a read-only entity. Load takes the establishment
' code from the accounting's options and calls ReadData, which runs a stored procedure keyed on
' four codes. The returned DataRow goes to the base constructor, and FillEntityFromDataRow is the
' override that copies each column into a private field. The same fields pass through the base
' serializer in InternalSerializeOwnedData and InternalDeserializeOwnedData, which must list them
' in the same order and with the same types. The properties return the fields unchanged, except
' that integer dates are converted each time they are read. GetLigneTiers writes some of the
' fields into a fixed-column export line and leaves many columns blank.
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Text
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Sealed so that the field list written and read by the serialization overrides cannot be
    ''' extended by a subclass. Both constructors are private, so callers get an instance only from
    ''' Load, from Copy or by deserialization.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TiersMuse : Inherits DataEntity : Implements ICopyable(Of TiersMuse)

        ''' <summary>
        ''' _CdComptabilite, _COETAB, _NATIER and _COTIER together form the lookup key passed to
        ''' ReadData. They must keep their values for ReloadDataRow to find the same row again.
        ''' </summary>
        Private _CdComptabilite As String
        Private _COETAB As String
        Private _NATIER As String
        Private _COTIER As String
        Private _TYTIE1 As String
        Private _TIREGR As String
        Private _RASOCI As String
        Private _MODIRE As String
        Private _EXRETE As String
        Private _ADTIE1 As String
        Private _ADTIE2 As String
        Private _ADTIE3 As String
        Private _ADTIE4 As String
        Private _ADTIE5 As String
        Private _COPOST As String
        Private _VITIER As String
        Private _PATIER As String
        Private _TELEPH As String
        Private _TELECO As String
        Private _TELEXT As String
        Private _NUSIRN As String
        Private _NUSIRT As String
        Private _UNINSE As String
        Private _ADPAT1 As String
        Private _ADPAT2 As String
        Private _ADPAT3 As String
        Private _ADPAT4 As String
        Private _ADPAT5 As String
        Private _COPOPA As String
        Private _VIPAIE As String
        Private _TYTIE2 As String
        Private _COCODE As String
        Private _COREGU As String
        Private _COREG1 As String
        ''' <summary>
        ''' Dates are held as integers, as are _DEUTIL, _DADERE, _DAPRRE and _DACREA. The matching
        ''' Date properties convert them through ToOracleDate(True) on every read, so serialization
        ''' and row filling deal only with Int32 values.
        ''' </summary>
        Private _LIUTIL As Integer
        Private _DEUTIL As Integer
        Private _TERELA As String
        Private _EDRELE As String
        Private _REGTVA As String
        Private _VALZU1 As String
        Private _VALZU2 As String
        Private _VALZU3 As String
        Private _DADERE As Integer
        Private _DAPRRE As Integer
        Private _COCLIE As String
        Private _COCORV As String
        Private _COCORE As String
        Private _COCODR As String
        Private _COCORC As String
        Private _FASTCL As String
        Private _FATACL As String
        ''' <summary>
        ''' The only Decimal field. It is filled from TARECL and serialized with the Decimal
        ''' methods, but the export line uses the rate passed to GetLigneTiers rather than this
        ''' field.
        ''' </summary>
        Private _TARECL As Decimal
        Private _FACTTC As String
        Private _FAMTVA As String
        Private _CLINEX As String
        Private _INTERL As String
        Private _NORRIB As Integer
        Private _DENURI As Integer
        Private _NURIDE As Integer
        Private _DEEDFA As String
        Private _RASOLO As String
        Private _NUTVIN As String
        Private _NUMNIR As String
        Private _TIHOUE As String
        Private _TINOCO As String
        Private _DACREA As Integer
        Private _HECREA As Integer
        Private _ANCOTI As String
        Private _TIMAIL As String

#Region "Constructeurs"
        ''' <summary>
        ''' Used only by Load, with a row position of 1. The base class receives the row and its
        ''' position; this override only supplies FillEntityFromDataRow.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor required by the standard ISerializable pattern. All field
        ''' restoration is left to the base class and the InternalDeserializeOwnedData override.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing of its own. It delegates to the base so that the base serialization path,
        ''' which ends in InternalSerializeOwnedData, stays in charge of writing the fields.
        ''' </summary>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Implementation standard des méthodes de sérialisation propre aux DTO Oracle"

        ''' <summary>
        ''' Writes the base data first and then every field in declaration order. The reader below
        ''' must consume exactly the same sequence with matching types. Inserting, removing or
        ''' reordering a field on one side only misaligns every later value when a stream is read
        ''' back.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            ' The base data must come before the owned fields, because
            ' InternalDeserializeOwnedData also reads the base part first.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_NATIER)
            writer.WriteOptimized(_COTIER)
            writer.WriteOptimized(_TYTIE1)
            writer.WriteOptimized(_TIREGR)
            writer.WriteOptimized(_RASOCI)
            writer.WriteOptimized(_MODIRE)
            writer.WriteOptimized(_EXRETE)
            writer.WriteOptimized(_ADTIE1)
            writer.WriteOptimized(_ADTIE2)
            writer.WriteOptimized(_ADTIE3)
            writer.WriteOptimized(_ADTIE4)
            writer.WriteOptimized(_ADTIE5)
            writer.WriteOptimized(_COPOST)
            writer.WriteOptimized(_VITIER)
            writer.WriteOptimized(_PATIER)
            writer.WriteOptimized(_TELEPH)
            writer.WriteOptimized(_TELECO)
            writer.WriteOptimized(_TELEXT)
            writer.WriteOptimized(_NUSIRN)
            writer.WriteOptimized(_NUSIRT)
            writer.WriteOptimized(_UNINSE)
            writer.WriteOptimized(_ADPAT1)
            writer.WriteOptimized(_ADPAT2)
            writer.WriteOptimized(_ADPAT3)
            writer.WriteOptimized(_ADPAT4)
            writer.WriteOptimized(_ADPAT5)
            writer.WriteOptimized(_COPOPA)
            writer.WriteOptimized(_VIPAIE)
            writer.WriteOptimized(_TYTIE2)
            writer.WriteOptimized(_COCODE)
            writer.WriteOptimized(_COREGU)
            writer.WriteOptimized(_COREG1)
            ' These two are Integer fields, so this overload differs from the string writes around
            ' it. The reader must use ReadOptimizedInt32 at the same position.
            writer.WriteOptimized(_LIUTIL)
            writer.WriteOptimized(_DEUTIL)
            writer.WriteOptimized(_TERELA)
            writer.WriteOptimized(_EDRELE)
            writer.WriteOptimized(_REGTVA)
            writer.WriteOptimized(_VALZU1)
            writer.WriteOptimized(_VALZU2)
            writer.WriteOptimized(_VALZU3)
            writer.WriteOptimized(_DADERE)
            writer.WriteOptimized(_DAPRRE)
            writer.WriteOptimized(_COCLIE)
            writer.WriteOptimized(_COCORV)
            writer.WriteOptimized(_COCORE)
            writer.WriteOptimized(_COCODR)
            writer.WriteOptimized(_COCORC)
            writer.WriteOptimized(_FASTCL)
            writer.WriteOptimized(_FATACL)
            ' Decimal overload; it pairs with ReadOptimizedDecimal at the same position in the
            ' reader.
            writer.WriteOptimized(_TARECL)
            writer.WriteOptimized(_FACTTC)
            writer.WriteOptimized(_FAMTVA)
            writer.WriteOptimized(_CLINEX)
            writer.WriteOptimized(_INTERL)
            writer.WriteOptimized(_NORRIB)
            writer.WriteOptimized(_DENURI)
            writer.WriteOptimized(_NURIDE)
            writer.WriteOptimized(_DEEDFA)
            writer.WriteOptimized(_RASOLO)
            writer.WriteOptimized(_NUTVIN)
            writer.WriteOptimized(_NUMNIR)
            writer.WriteOptimized(_TIHOUE)
            writer.WriteOptimized(_TINOCO)
            writer.WriteOptimized(_DACREA)
            writer.WriteOptimized(_HECREA)
            writer.WriteOptimized(_ANCOTI)
            writer.WriteOptimized(_TIMAIL)
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData. The base part is read first, then each field in
        ''' the exact order and type in which it was written. A stream written before a field list
        ''' change cannot be read correctly after it.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' The With block only shortens the calls. Each assignment consumes the next value in
            ' the stream, so these lines cannot be sorted or grouped differently from the writer.
            With reader
                _CdComptabilite = .ReadOptimizedString()
                _COETAB = .ReadOptimizedString()
                _NATIER = .ReadOptimizedString()
                _COTIER = .ReadOptimizedString()
                _TYTIE1 = .ReadOptimizedString()
                _TIREGR = .ReadOptimizedString()
                _RASOCI = .ReadOptimizedString()
                _MODIRE = .ReadOptimizedString()
                _EXRETE = .ReadOptimizedString()
                _ADTIE1 = .ReadOptimizedString()
                _ADTIE2 = .ReadOptimizedString()
                _ADTIE3 = .ReadOptimizedString()
                _ADTIE4 = .ReadOptimizedString()
                _ADTIE5 = .ReadOptimizedString()
                _COPOST = .ReadOptimizedString()
                _VITIER = .ReadOptimizedString()
                _PATIER = .ReadOptimizedString()
                _TELEPH = .ReadOptimizedString()
                _TELECO = .ReadOptimizedString()
                _TELEXT = .ReadOptimizedString()
                _NUSIRN = .ReadOptimizedString()
                _NUSIRT = .ReadOptimizedString()
                _UNINSE = .ReadOptimizedString()
                _ADPAT1 = .ReadOptimizedString()
                _ADPAT2 = .ReadOptimizedString()
                _ADPAT3 = .ReadOptimizedString()
                _ADPAT4 = .ReadOptimizedString()
                _ADPAT5 = .ReadOptimizedString()
                _COPOPA = .ReadOptimizedString()
                _VIPAIE = .ReadOptimizedString()
                _TYTIE2 = .ReadOptimizedString()
                _COCODE = .ReadOptimizedString()
                _COREGU = .ReadOptimizedString()
                _COREG1 = .ReadOptimizedString()
                _LIUTIL = .ReadOptimizedInt32()
                _DEUTIL = .ReadOptimizedInt32()
                _TERELA = .ReadOptimizedString()
                _EDRELE = .ReadOptimizedString()
                _REGTVA = .ReadOptimizedString()
                _VALZU1 = .ReadOptimizedString()
                _VALZU2 = .ReadOptimizedString()
                _VALZU3 = .ReadOptimizedString()
                _DADERE = .ReadOptimizedInt32()
                _DAPRRE = .ReadOptimizedInt32()
                _COCLIE = .ReadOptimizedString()
                _COCORV = .ReadOptimizedString()
                _COCORE = .ReadOptimizedString()
                _COCODR = .ReadOptimizedString()
                _COCORC = .ReadOptimizedString()
                _FASTCL = .ReadOptimizedString()
                _FATACL = .ReadOptimizedString()
                _TARECL = .ReadOptimizedDecimal()
                _FACTTC = .ReadOptimizedString()
                _FAMTVA = .ReadOptimizedString()
                _CLINEX = .ReadOptimizedString()
                _INTERL = .ReadOptimizedString()
                _NORRIB = .ReadOptimizedInt32()
                _DENURI = .ReadOptimizedInt32()
                _NURIDE = .ReadOptimizedInt32()
                _DEEDFA = .ReadOptimizedString()
                _RASOLO = .ReadOptimizedString()
                _NUTVIN = .ReadOptimizedString()
                _NUMNIR = .ReadOptimizedString()
                _TIHOUE = .ReadOptimizedString()
                _TINOCO = .ReadOptimizedString()
                _DACREA = .ReadOptimizedInt32()
                _HECREA = .ReadOptimizedInt32()
                _ANCOTI = .ReadOptimizedString()
                _TIMAIL = .ReadOptimizedString()
            End With
        End Sub

        ''' <summary>
        ''' Delegates to the base CopyCore and casts the result. The copy therefore contains
        ''' whatever the base copying mechanism carries over; no field is copied here by hand.
        ''' </summary>
        Public Function Copy() As TiersMuse Implements ICopyable(Of TiersMuse).Copy
            Return CType(CopyCore(), TiersMuse)
        End Function

#End Region

#Region "Implementation standard des ""Factories"" de l'entité"

        ''' <summary>
        ''' Formatted through the invariant-format extension as nature and code separated by one
        ''' space. For example, nature "F" and code "000123" give "F 000123". The accounting and
        ''' establishment codes are not part of this identity.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return "{0} {1}".ToFormatInvariant(_NATIER, _COTIER)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Tiers Muse"
            End Get
        End Property

        ''' <summary>
        ''' Copies every column by name. A missing column makes the DataRow indexer throw, so the
        ''' stored procedure's result set must contain all of these names. String columns use
        ''' ToString, which turns a database null into an empty string. Integer and decimal columns
        ''' go through CInt or CDec, which throw on a database null, so those columns must always
        ''' hold a value.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then
                Throw New ArgumentNullException("dRow")
            End If

            _CdComptabilite = dRow.Item("CdComptabilite").ToString
            _COETAB = dRow.Item("COETAB").ToString
            _NATIER = dRow.Item("NATIER").ToString
            _COTIER = dRow.Item("COTIER").ToString
            _TYTIE1 = dRow.Item("TYTIE1").ToString
            _TIREGR = dRow.Item("TIREGR").ToString
            _RASOCI = dRow.Item("RASOCI").ToString
            _MODIRE = dRow.Item("MODIRE").ToString
            _EXRETE = dRow.Item("EXRETE").ToString
            _ADTIE1 = dRow.Item("ADTIE1").ToString
            _ADTIE2 = dRow.Item("ADTIE2").ToString
            _ADTIE3 = dRow.Item("ADTIE3").ToString
            _ADTIE4 = dRow.Item("ADTIE4").ToString
            _ADTIE5 = dRow.Item("ADTIE5").ToString
            _COPOST = dRow.Item("COPOST").ToString
            _VITIER = dRow.Item("VITIER").ToString
            _PATIER = dRow.Item("PATIER").ToString
            _TELEPH = dRow.Item("TELEPH").ToString
            _TELECO = dRow.Item("TELECO").ToString
            _TELEXT = dRow.Item("TELEXT").ToString
            _NUSIRN = dRow.Item("NUSIRN").ToString
            _NUSIRT = dRow.Item("NUSIRT").ToString
            _UNINSE = dRow.Item("UNINSE").ToString
            _ADPAT1 = dRow.Item("ADPAT1").ToString
            _ADPAT2 = dRow.Item("ADPAT2").ToString
            _ADPAT3 = dRow.Item("ADPAT3").ToString
            _ADPAT4 = dRow.Item("ADPAT4").ToString
            _ADPAT5 = dRow.Item("ADPAT5").ToString
            _COPOPA = dRow.Item("COPOPA").ToString
            _VIPAIE = dRow.Item("VIPAIE").ToString
            _TYTIE2 = dRow.Item("TYTIE2").ToString
            _COCODE = dRow.Item("COCODE").ToString
            _COREGU = dRow.Item("COREGU").ToString
            _COREG1 = dRow.Item("COREG1").ToString
            ' CInt converts any numeric column type. The column must not be null, unlike the
            ' string columns above, which tolerate nulls.
            _LIUTIL = CInt(dRow.Item("LIUTIL"))
            _DEUTIL = CInt(dRow.Item("DEUTIL"))
            _TERELA = dRow.Item("TERELA").ToString
            _EDRELE = dRow.Item("EDRELE").ToString
            _REGTVA = dRow.Item("REGTVA").ToString
            _VALZU1 = dRow.Item("VALZU1").ToString
            _VALZU2 = dRow.Item("VALZU2").ToString
            _VALZU3 = dRow.Item("VALZU3").ToString
            _DADERE = CInt(dRow.Item("DADERE"))
            _DAPRRE = CInt(dRow.Item("DAPRRE"))
            _COCLIE = dRow.Item("COCLIE").ToString
            _COCORV = dRow.Item("COCORV").ToString
            _COCORE = dRow.Item("COCORE").ToString
            _COCODR = dRow.Item("COCODR").ToString
            _COCORC = dRow.Item("COCORC").ToString
            _FASTCL = dRow.Item("FASTCL").ToString
            _FATACL = dRow.Item("FATACL").ToString
            ' CDec keeps the database value as a Decimal, so no floating-point rounding is
            ' introduced for the discount rate.
            _TARECL = CDec(dRow.Item("TARECL"))
            _FACTTC = dRow.Item("FACTTC").ToString
            _FAMTVA = dRow.Item("FAMTVA").ToString
            _CLINEX = dRow.Item("CLINEX").ToString
            _INTERL = dRow.Item("INTERL").ToString
            _NORRIB = CInt(dRow.Item("NORRIB"))
            _DENURI = CInt(dRow.Item("DENURI"))
            _NURIDE = CInt(dRow.Item("NURIDE"))
            _DEEDFA = dRow.Item("DEEDFA").ToString
            _RASOLO = dRow.Item("RASOLO").ToString
            _NUTVIN = dRow.Item("NUTVIN").ToString
            _NUMNIR = dRow.Item("NUMNIR").ToString
            _TIHOUE = dRow.Item("TIHOUE").ToString
            _TINOCO = dRow.Item("TINOCO").ToString
            _DACREA = CInt(dRow.Item("DACREA"))
            _HECREA = CInt(dRow.Item("HECREA"))
            _ANCOTI = dRow.Item("ANCOTI").ToString
            _TIMAIL = dRow.Item("TIMAIL").ToString

        End Sub

        ''' <summary>
        ''' Re-runs the same keyed query as Load, but with the four key values already stored in the
        ''' instance. This includes the establishment code captured at load time, not a fresh lookup
        ''' from the accounting options.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(_CdComptabilite, _COETAB, _NATIER, _COTIER)
            End Get
        End Property

#End Region
#Region "Membres propres du TiersMuse (équivalent aux Propriétés dans le diagramme de classe)"

        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Checks for existence first, so an unknown accounting code gives Nothing instead of
        ''' whatever GetComptabilite would do with it. The lookup is repeated on every access;
        ''' nothing is cached in the entity.
        ''' </summary>
        Public ReadOnly Property Comptabilite As Comptabilite
            Get
                If (Not Comptabilite.ComptabiliteExists(_CdComptabilite)) Then
                    Return Nothing
                End If
                Return Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
        End Property

        Public ReadOnly Property CodeEtablissement As String
            Get
                Return _COETAB
            End Get
        End Property

        Public ReadOnly Property NatureTiers As String
            Get
                Return _NATIER
            End Get
        End Property

        Public ReadOnly Property CodeTiers As String
            Get
                Return _COTIER
            End Get
        End Property

        Public ReadOnly Property TypeTiers1 As String
            Get
                Return _TYTIE1
            End Get
        End Property

        Public ReadOnly Property TiersRegroupement As String
            Get
                Return _TIREGR
            End Get
        End Property

        Public ReadOnly Property RaisonSociale As String
            Get
                Return _RASOCI
            End Get
        End Property

        Public ReadOnly Property MotDirecteur As String
            Get
                Return _MODIRE
            End Get
        End Property

        Public ReadOnly Property ExistanceRetenue As String
            Get
                Return _EXRETE
            End Get
        End Property

        Public ReadOnly Property Adresse1 As String
            Get
                Return _ADTIE1
            End Get
        End Property

        Public ReadOnly Property Adresse2 As String
            Get
                Return _ADTIE2
            End Get
        End Property

        Public ReadOnly Property Adresse3 As String
            Get
                Return _ADTIE3
            End Get
        End Property

        Public ReadOnly Property Adresse4 As String
            Get
                Return _ADTIE4
            End Get
        End Property

        Public ReadOnly Property Adresse5 As String
            Get
                Return _ADTIE5
            End Get
        End Property

        Public ReadOnly Property CodePostal As String
            Get
                Return _COPOST
            End Get
        End Property

        Public ReadOnly Property Ville As String
            Get
                Return _VITIER
            End Get
        End Property

        Public ReadOnly Property Pays As String
            Get
                Return _PATIER
            End Get
        End Property

        Public ReadOnly Property Telephone As String
            Get
                Return _TELEPH
            End Get
        End Property

        Public ReadOnly Property Telecopie As String
            Get
                Return _TELECO
            End Get
        End Property

        Public ReadOnly Property Telex As String
            Get
                Return _TELEXT
            End Get
        End Property

        Public ReadOnly Property Siren As String
            Get
                Return _NUSIRN
            End Get
        End Property

        Public ReadOnly Property Siret As String
            Get
                Return _NUSIRT
            End Get
        End Property

        Public ReadOnly Property Insee As String
            Get
                Return _UNINSE
            End Get
        End Property

        Public ReadOnly Property AdressePaiement1 As String
            Get
                Return _ADPAT1
            End Get
        End Property

        Public ReadOnly Property AdressePaiement2 As String
            Get
                Return _ADPAT2
            End Get
        End Property

        Public ReadOnly Property AdressePaiement3 As String
            Get
                Return _ADPAT3
            End Get
        End Property

        Public ReadOnly Property AdressePaiement4 As String
            Get
                Return _ADPAT4
            End Get
        End Property

        Public ReadOnly Property AdressePaiement5 As String
            Get
                Return _ADPAT5
            End Get
        End Property

        Public ReadOnly Property CodePostalPaiement As String
            Get
                Return _COPOPA
            End Get
        End Property

        Public ReadOnly Property VillePaiement As String
            Get
                Return _VIPAIE
            End Get
        End Property

        Public ReadOnly Property TypeTiers2 As String
            Get
                Return _TYTIE2
            End Get
        End Property

        Public ReadOnly Property CompteContreDepense As String
            Get
                Return _COCODE
            End Get
        End Property

        Public ReadOnly Property CompteRegularisationN As String
            Get
                Return _COREGU
            End Get
        End Property

        Public ReadOnly Property CompteRegularisationN1 As String
            Get
                Return _COREG1
            End Get
        End Property

        ''' <summary>
        ''' Converted from the stored integer on each call. The result depends entirely on the
        ''' ToOracleDate extension; a zero or unusual integer is passed through to that conversion
        ''' unchanged.
        ''' </summary>
        Public ReadOnly Property DateLimiteUtilisation As Date
            Get
                Return _LIUTIL.ToOracleDate(True)
            End Get
        End Property

        Public ReadOnly Property DateDerniereUtilisation As Date
            Get
                Return _DEUTIL.ToOracleDate(True)
            End Get
        End Property

        Public ReadOnly Property TexteRelances As String
            Get
                Return _TERELA
            End Get
        End Property

        Public ReadOnly Property EditionReleves As String
            Get
                Return _EDRELE
            End Get
        End Property

        Public ReadOnly Property RegimeTva As String
            Get
                Return _REGTVA
            End Get
        End Property

        Public ReadOnly Property ValeurZU1 As String
            Get
                Return _VALZU1
            End Get
        End Property

        Public ReadOnly Property ValeurZU2 As String
            Get
                Return _VALZU2
            End Get
        End Property

        Public ReadOnly Property ValeurZU3 As String
            Get
                Return _VALZU3
            End Get
        End Property

        Public ReadOnly Property DateDerniereRelance As Date
            Get
                Return _DADERE.ToOracleDate(True)
            End Get
        End Property

        Public ReadOnly Property DateProchaineRelance As Date
            Get
                Return _DAPRRE.ToOracleDate(True)
            End Get
        End Property

        Public ReadOnly Property CommentaireClient As String
            Get
                Return _COCLIE
            End Get
        End Property

        Public ReadOnly Property CompteContreReversement As String
            Get
                Return _COCORV
            End Get
        End Property

        Public ReadOnly Property CompteContreRecette As String
            Get
                Return _COCORE
            End Get
        End Property

        Public ReadOnly Property CompteContreDiminutionRecette As String
            Get
                Return _COCODR
            End Get
        End Property

        Public ReadOnly Property CompteContreRecetteAClasser As String
            Get
                Return _COCORC
            End Get
        End Property

        Public ReadOnly Property FamilleStatistique As String
            Get
                Return _FASTCL
            End Get
        End Property

        Public ReadOnly Property FamilleTarif As String
            Get
                Return _FATACL
            End Get
        End Property

        ''' <summary>
        ''' This returns the stored value. GetLigneTiers formats the rate its caller passes in,
        ''' which may differ from this one.
        ''' </summary>
        Public ReadOnly Property TauxRemiseClient As Decimal
            Get
                Return _TARECL
            End Get
        End Property

        Public ReadOnly Property FacturationTtc As String
            Get
                Return _FACTTC
            End Get
        End Property

        Public ReadOnly Property FacturationTva As String
            Get
                Return _FAMTVA
            End Get
        End Property

        Public ReadOnly Property ClientInterneExterne As String
            Get
                Return _CLINEX
            End Get
        End Property

        Public ReadOnly Property Interlocuteur As String
            Get
                Return _INTERL
            End Get
        End Property

        Public ReadOnly Property NombreRib As Integer
            Get
                Return _NORRIB
            End Get
        End Property

        Public ReadOnly Property DernierNumeroRib As Integer
            Get
                Return _DENURI
            End Get
        End Property

        Public ReadOnly Property NumeroRibDefaut As Integer
            Get
                Return _NURIDE
            End Get
        End Property

        Public ReadOnly Property DeviceDefaut As String
            Get
                Return _DEEDFA
            End Get
        End Property

        Public ReadOnly Property RaisonSocialeLongue As String
            Get
                Return _RASOLO
            End Get
        End Property

        Public ReadOnly Property NumeroTvaIntracommunautaire As String
            Get
                Return _NUTVIN
            End Get
        End Property

        Public ReadOnly Property NumeroNir As String
            Get
                Return _NUMNIR
            End Get
        End Property

        ''' <summary>
        ''' Keeps the raw column name because no readable name is defined for this value.
        ''' </summary>
        Public ReadOnly Property TIHOUE As String
            Get
                Return _TIHOUE
            End Get
        End Property

        Public ReadOnly Property TiersNonCodifiable As String
            Get
                Return _TINOCO
            End Get
        End Property

        Public ReadOnly Property DateCreation As Date
            Get
                Return _DACREA.ToOracleDate(True)
            End Get
        End Property

        ''' <summary>
        ''' Returned as the raw integer, unlike the date fields, which are converted.
        ''' </summary>
        Public ReadOnly Property HeureCreation As Integer
            Get
                Return _HECREA
            End Get
        End Property

        Public ReadOnly Property AncienCodeTiers As String
            Get
                Return _ANCOTI
            End Get
        End Property

        Public ReadOnly Property Mail As String
            Get
                Return _TIMAIL
            End Get
        End Property

#End Region

#Region "Méthodes propres au TiersMuse"

        ''' <summary>
        ''' Retourne la ligne formatée à destination de MUSE pour l'intégration des tiers MUSE.
        ''' </summary>
        ''' <param name="mode">Format souhaité.</param>
        ''' <param name="tauxRemiseClient">Taux applicable de remise client.</param>
        ''' <returns>String de la ligne formatée.</returns>
        Public Function GetLigneTiers(ByVal mode As ModeFichierTiersMuse, ByVal tauxRemiseClient As Decimal) As String

            ' Fiche24 throws, so a caller still passing that mode fails at run time. NonDefini and
            ' any unknown value both yield an empty string, so callers must treat an empty result
            ' as "no line" rather than as a valid blank record.
            Select Case mode
                Case ModeFichierTiersMuse.TiersFiche24
                    Throw New NotImplementedException("L'export MUSE des tiers selon la fiche 24 n'est plus implémenté.")
                Case ModeFichierTiersMuse.TiersFiche30
                    Return Me.GetLigneTiers_Fiche30(tauxRemiseClient)
                Case ModeFichierTiersMuse.NonDefini
                    Return String.Empty
                Case Else
                    Return String.Empty
            End Select

        End Function

        ''' <summary>
        ''' Retourne la ligne formatée à destination de MUSE pour l'intégration des tiers MUSE en se conformant à la fiche 30
        ''' </summary>
        ''' <param name="tauxRemiseClient">Taux applicable de remise client.</param>
        ''' <returns>String de la ligne formatée selon la fiche 30 rev02</returns>
        ''' <remarks>
        ''' Migration de la ligne Oracle GetLigneMuse30
        ''' </remarks>
        Private Function GetLigneTiers_Fiche30(ByVal tauxRemiseClient As Decimal) As String
            ' The line is built left to right. Each value goes through ToLimitedString with a
            ' fixed width and a space character, and unused columns are filled with explicit space
            ' counts. The position of every column depends on the widths of all the columns before
            ' it, so changing one width or count shifts everything after it.
            Dim ligne As New StringBuilder()

            ligne.Append(Me.CodeEtablissement.ToLimitedString(5, " "c))
            ' Appending an empty string adds no characters, so these separators contribute no
            ' width between columns.
            ligne.Append("")
            ligne.Append(Me.NatureTiers.ToLimitedString(1, " "c))
            ligne.Append("")
            ligne.Append(Me.CodeTiers.ToLimitedString(15, " "c))
            ligne.Append("")
            ligne.Append(Me.TypeTiers1.ToLimitedString(1, " "c))
            ligne.Append("")
            ligne.Append(Me.TiersRegroupement.ToLimitedString(15, " "c))
            ligne.Append("")
            ligne.Append(Me.RaisonSociale.ToLimitedString(30, " "c))
            ligne.Append("")
            ligne.Append(Me.MotDirecteur.ToLimitedString(30, " "c))
            ligne.Append("")
            ligne.Append(Me.ExistanceRetenue.ToLimitedString(1, " "c))
            ligne.Append("")
            ligne.Append(Me.Adresse1.ToLimitedString(32, " "c))
            ligne.Append("")
            ligne.Append(Me.Adresse2.ToLimitedString(32, " "c))
            ligne.Append("")
            ligne.Append(Me.Adresse3.ToLimitedString(32, " "c))
            ligne.Append("")
            ligne.Append(Me.Adresse4.ToLimitedString(32, " "c))
            ligne.Append("")
            ligne.Append(Me.Adresse5.ToLimitedString(32, " "c))
            ligne.Append("")
            ligne.Append(Me.CodePostal.ToLimitedString(5, " "c))
            ligne.Append("")
            ligne.Append(Me.Ville.ToLimitedString(25, " "c))
            ' The city column totals 32 characters in the layout: 25 from the value and 7 padding
            ' spaces. The country column after it totals 25: 20 from the value and 5 spaces.
            ligne.Append(" "c, 7)
            ligne.Append("")
            ligne.Append(Me.Pays.ToLimitedString(20, " "c))
            ligne.Append(" "c, 5)
            ligne.Append("")
            ' Téléphone
            ligne.Append(" "c, 15)
            ligne.Append("")
            ' Télécopie
            ligne.Append(" "c, 15)
            ligne.Append("")
            ' Télex
            ligne.Append(" "c, 15)
            ligne.Append("")
            ' Siren
            ligne.Append(" "c, 9)
            ligne.Append("")
            ' Siret
            ligne.Append(" "c, 5)
            ligne.Append("")
            ' Insee
            ligne.Append(" "c, 4)
            ligne.Append("")
            ' Adresse paiement 1 (ADPAT1 interdit)
            ligne.Append(" "c, 32)
            ligne.Append("")
            ' Adresse paiement 2 (ADPAT2 interdit)
            ligne.Append(" "c, 32)
            ligne.Append("")
            ' Adresse paiement 3 (ADPAT3 interdit)
            ligne.Append(" "c, 32)
            ligne.Append("")
            ' Adresse paiement 4 (ADPAT4 interdit)
            ligne.Append(" "c, 32)
            ligne.Append("")
            ' Adresse paiement 5 (ADPAT5 interdit)
            ligne.Append(" "c, 32)
            ligne.Append("")
            ' Code postal paiement (COPOPA interdit)
            ligne.Append(" "c, 5)
            ligne.Append("")
            ' Ville paiement (VIPAIE interdit)
            ligne.Append(" "c, 25)
            ligne.Append("")
            ' Type tiers2
            ligne.Append(Me.TypeTiers2.ToLimitedString(1, " "c))
            ligne.Append("")
            ' Compte contre-dépense
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Compte régularisation N
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Compte régularisation N-1
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Date limite utilisation
            ligne.Append(" "c, 6)
            ligne.Append("")
            ' Date dernière utilisation
            ligne.Append(" "c, 6)
            ligne.Append("")
            ' Texte relance
            ligne.Append(" "c, 5)
            ' Non suivi
            ligne.Append("")
            ' Edition relevés
            ligne.Append(Me.EditionReleves.ToLimitedString(1, " "c))
            ligne.Append("")
            ' Régime TVA
            ligne.Append(Me.RegimeTva.ToLimitedString(1, " "c))
            ligne.Append("")
            ' ValeurZU1
            ligne.Append(" "c, 20)
            ligne.Append("")
            ' ValeurZU2
            ligne.Append(" "c, 20)
            ligne.Append("")
            ' ValeurZU3
            ligne.Append(" "c, 20)
            ligne.Append("")
            ' Commentaire client
            ligne.Append(" "c, 60)
            ligne.Append("")
            ' Compte contre-reversement
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Compte contre-recette
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Compte contre-diminution recette
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Compte contre-recette à classer
            ligne.Append(" "c, 10)
            ligne.Append("")
            ' Famille statistique tiers
            ligne.Append(" "c, 4)
            ligne.Append("")
            ' Famille tarif
            ligne.Append(" "c, 4)
            ligne.Append("")
            ' Taux remise client
            If tauxRemiseClient <= 1D Then
                Dim tRemise As String = (tauxRemiseClient * 100D).ToNumberInvariantString(2)
                ligne.Append(tRemise.ToLimitedString(6, " "c))
            Else
                ' This copy into a local leaves the value unchanged; the branch differs from the
                ' one above only in skipping the multiplication.
                Dim tRemiseDecimal As Decimal = tauxRemiseClient

                Dim tRemise As String = tRemiseDecimal.ToNumberInvariantString(2)
                ligne.Append(tRemise.ToLimitedString(6, " "c))
            End If
            ligne.Append("")

            ' Facturation TTC
            ligne.Append(Me.FacturationTtc.ToLimitedString(1, " "c))
            ligne.Append("")
            ' Facturation TVA
            ligne.Append(Me.FacturationTva.ToLimitedString(1, " "c))
            ligne.Append("")
            ' Client interne / externe
            ligne.Append(Me.ClientInterneExterne.ToLimitedString(1, " "c))
            ligne.Append("")
            ' Interlocuteur (INTERL interdit)
            ligne.Append(" "c, 40)
            ' 40 celon test visuel dans MUSE. 35 seulement dans la fiche 30
            ligne.Append("")

            ' Numéro rib par défaut
            ligne.Append(Me.NumeroRibDefaut.ToNumberFixedString(4))
            ligne.Append("")
            ' Numéro NIR
            ligne.Append(Me.NumeroNir.ToLimitedString(15, " "c))
            ligne.Append("")
            ' Tiers non codifiable
            ligne.Append(Me.TiersNonCodifiable.ToLimitedString(1, " "c))
            ligne.Append("")

            ' The result has no line terminator; the caller is responsible for separating lines
            ' when writing a file.
            Return ligne.ToString
        End Function

#End Region

#Region "Méthodes statiques Oracle-Like"

        ''' <summary>
        ''' Runs a stored procedure with the four key values as named parameters, matching the
        ''' columns read in FillEntityFromDataRow. Load treats a Nothing result as "record not
        ''' found".
        ''' </summary>
        Private Shared Function ReadData(ByVal codeCompta As String, ByVal codeEtablissement As String, ByVal natureTiers As String, ByVal codeTiers As String) As DataRow
            Return Global.Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_TIE_Pk", New SqlParameter("@CdComptabilite", codeCompta),
                                                                         New SqlParameter("@COETAB", codeEtablissement), New SqlParameter("@NATIER", natureTiers), New SqlParameter("@COTIER", codeTiers))
        End Function

        ''' <summary>
        ''' Builds an entity only when the keyed row exists and returns Nothing otherwise, so
        ''' callers must check for Nothing. A null accounting is rejected up front.
        ''' </summary>
        Public Shared Function Load(ByVal compta As Comptabilite, ByVal natureTiers As String, ByVal codeTiers As String) As TiersMuse
            If (compta Is Nothing) Then Throw New ArgumentNullException("compta")

            ' The options are resolved as of a date read from a shared parameter, so the
            ' establishment code depends on that setting rather than on today's date. If the
            ' parameter has no value, reading Value on the nullable date throws
            ' InvalidOperationException.
            Dim dtArret As Date? = RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            Dim optionsCompta As OptionsComptabilite = compta.GetOptions(dtArret.Value)
            ' The accounting's identifier and the establishment code come from the accounting
            ' side. Only the nature and code come from the caller, so the same pair can give
            ' different records for different accountings.
            Dim dRow As DataRow = ReadData(compta.IdComptabilite, optionsCompta.MuseCodeEtablissement, natureTiers, codeTiers)
            If (dRow IsNot Nothing) Then
                Return New TiersMuse(dRow, 1)
            End If
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
