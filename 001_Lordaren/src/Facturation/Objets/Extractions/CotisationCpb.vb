' Represents one herd returned by the ECB contribution extraction. It is built from a DataRow:
' each column is copied into a field only when it is not DBNull, and the related Cheptel is loaded
' from the herd number. For the fast serializer, the fields are written and read back in one fixed
' order that both methods must share. Reloading from the database is refused, and every business
' value is exposed through read-only properties.
Imports GallaTor.Objets.Core

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets

Namespace Facturation.Objets.Extractions

  ''' <summary>
  ''' Cheptel à facturer en cotisation Conseil de Base - ECB.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class CotisationCpb
    Inherits DataEntity
    Implements ICopyable(Of CotisationCpb)

#Region " Champs "

    ''' <summary>
    ''' Built from the NumCheptel column with the fixed prefix "FR". It stays Nothing when that
    ''' column is DBNull.
    ''' </summary>
    Private _NumeroCheptel As IdentifiantCheptel
    ''' <summary>
    ''' For this field and the other value fields, a DBNull column leaves the type's default value:
    ''' 0, the default DateTime, or False.
    ''' </summary>
    Private _NbBovins As Int32
    Private _DtDebECB As DateTime
    Private _DtFinECB As DateTime
    Private _DtDebCL As DateTime
    Private _DtFinCL As DateTime
    Private _AdhFil As Boolean
    Private _AdhCCBV As Boolean
    Private _AdhCL As Boolean
    Private _Categorie As String

    ''' <summary>
    ''' The herd object loaded during FillEntityFromDataRow. Tiers, NomEleveur and Commune read from
    ''' it.
    ''' </summary>
    Private _Cheptel As Cheptel

#End Region

#Region " Constructeurs "

    Private Sub New()
      MyBase.New()
    End Sub

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Int32)
      MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Deserialization constructor for the standard runtime serializer. Callers must hold the
    ''' SerializationFormatter permission.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

#End Region

#Region " Sérialisation "

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Writes the base data first, then each field in the declared order.
    ''' InternalDeserializeOwnedData reads in exactly this order, so a field added, removed or moved
    ''' here must change there at the same position.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If
      MyBase.InternalSerializeOwnedData(writer, context)
      ' The herd number and the Cheptel are written as whole objects, so deserialization restores
      ' the loaded herd without calling Cheptel.Load again.
      writer.WriteObject(_NumeroCheptel)
      writer.WriteOptimized(_NbBovins)
      writer.WriteOptimized(_DtDebECB)
      writer.WriteOptimized(_DtFinECB)
      writer.WriteOptimized(_DtDebCL)
      writer.WriteOptimized(_DtFinCL)
      writer.Write(_AdhFil)
      writer.Write(_AdhCCBV)
      writer.Write(_AdhCL)
      writer.WriteOptimized(_Categorie)
      writer.WriteObject(_Cheptel)
    End Sub

    ''' <summary>
    ''' Mirrors InternalSerializeOwnedData one read per write. A mismatch in order or type would
    ''' shift every later value.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If
      MyBase.InternalDeserializeOwnedData(reader, context)
      With reader
        _NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
        _NbBovins = .ReadOptimizedInt32
        _DtDebECB = .ReadOptimizedDateTime
        _DtFinECB = .ReadOptimizedDateTime
        _DtDebCL = .ReadOptimizedDateTime
        _DtFinCL = .ReadOptimizedDateTime
        _AdhFil = .ReadBoolean
        _AdhCCBV = .ReadBoolean
        _AdhCL = .ReadBoolean
        _Categorie = .ReadOptimizedString
        _Cheptel = DirectCast(.ReadObject(), Cheptel)
      End With
    End Sub

#End Region

#Region " ICopyable "

    ''' <summary>
    ''' Returns the base copy cast to this type; CopyCore determines which fields it contains.
    ''' </summary>
    Public Function Copy() As CotisationCpb Implements ICopyable(Of CotisationCpb).Copy
      Return DirectCast(MyBase.CopyCore(), CotisationCpb)
    End Function

#End Region

#Region " DataEntity "

    ''' <summary>
    ''' Reload is not supported for this extraction entity. The base helper raises the refusal, and
    ''' the Return line is reached only if that helper returns normally.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        MyBase.ThrowNoReloadSupportException()
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Every column is optional. A field whose column is DBNull keeps its previous value, which is
    ''' its default on a new instance.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Int32)
      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If
      If Not dRow.IsNull("NumCheptel") Then
        ' The column text is taken as the national part of the identifier and combined with "FR".
        _NumeroCheptel = New IdentifiantCheptel("FR", dRow("NumCheptel").ToString)
      End If
      If Not dRow.IsNull("NbBovin") Then
        _NbBovins = CInt(dRow("NbBovin"))
      End If
      If Not dRow.IsNull("DtDebECB") Then
        _DtDebECB = CDate(dRow("DtDebECB"))
      End If
      If Not dRow.IsNull("DtFinECB") Then
        _DtFinECB = CDate(dRow("DtFinECB"))
      End If
      If Not dRow.IsNull("DtDebCL") Then
        _DtDebCL = CDate(dRow("DtDebCL"))
      End If
      If Not dRow.IsNull("DtFinCL") Then
        _DtFinCL = CDate(dRow("DtFinCL"))
      End If
      If Not dRow.IsNull("AdhFil") Then
        _AdhFil = CBool(dRow("AdhFil"))
      End If
      If Not dRow.IsNull("AdhCCBV") Then
        _AdhCCBV = CBool(dRow("AdhCCBV"))
      End If
      If Not dRow.IsNull("AdhCL") Then
        _AdhCL = CBool(dRow("AdhCL"))
      End If
      If Not dRow.IsNull("Categorie") Then
        _Categorie = dRow("Categorie").ToString
      End If
      ' Runs once for every filled row, even when NumCheptel was DBNull; in that case
      ' _NumeroCheptel is passed as it stands.
      _Cheptel = Cheptel.Load(_NumeroCheptel)
    End Sub

    ''' <summary>
    ''' Uses the herd number's text as the business identity.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return _NumeroCheptel.ToString
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Cheptel à facturer en cotisation E.C.B"
      End Get
    End Property

#End Region

#Region " Propriétés "

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
      Get
        Return _NumeroCheptel
      End Get
    End Property

    ''' <summary>
    ''' Exposes the loaded Cheptel through its Tiers type.
    ''' </summary>
    Public ReadOnly Property Tiers() As Tiers
      Get
        Return _Cheptel
      End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when no herd was loaded, so callers never receive Nothing from this
    ''' property or from Commune.
    ''' </summary>
    Public ReadOnly Property NomEleveur() As String
      Get
        If _Cheptel IsNot Nothing Then
          Return _Cheptel.Denomination
        End If
        Return String.Empty
      End Get
    End Property

    Public ReadOnly Property Commune() As String
      Get
        If _Cheptel IsNot Nothing Then
          Return _Cheptel.Commune
        End If
        Return String.Empty
      End Get
    End Property

    Public ReadOnly Property NombreBovins() As Int32
      Get
        Return _NbBovins
      End Get
    End Property

    ''' <summary>
    ''' When DtDebECB was DBNull, this returns the default DateTime; the same applies to the other
    ''' three date properties.
    ''' </summary>
    Public ReadOnly Property DateDebutEcb() As Date
      Get
        Return _DtDebECB
      End Get
    End Property

    Public ReadOnly Property DateFinEcb() As Date
      Get
        Return _DtFinECB
      End Get
    End Property

    Public ReadOnly Property DateDebutCL() As Date
      Get
        Return _DtDebCL
      End Get
    End Property

    Public ReadOnly Property DateFinCL() As Date
      Get
        Return _DtFinCL
      End Get
    End Property

    Public ReadOnly Property AdherentFiliation() As Boolean
      Get
        Return _AdhFil
      End Get
    End Property

    Public ReadOnly Property AdherentControlePerfViande() As Boolean
      Get
        Return _AdhCCBV
      End Get
    End Property

    Public ReadOnly Property AdherentControleLaitier() As Boolean
      Get
        Return _AdhCL
      End Get
    End Property

    Public ReadOnly Property Categorie() As String
      Get
        Return _Categorie
      End Get
    End Property

#End Region

  End Class

End Namespace
