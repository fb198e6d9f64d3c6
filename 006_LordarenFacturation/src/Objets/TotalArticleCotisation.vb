' Holds one read-only aggregate line per article: the article id, counting mode, tariff, number of
' cotisations, and the summed quantity and amounts. Instances are built through the Friend
' constructor, which resolves the tariff from its id, or rebuilt by the fast serializer. The
' serializer's write and read methods must handle the fields in the same order. Copy relies on the
' base class's CopyCore. The tariff-derived properties return empty or zero values when no tariff
' is attached.
Imports System.Runtime.Serialization
Namespace Objets

  <System.Serializable()> _
  Public NotInheritable Class TotalArticleCotisation
    Inherits GallaTor.Objets.Core.SerializableObject
    Implements GallaTor.Objets.Core.ICopyable(Of TotalArticleCotisation)

#Region " Constructeur(s) "

    ''' <summary>
    ''' Private and parameterless, so outside code cannot create an empty instance.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the aggregated values as given. Only the tariff is looked up, through
    ''' TarifArticle.GetTarifArticle, so the instance holds the tariff object rather than its id.
    ''' </summary>
    Friend Sub New(ByVal idArt As Integer, ByVal modeDecompte As String, ByVal idTarif As Integer, ByVal nbCotis As Integer, ByVal totNb As Decimal, ByVal totHt As Decimal, ByVal totTva As Decimal, ByVal totTtc As Decimal)
      MyBase.New()
      Me._IdArticleCotisation = idArt
      Me._ModeDecompte = modeDecompte
      Me._TarifArticle = Lordaren.Facturation.Objets.TarifArticle.GetTarifArticle(idTarif)
      Me._NbCotisations = nbCotis
      Me._TotalNb = totNb
      Me._TotalHT = totHt
      Me._TotalTva = totTva
      Me._TotalTtc = totTtc
    End Sub

#Region " Sérialisation "

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Base data is written first, then each field in declaration order. TarifArticle goes through
    ''' WriteObject, so the full tariff is stored and no lookup is needed when reading.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
      MyBase.InternalSerializeOwnedData(writer, context)
      writer.WriteOptimized(Me._IdArticleCotisation)
      writer.WriteOptimized(Me._ModeDecompte)
      writer.WriteObject(Me._TarifArticle)
      writer.WriteOptimized(Me._NbCotisations)
      writer.WriteOptimized(Me._TotalNb)
      writer.WriteOptimized(Me._TotalHT)
      writer.WriteOptimized(Me._TotalTva)
      writer.WriteOptimized(Me._TotalTtc)
    End Sub

    ''' <summary>
    ''' Reads must mirror InternalSerializeOwnedData exactly, type for type and in the same order,
    ''' or every later field is misread.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
      If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
      MyBase.InternalDeserializeOwnedData(reader, context)
      With reader
        _IdArticleCotisation = .ReadOptimizedInt32()
        _ModeDecompte = .ReadOptimizedString()
        _TarifArticle = DirectCast(.ReadObject(), TarifArticle)
        _NbCotisations = .ReadOptimizedInt32()
        _TotalNb = .ReadOptimizedDecimal()
        _TotalHT = .ReadOptimizedDecimal()
        _TotalTva = .ReadOptimizedDecimal()
        _TotalTtc = .ReadOptimizedDecimal()
      End With
    End Sub

#End Region

#End Region ' Constructeur(s)

#Region " Propriétés Personnalisées "

    Public ReadOnly Property IdArticleCotisation() As Integer
      Get
        Return (_IdArticleCotisation)
      End Get
    End Property
    Public ReadOnly Property ModeDecompte() As String
      Get
        Return (_ModeDecompte)
      End Get
    End Property
    Public ReadOnly Property TarifArticle() As TarifArticle
      Get
        Return (_TarifArticle)
      End Get
    End Property
    ''' <summary>
    ''' Falls back to String.Empty when no tariff is attached, so callers always get a string.
    ''' </summary>
    Public ReadOnly Property TarifArticleLibelle() As String
      Get
        If (Me._TarifArticle IsNot Nothing) Then
          Return (Me._TarifArticle.Libelle)
        Else
          Return (String.Empty)
        End If
      End Get
    End Property
    ''' <summary>
    ''' Like TarifArticleTauxTva below, it returns Decimal.Zero rather than failing when the tariff
    ''' is missing.
    ''' </summary>
    Public ReadOnly Property TarifArticleMontantUnitHT() As Decimal
      Get
        If (Me._TarifArticle IsNot Nothing) Then
          Return (Me._TarifArticle.MontantUnitHT)
        Else
          Return (Decimal.Zero)
        End If
      End Get
    End Property
    Public ReadOnly Property TarifArticleTauxTva() As Decimal
      Get
        If (Me._TarifArticle IsNot Nothing) Then
          Return (Me._TarifArticle.TauxTva)
        Else
          Return (Decimal.Zero)
        End If
      End Get
    End Property
    Public ReadOnly Property NombreCotisations() As Integer
      Get
        Return (_NbCotisations)
      End Get
    End Property
    ''' <summary>
    ''' Summed element count of the group, held as a Decimal; NombreCotisations instead counts the
    ''' grouped entries.
    ''' </summary>
    Public ReadOnly Property NombreTotal() As Decimal
      Get
        Return (_TotalNb)
      End Get
    End Property
    Public ReadOnly Property TotalHT() As Decimal
      Get
        Return (_TotalHT)
      End Get
    End Property
    Public ReadOnly Property TotalTva() As Decimal
      Get
        Return (_TotalTva)
      End Get
    End Property
    Public ReadOnly Property TotalTtc() As Decimal
      Get
        Return (_TotalTtc)
      End Get
    End Property

#End Region ' Propriétés Personnalisées

#Region " Attributs "

    Private _IdArticleCotisation As Integer
    Private _ModeDecompte As String
    Private _TarifArticle As TarifArticle
    Private _NbCotisations As Integer
    Private _TotalNb As Decimal
    Private _TotalHT As Decimal
    Private _TotalTva As Decimal
    Private _TotalTtc As Decimal

#End Region ' Attributs

#Region " ICopyable(Of TotalArticleCotisation) "

    ''' <summary>
    ''' Returns the base class's CopyCore result cast to this type.
    ''' </summary>
    Public Function Copy() As TotalArticleCotisation Implements GallaTor.Objets.Core.ICopyable(Of TotalArticleCotisation).Copy
      Return (DirectCast(MyBase.CopyCore(), TotalArticleCotisation))
    End Function

#End Region ' ICopyable(Of TotalArticleCotisation)

  End Class

End Namespace
