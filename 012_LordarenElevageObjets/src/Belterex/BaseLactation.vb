' Holds one lactation record for a bovine as an abstract DataEntity. Its subclasses supply the
' data source. Values arrive from a DataRow through FillEntityFromDataRow, which maps each column
' to a private field and turns database nulls into empty strings, zero, Date.MinValue or Nothing.
' They leave and return through the paired InternalSerializeOwnedData and
' InternalDeserializeOwnedData, which must handle the same fields in the same order after the base
' class data. The properties are read-only views of those fields. Race and Cheptel resolve stored
' codes on each access, and Ref305TA is computed from the 305-day TP value rather than stored.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.FastSerializer

Namespace Belterex
<System.SerializableAttribute()>
Public MustInherit Class BaseLactation
    Inherits DataEntity
#Region " Attributes "
    ''' <summary>
    ''' Stays Nothing when either the Pays or the Bovin column is null, and IdentiteEntiteMetier
    ''' then returns an empty string.
    ''' </summary>
    Private _NumeroBovin As IdentifiantBovin
    Private _Nom As String
    ''' <summary>
    ''' Raw race code as read from the row; the Race property turns it into a Race object on demand.
    ''' </summary>
    Private _Race As String
    Private _NumUL As String, _NumLact As Byte
    Private _CauseNonQualif As String, _Qualif As String
    Private _Duree As Short
    Private _BrutLait As Integer, _BrutMG As Integer, _BrutMP As Integer, _BrutTB As Short, _BrutTP As Short, _BrutMSU As Integer
    Private _Ref305Lait As Integer, _Ref305MP As Integer, _Ref305LG As Integer, _Ref305TB As Short, _Ref305TP As Short, _Ref305MSU As Integer
    ''' <summary>
    ''' Each date is Date.MinValue when its column is null, so callers test against Date.MinValue
    ''' rather than Nothing.
    ''' </summary>
    Private _DtVelage As Date, _DtTarieCalc As Date, _DtTarieDecl As Date
    Private _NomPere As String
    Private _NumeroCheptel As IdentifiantCheptel
    ''' <summary>
    ''' Kept as the enum in memory but serialized as its Int32 value. The value 0 stands for any row
    ''' whose Departement is null or not one of the two mapped codes.
    ''' </summary>
    Private _Departement As Departement
    Private _DtNaissance As Date

#End Region
#Region " Constructors "
    ''' <summary>
    ''' Passes the row and its position to DataEntity; this class adds no work of its own at
    ''' construction.
    ''' </summary>
    Protected Sub New(ByVal dRow As DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub
#End Region
#Region " Serialization members "
    ''' <summary>
    ''' Deserialization constructor that forwards info and context to DataEntity unchanged.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
    ''' <summary>
    ''' Adds nothing beyond DataEntity; the fields of this class are written by
    ''' InternalSerializeOwnedData.
    ''' </summary>
    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>Serializes owned data to the specified writer.</summary>
    ''' <param name="writer">The <see cref="SerializationWriter" /> used to write data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">writer is <c>null</c>.</exception>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
        ' The guard comes before the base call, so a null writer fails before anything is written.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Base data goes first, and InternalDeserializeOwnedData also reads the base part first,
        ' so the two sequences line up field by field.
        MyBase.InternalSerializeOwnedData(writer, context)
        ' From here on, the write order is the stored format. Adding, removing or reordering a
        ' field here without the same change to the matching read in InternalDeserializeOwnedData
        ' makes every later field read the wrong bytes or type.
        writer.WriteObject(_NumeroBovin)
        writer.WriteOptimized(_Nom)
        writer.WriteOptimized(_Race)
        writer.WriteOptimized(_NumUL)
        ' The byte uses plain Write and is read back with ReadByte; changing one side to an
        ' optimized call breaks the pairing.
        writer.Write(_NumLact)
        writer.WriteOptimized(_CauseNonQualif)
        writer.WriteOptimized(_Qualif)
        writer.WriteOptimized(_Duree)
        writer.WriteOptimized(_BrutLait)
        writer.WriteOptimized(_BrutMG)
        writer.WriteOptimized(_BrutMP)
        writer.WriteOptimized(_BrutTB)
        writer.WriteOptimized(_BrutTP)
        writer.WriteOptimized(_BrutMSU)
        writer.WriteOptimized(_Ref305Lait)
        writer.WriteOptimized(_Ref305MP)
        writer.WriteOptimized(_Ref305LG)
        writer.WriteOptimized(_Ref305TB)
        writer.WriteOptimized(_Ref305TP)
        writer.WriteOptimized(_Ref305MSU)
        writer.WriteOptimized(_DtVelage)
        writer.WriteOptimized(_DtTarieCalc)
        writer.WriteOptimized(_DtTarieDecl)
        writer.WriteOptimized(_NomPere)
        writer.WriteObject(_NumeroCheptel)
        ' The enum goes out as its Int32 value and comes back through CType at the matching read,
        ' so renumbering Departement members changes the meaning of stored data.
        writer.WriteOptimized(CInt(_Departement))
        writer.WriteOptimized(Me._DtNaissance)
    End Sub

    ''' <summary>Deserializes owned data with the specified reader.</summary>
    ''' <param name="reader">The <see cref="SerializationReader" /> used to read data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">reader is <c>null</c>.</exception>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            ' Only the two identifiers go through ReadObject, mirroring the two WriteObject calls;
            ' the DirectCast types must match what was written.
            _NumeroBovin = DirectCast(.ReadObject(), IdentifiantBovin)
            _Nom = .ReadOptimizedString
            _Race = .ReadOptimizedString
            _NumUL = .ReadOptimizedString
            _NumLact = .ReadByte
            _CauseNonQualif = .ReadOptimizedString
            _Qualif = .ReadOptimizedString
            _Duree = .ReadOptimizedInt16
            _BrutLait = .ReadOptimizedInt32
            _BrutMG = .ReadOptimizedInt32
            _BrutMP = .ReadOptimizedInt32
            _BrutTB = .ReadOptimizedInt16
            _BrutTP = .ReadOptimizedInt16
            _BrutMSU = .ReadOptimizedInt32
            _Ref305Lait = .ReadOptimizedInt32
            _Ref305MP = .ReadOptimizedInt32
            _Ref305LG = .ReadOptimizedInt32
            _Ref305TB = .ReadOptimizedInt16
            _Ref305TP = .ReadOptimizedInt16
            _Ref305MSU = .ReadOptimizedInt32
            _DtVelage = .ReadOptimizedDateTime
            _DtTarieCalc = .ReadOptimizedDateTime
            _DtTarieDecl = .ReadOptimizedDateTime
            _NomPere = .ReadOptimizedString
            _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            _Departement = CType(.ReadOptimizedInt32, Departement)
            Me._DtNaissance = .ReadOptimizedDateTime
        End With
    End Sub
#End Region
#Region " Public Properties "
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' Builds the bovine identifier followed by " Lact:" and the lactation number as
            ' formatted by ToNumberString, through the ToFormatInvariant extension. Without a
            ' bovine identifier it returns an empty string rather than partial text.
            Return If(_NumeroBovin IsNot Nothing, "{0} Lact:{1}".ToFormatInvariant(_NumeroBovin, _NumLact.ToNumberString), String.Empty)
        End Get
    End Property

#End Region
#Region " Overrides "
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        ' Both Pays and Bovin must be present, otherwise the identifier stays Nothing. And
        ' evaluates both IsNull calls, which has no effect on the row.
        _NumeroBovin = If(Not dRow.IsNull("Pays") And Not dRow.IsNull("Bovin"),
            New IdentifiantBovin(dRow("Pays").ToString, dRow("Bovin").ToString), Nothing)
        _Nom = If(Not dRow.IsNull("NomBovi"), dRow("NomBovi").ToString, String.Empty)
        _Race = If(Not dRow.IsNull("Race"), dRow("Race").ToString, String.Empty)
        _NumUL = If(Not dRow.IsNull("UL"), dRow("UL").ToString, String.Empty)
        ' CByte throws OverflowException for a lactation number outside 0 to 255; a null column
        ' gives 0.
        _NumLact = If(Not dRow.IsNull("NuLact"), CByte(dRow("NuLact")), CByte(0))
        _CauseNonQualif = If(Not dRow.IsNull("CaNoQu"), dRow("CaNoQu").ToString, String.Empty)
        _Qualif = If(Not dRow.IsNull("TyQuLa"), dRow("TyQuLa").ToString, String.Empty)
        ' Short fields follow the same pattern: CShort throws OverflowException outside -32768 to
        ' 32767, and null yields 0.
        _Duree = If(Not dRow.IsNull("DuLact"), CShort(dRow("DuLact")), CShort(0))
        _BrutLait = If(Not dRow.IsNull("LaToLa"), CInt(dRow("LaToLa")), 0)
        _BrutMG = If(Not dRow.IsNull("MGToLa"), CInt(dRow("MGToLa")), 0)
        _BrutMP = If(Not dRow.IsNull("MPToLa"), CInt(dRow("MPToLa")), 0)
        _BrutTB = If(Not dRow.IsNull("TBTOLA"), CShort(dRow("TBTOLA")), CShort(0))
        _BrutTP = If(Not dRow.IsNull("TPToLa"), CShort(dRow("TPToLa")), CShort(0))
        _BrutMSU = If(Not dRow.IsNull("MSUToLa"), CInt(dRow("MSUToLa")), 0)
        _Ref305Lait = If(Not dRow.IsNull("LA305L"), CInt(dRow("LA305L")), 0)
        ' The MG305L column feeds _Ref305LG, which is exposed as Ref305LG.
        _Ref305LG = If(Not dRow.IsNull("MG305L"), CInt(dRow("MG305L")), 0)
        _Ref305MP = If(Not dRow.IsNull("MP305L"), CInt(dRow("MP305L")), 0)
        _Ref305TB = If(Not dRow.IsNull("TB305L"), CShort(dRow("TB305L")), CShort(0))
        _Ref305TP = If(Not dRow.IsNull("TP305L"), CShort(dRow("TP305L")), CShort(0))
        _Ref305MSU = If(Not dRow.IsNull("MSU305"), CInt(dRow("MSU305")), 0)
        _DtVelage = If(Not dRow.IsNull("Velage"), CDate(dRow("Velage")), Date.MinValue)
        _DtTarieCalc = If(Not dRow.IsNull("DaTariss1"), CDate(dRow("DaTariss1")), Date.MinValue)
        _NomPere = If(Not dRow.IsNull("NomPere"), dRow("NomPere").ToString, String.Empty)
        ' The country is fixed to "FR" because the row supplies only the number. A null Cheptel
        ' column leaves the identifier Nothing, and the Cheptel property then passes Nothing to
        ' Cheptel.Load.
        _NumeroCheptel = If(Not dRow.IsNull("Cheptel"), New IdentifiantCheptel("FR", dRow("Cheptel").ToString), Nothing)
        _DtTarieDecl = If(Not dRow.IsNull("DaTaDe"), CDate(dRow("DaTaDe")), Date.MinValue)
        ' Only the exact strings "67" and "68" map to named members. Any other text, including a
        ' padded value such as " 67", falls to enum value 0, as does a null column.
        If Not dRow.IsNull("Departement") Then
            Select Case dRow("Departement").ToString
                Case "67" : _Departement = Departement.DalteRio
                Case "68" : _Departement = Departement.Haut_Rhin
                Case Else : _Departement = CType(0, Departement)
            End Select
        Else
            _Departement = CType(0, Departement)
        End If
        _DtNaissance = If(Not dRow.IsNull("DtNaissance"), CType(dRow("DtNaissance"), Date), Date.MinValue)
    End Sub

#End Region
#Region " Properties "
    ''' <summary>Numéro de l'animal</summary>
    Public ReadOnly Property NumeroAnimal As IdentifiantBovin
        Get
            Return _NumeroBovin
        End Get
    End Property
    ''' <summary>Nom du bovin</summary>
    Public ReadOnly Property NomBovin As String
        Get
            Return _Nom
        End Get
    End Property
    ''' <summary>Race de l'animal</summary>
    Public ReadOnly Property Race As Race
        Get
            ' Looks the code up on every access. RaceExists is checked first, so an unknown or
            ' empty code returns Nothing without calling GetRace.
            Return If(Belterex.Race.RaceExists(_Race), Belterex.Race.GetRace(_Race), Nothing)
        End Get
    End Property
    ''' <summary>Numéro de l'unité contrôlée du contrôle laitier</summary>
    Public ReadOnly Property NumUniteLait As String
        Get
            Return _NumUL
        End Get
    End Property
    ''' <summary>Numéro de la lactation</summary>
    Public ReadOnly Property NumLactation As Byte
        Get
            Return _NumLact
        End Get
    End Property
    ''' <summary>Cause de non-qualification</summary>
    Public ReadOnly Property CauseNonQualification As String
        Get
            Return _CauseNonQualif
        End Get
    End Property
    ''' <summary>Type de contrôle</summary>
    Public ReadOnly Property Qualification As String
        Get
            Return _Qualif
        End Get
    End Property
    ''' <summary>Durée de lactation (en nombre de jours)</summary>
    Public ReadOnly Property Duree As Short
        Get
            Return _Duree
        End Get
    End Property
    ''' <summary>Production laitière réellement observée</summary>
    Public ReadOnly Property BrutLait As Integer
        Get
            Return _BrutLait
        End Get
    End Property
    ''' <summary>Production MG réellement observée</summary>
    Public ReadOnly Property BrutMG As Integer
        Get
            Return _BrutMG
        End Get
    End Property
    ''' <summary>Production MP réellement observée</summary>
    Public ReadOnly Property BrutMP As Integer
        Get
            Return _BrutMP
        End Get
    End Property
    ''' <summary>Taux butyreux observé</summary>
    Public ReadOnly Property BrutTB As Short
        Get
            Return _BrutTB
        End Get
    End Property
    ''' <summary>Taux protéique observé</summary>
    Public ReadOnly Property BrutTP As Short
        Get
            Return _BrutTP
        End Get
    End Property
    ''' <summary>Production MSU réellement observée</summary>
    Public ReadOnly Property BrutMsu As Integer
        Get
            Return _BrutMSU
        End Get
    End Property
    ''' <summary>Production laitière redressée à 305 jours</summary>
    Public ReadOnly Property Ref305Lait As Integer
        Get
            Return _Ref305Lait
        End Get
    End Property
    ''' <summary>Production MP redressée à 305 jours</summary>
    Public ReadOnly Property Ref305MP As Integer
        Get
            Return _Ref305MP
        End Get
    End Property
    ''' <summary>Production MG redressée à 305 jours</summary>
    Public ReadOnly Property Ref305LG As Integer
        Get
            Return _Ref305LG
        End Get
    End Property
    ''' <summary>Taux butyreux redressé à 305 jours</summary>
    Public ReadOnly Property Ref305TB As Short
        Get
            Return _Ref305TB
        End Get
    End Property
    ''' <summary>Taux protéique redressé à 305 jours</summary>
    Public ReadOnly Property Ref305TP As Short
        Get
            Return _Ref305TP
        End Get
    End Property
    ''' <summary>Taux azoté redressé à 305 jours</summary>
    Public ReadOnly Property Ref305TA As Short
        Get
            ' Derived, not stored: the TP value times 1.05, rounded to a whole number with
            ' Math.Round's default to-even midpoint rule. For example, 320 gives 336.0, returned
            ' as 336. Values above 31207 make CShort throw OverflowException, since 31208 rounds
            ' to 32768.
            Return CShort(Math.Round(_Ref305TP * 1.05, 0))
        End Get
    End Property
    ''' <summary>Production MSU redressée à 305 jours</summary>
    Public ReadOnly Property Ref305Msu As Integer
        Get
            Return _Ref305MSU
        End Get
    End Property
    ''' <summary>Date de vêlage</summary>
    Public ReadOnly Property DateVelage As Date
        Get
            Return _DtVelage
        End Get
    End Property
    ''' <summary>Date de tarissement calculée</summary>
    Public ReadOnly Property DateTarissementCalculee As Date
        Get
            Return _DtTarieCalc
        End Get
    End Property
    ''' <summary>Date de tarissement déclarée</summary>
    Public ReadOnly Property DateTarissementDeclaree As Date
        Get
            Return _DtTarieDecl
        End Get
    End Property
    ''' <summary>Nom du père de la vache</summary>
    Public ReadOnly Property NomPere As String
        Get
            Return _NomPere
        End Get
    End Property
    ''' <summary>
    ''' Returns only the identifier; the Cheptel property below turns it into a loaded object.
    ''' </summary>
    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return _NumeroCheptel
        End Get
    End Property
    ''' <summary>Retourne le département</summary>
    Public ReadOnly Property Departement As Departement
        Get
            Return _Departement
        End Get
    End Property
    ''' <summary>Retourne la date de naissance</summary>
    Public ReadOnly Property DateNaissance As Date
        Get
            Return _DtNaissance
        End Get
    End Property
    Public ReadOnly Property Cheptel As Cheptel
        Get
            ' Calls Cheptel.Load on every access with no caching here, so repeated reads repeat
            ' the load. The identifier may be Nothing when the row had no Cheptel value.
            Return Belterex.Cheptel.Load(Me._NumeroCheptel)
        End Get
    End Property

#End Region
End Class
End Namespace
