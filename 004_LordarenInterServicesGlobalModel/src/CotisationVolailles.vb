''' <summary>
''' classe : CotisationVolailles
''' </summary>
Public Class CotisationVolailles

  ''' <summary>
  ''' IdComplCotisVolaille reads as 0 until set, and every setter stores its value without any
  ''' check.
  ''' </summary>
  Private _IdComplCotisVolaille As Integer

  ''' <summary>
  ''' CocdeComplCotisation is only an Integer, and nothing here ties it to an existing Cotisation.
  ''' </summary>
  Private _CocdeComplCotisation As Integer

  Private _TypeVolaille As String

  ''' <summary>
  ''' Nothing keeps DateDebPeriode on or before DateFinPeriode, and both start at Date.MinValue.
  ''' </summary>
  Private _DateDebPeriode As Date

  Private _DateFinPeriode As Date

  ''' <summary>
  ''' Quantite is a Decimal, so fractional and negative quantities are stored unchanged.
  ''' </summary>
  Private _Quantite As Decimal

  Private _CodeCategorieAtmVolaille As Integer

#Region " Propriétés "

  ''' <summary>
  ''' Propriété : IdComplCotisVolaille (Int32)
  ''' </summary>
  Public Property IdComplCotisVolaille() As Integer
    Get
      Return _IdComplCotisVolaille
    End Get
    Set(ByVal value As Integer)
      _IdComplCotisVolaille = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CocdeComplCotisation (Int32)
  ''' </summary>
  Public Property CocdeComplCotisation() As Integer
    Get
      Return _CocdeComplCotisation
    End Get
    Set(ByVal value As Integer)
      _CocdeComplCotisation = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : TypeVolaille (String)
  ''' </summary>
  Public Property TypeVolaille() As String
    Get
      Return _TypeVolaille
    End Get
    Set(ByVal value As String)
      _TypeVolaille = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : DateDebPeriode (Date)
  ''' </summary>
  Public Property DateDebPeriode() As Date
    Get
      Return _DateDebPeriode
    End Get
    Set(ByVal value As Date)
      _DateDebPeriode = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : DateFinPeriode (Date)
  ''' </summary>
  Public Property DateFinPeriode() As Date
    Get
      Return _DateFinPeriode
    End Get
    Set(ByVal value As Date)
      _DateFinPeriode = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : Quantite (Decimal)
  ''' </summary>
  Public Property Quantite() As Decimal
    Get
      Return _Quantite
    End Get
    Set(ByVal value As Decimal)
      _Quantite = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodeCategorieAtmVolaille (Int32)
  ''' </summary>
  Public Property CodeCategorieAtmVolaille() As Integer
    Get
      Return _CodeCategorieAtmVolaille
    End Get
    Set(ByVal value As Integer)
      _CodeCategorieAtmVolaille = value
    End Set
  End Property

#End Region

#Region " Constructeurs "

  ''' <summary>
  ''' Constructeur par defaut de l'objet CotisationVolailles
  ''' </summary>
  Public Sub New()

  End Sub

#End Region

End Class
