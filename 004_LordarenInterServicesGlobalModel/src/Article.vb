''' <summary>
''' Holds one line-item record as six private fields behind plain read-write properties, each getter
''' returning its field and each setter storing the value unchanged. NombreElements and TauxRemise
''' are Decimal, so fractional values such as 2.5 or 0.15 are held exactly rather than approximated
''' as binary floating point. No total or discounted amount is computed here, and TauxRemise has no
''' range check, so any Decimal, negatives included, is stored as given. CodeFacture and
''' CodeTarifArticle are bare Int32 values that default to 0 and are not checked against anything.
''' </summary>
Public Class Article
        
    Private _IdArticle As Int32
        
    Private _CodeFacture As Int32
        
    Private _NombreElements As Decimal
        
    Private _CodeTarifArticle As Int32
        
    Private _Observations As String
        
    Private _TauxRemise As Decimal
        
    '*******************************************************************************
    Public Property IdArticle () As Int32
        Get
            Return _IdArticle
        End Get
        Set (ByVal value As Int32)
            _IdArticle = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeFacture () As Int32
        Get
            Return _CodeFacture
        End Get
        Set (ByVal value As Int32)
            _CodeFacture = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property NombreElements () As Decimal
        Get
            Return _NombreElements
        End Get
        Set (ByVal value As Decimal)
            _NombreElements = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeTarifArticle () As Int32
        Get
            Return _CodeTarifArticle
        End Get
        Set (ByVal value As Int32)
            _CodeTarifArticle = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property Observations () As String
        Get
            Return _Observations
        End Get
        Set (ByVal value As String)
            _Observations = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property TauxRemise () As Decimal
        Get
            Return _TauxRemise
        End Get
        Set (ByVal value As Decimal)
            _TauxRemise = value
        End Set
    End Property
        
End Class
