' Accumulates the net excluding-tax and tax amounts of articles that share one VAT sector id, so
' totals can be kept per sector. A group is seeded from one article by the constructor and grows
' through Add or the + operator, which add into the same instance in place and skip articles from
' another sector. Ordering, equality and hashing rest on the sector id alone, so two groups with
' different totals but the same sector are equal. The rate and code are fetched from the sector on
' each read, while the id and both totals go through the fast serializer in a fixed order.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace Objets

  ''' <summary>
  ''' Objet <see cref="GroupeTva"/> représentant le regroupement en TVA de Article
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GroupeTva
    Inherits SerializableObject
    Implements ICopyable(Of GroupeTva)
    Implements IComparable(Of GroupeTva)

#Region " Ctor "

    ''' <summary>
    ''' Constructeur du <see cref="GroupeTva"/> à partir d'un article
    ''' </summary>
    ''' <param name="art">Article</param>
    ''' <exception cref="ArgumentNullException">Si art est Nothing</exception>
    Public Sub New(ByVal art As BaseArticle)
      MyBase.New()
      'vérification
      If art Is Nothing Then
        Throw New ArgumentNullException("art")
      End If
      'récupération des données
      _CdTva = art.TarifArticle.CodeIdSecteurTva
      TotalHT = art.Net.HT
      TotalTva = art.Net.Tva
    End Sub

#Region " Serialisation "

    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    ''' <param name="info">Informations de sérialisation</param>
    ''' <param name="context">Contexte de sérialisation</param>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Méthode permettant de sérialiser l'objet
    ''' </summary>
    ''' <param name="info">Informations de sérialisation</param>
    ''' <param name="context">Contexte de sérialisation</param>
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
      'vérifications
      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If
      ' The base data is written first and read first on the other side; the three fields after it
      ' must keep the same order (sector id, HT, tax) as in InternalDeserializeOwnedData, because
      ' values are read back by position, not by name.
      MyBase.InternalSerializeOwnedData(writer, context)
      writer.WriteOptimized(_CdTva)
      writer.WriteOptimized(TotalHT)
      writer.WriteOptimized(TotalTva)
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
      'vérifications
      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If
      MyBase.InternalDeserializeOwnedData(reader, context)
      With reader
        ' Read in the order written: the sector id as Int32, then the two decimal totals.
        Me._CdTva = .ReadOptimizedInt32
        Me.TotalHT = .ReadOptimizedDecimal
        Me.TotalTva = .ReadOptimizedDecimal
      End With
    End Sub

    Public Function Copy() As GroupeTva Implements ICopyable(Of GroupeTva).Copy
      Return DirectCast(MyBase.CopyCore(), GroupeTva)
    End Function

#End Region

    Public Function CompareTo(ByVal other As GroupeTva) As Integer Implements IComparable(Of GroupeTva).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If
      ' Ordering uses only the sector id, so a group for sector 1 sorts before one for sector 5
      ' whatever their totals; a Nothing argument throws instead of sorting first.
      Return IdSecteurTva.CompareTo(other.IdSecteurTva)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      Dim other As GroupeTva = TryCast(obj, GroupeTva)
      If other Is Nothing Then Return False
      ' Equality ignores the totals: a group for sector 3 with HT 100 equals another for sector 3
      ' with HT 0, and any object that is not a GroupeTva, Nothing included, is unequal.
      Return Me.IdSecteurTva = other.IdSecteurTva
    End Function

    Public Overrides Function GetHashCode() As Integer
      ' Hashing on the same sector id keeps hash-based collections consistent with Equals.
      Return Me.IdSecteurTva.GetHashCode
    End Function

#End Region

#Region " Attributes "

    Private _CdTva As Integer
    ''' <summary>
    ''' Id du secteur de TVA
    ''' </summary>
    Public ReadOnly Property IdSecteurTva() As Integer
      Get
        Return _CdTva
      End Get
    End Property

    ''' <summary>
    ''' Objet <see cref="SecteurTva"/> de TVA asocié
    ''' </summary>
    Public ReadOnly Property SecteurTva() As SecteurTva
      Get
        ' GetSecteurTva is called on every read, so TauxTva and CodeTva both go through this
        ' lookup each time they are used.
        Return Objets.SecteurTva.GetSecteurTva(Me._CdTva)
      End Get
    End Property

    Public ReadOnly Property TauxTva() As Decimal
      Get
        Dim secteur As SecteurTva = Me.SecteurTva
        ' When the lookup gives Nothing the rate falls back to 0 instead of throwing.
        If secteur IsNot Nothing Then
          Return secteur.TauxTva
        Else
          Return 0D
        End If
      End Get
    End Property

    Public ReadOnly Property CodeTva() As String
      Get
        Dim secteur As SecteurTva = Me.SecteurTva
        ' Same fallback as TauxTva: an unknown sector yields an empty code.
        If secteur IsNot Nothing Then
          Return secteur.CodeTva
        Else
          Return String.Empty
        End If
      End Get
    End Property

    Private _TotalHT As Decimal
    ''' <summary>
    ''' Montant HT à facturer
    ''' </summary>
    Public Property TotalHT() As Decimal
      Get
        Return Me._TotalHT
      End Get
      Set(ByVal value As Decimal)
        Me._TotalHT = value
      End Set
    End Property

    Private _TotalTva As Decimal
    ''' <summary>
    ''' Montant de TVA à facturer
    ''' </summary>
    Public Property TotalTva() As Decimal
      Get
        Return Me._TotalTva
      End Get
      Set(ByVal value As Decimal)
        Me._TotalTva = value
      End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Ajout d'un <see cref="BaseArticle">Article</see>
    ''' </summary>
    ''' <param name="art">Article à ajouter</param>
    ''' <returns>Groupe de Tva modifié</returns>
    ''' <remarks>Le type de Tva de l'article doit être identique au groupe</remarks>
    Public Function Add(ByVal art As BaseArticle) As GroupeTva

      ' Add goes through the + operator, so it changes this instance and returns it; an article
      ' that is Nothing or of another sector leaves the totals as they were, with no error.
      Return Me + art

    End Function

#Region " Operators "

    Public Shared Operator =(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      ' If either side is Nothing the result is False, even when both are Nothing; otherwise the
      ' sector ids are compared through Equals.
      Return If(grp1 Is Nothing Or grp2 Is Nothing, False, grp1.Equals(grp2))
    End Operator

    Public Shared Operator <>(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      ' Mirror of =: any Nothing operand gives True.
      Return If(grp1 Is Nothing Or grp2 Is Nothing, True, Not grp1.Equals(grp2))
    End Operator

    Public Shared Operator <=(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      ' The ordering operators throw on a Nothing operand rather than treating it as smallest,
      ' then defer to CompareTo.
      If grp1 Is Nothing Then
        Throw New ArgumentNullException("grp1")
      ElseIf grp2 Is Nothing Then
        Throw New ArgumentNullException("grp2")
      Else
        Return grp1.CompareTo(grp2) <= 0
      End If
    End Operator

    Public Shared Operator <(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      If grp1 Is Nothing Then
        Throw New ArgumentNullException("grp1")
      ElseIf grp2 Is Nothing Then
        Throw New ArgumentNullException("grp2")
      Else
        Return grp1.CompareTo(grp2) < 0
      End If
    End Operator

    Public Shared Operator >(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      If grp1 Is Nothing Then
        Throw New ArgumentNullException("grp1")
      ElseIf grp2 Is Nothing Then
        Throw New ArgumentNullException("grp2")
      Else
        Return grp1.CompareTo(grp2) > 0
      End If
    End Operator

    Public Shared Operator >=(ByVal grp1 As GroupeTva, ByVal grp2 As GroupeTva) As Boolean
      If grp1 Is Nothing Then
        Throw New ArgumentNullException("grp1")
      ElseIf grp2 Is Nothing Then
        Throw New ArgumentNullException("grp2")
      Else
        Return grp1.CompareTo(grp2) >= 0
      End If
    End Operator

    Public Shared Operator +(ByVal grpTva As GroupeTva, ByVal art As BaseArticle) As GroupeTva

      If grpTva Is Nothing Then
        Throw New ArgumentNullException("grpTva")
      End If

      ' An article that is Nothing, or whose TarifArticleCodeIdSecteurTva differs from the group's
      ' sector, is skipped and the group is returned unchanged.
      If art Is Nothing _
      OrElse art.TarifArticleCodeIdSecteurTva <> grpTva.IdSecteurTva _
      Then
        Return grpTva
      Else
        ' Amounts are added into the existing instance, not a new one: with HT 100 and tax 20, an
        ' article with net HT 50 and tax 10 leaves this same object at HT 150 and tax 30, and
        ' every reference to it sees the change.
        grpTva.TotalHT += art.Net.HT
        grpTva.TotalTva += art.Net.Tva
        Return grpTva
      End If

    End Operator

#End Region

#End Region

  End Class

End Namespace
