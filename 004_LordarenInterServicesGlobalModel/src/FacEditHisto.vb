''' <summary>
''' Historique des données supposées etre envoyées à des tiers
''' </summary>
Public Class FacEditHisto

#Region "DECLARATIONS PROPRIETES"

    ''' <summary>
    ''' IdEditHisto stays 0 until assigned, since Integer fields default to zero.
    ''' </summary>
    Private _IdEditHisto As Integer
    ''' <summary>
    ''' NumTiers is kept as text, so leading characters such as zeros are preserved exactly as
    ''' given, unlike the Integer codes.
    ''' </summary>
    Private _NumTiers As String
    Private _CodeEdition As Integer
    ''' <summary>
    ''' CodeAnnee is text like DemandeFacturation.Annee, so both can be compared directly without
    ''' conversion.
    ''' </summary>
    Private _CodeAnnee As String
    Private _TypeEdition As Integer
    ''' <summary>
    ''' ExtLinkId and ExtLinkType are set separately. Nothing here keeps the pair consistent or
    ''' rejects one without the other.
    ''' </summary>
    Private _ExtLinkId As Integer
    ''' <summary>
    ''' A Byte limits ExtLinkType to 0 to 255. A wider value converted from loosely typed code
    ''' throws OverflowException.
    ''' </summary>
    Private _ExtLinkType As Byte
    Private _CodeOrganisme As String
    Private _CodePaysTiers As String
    Private _TypeTiers As Integer

#End Region

#Region "PROPRIETES"

    ''' <summary>
    ''' Setters here store values unchecked, so a record can hold any combination of codes.
    ''' </summary>
    Public Property IdEditHisto() As Integer
        Get
            Return _IdEditHisto
        End Get
        Set(ByVal value As Integer)
            _IdEditHisto = value
        End Set
    End Property

    Public Property NumTiers() As String
        Get
            Return _NumTiers
        End Get
        Set(ByVal value As String)
            _NumTiers = value
        End Set
    End Property

    Public Property CodeEdition() As Integer
        Get
            Return _CodeEdition
        End Get
        Set(ByVal value As Integer)
            _CodeEdition = value
        End Set
    End Property

    Public Property CodeAnnee() As String
        Get
            Return _CodeAnnee
        End Get
        Set(ByVal value As String)
            _CodeAnnee = value
        End Set
    End Property

    Public Property TypeEdition() As Integer
        Get
            Return _TypeEdition
        End Get
        Set(ByVal value As Integer)
            _TypeEdition = value
        End Set
    End Property

    Public Property ExtLinkId() As Integer
        Get
            Return _ExtLinkId
        End Get
        Set(ByVal value As Integer)
            _ExtLinkId = value
        End Set
    End Property

    Public Property ExtLinkType() As Byte
        Get
            Return _ExtLinkType
        End Get
        Set(ByVal value As Byte)
            _ExtLinkType = value
        End Set
    End Property

    Public Property CodeOrganisme() As String
        Get
            Return _CodeOrganisme
        End Get
        Set(ByVal value As String)
            _CodeOrganisme = value
        End Set
    End Property

    Public Property CodePaysTiers() As String
        Get
            Return _CodePaysTiers
        End Get
        Set(ByVal value As String)
            _CodePaysTiers = value
        End Set
    End Property

    Public Property TypeTiers() As Integer
        Get
            Return _TypeTiers
        End Get
        Set(ByVal value As Integer)
            _TypeTiers = value
        End Set
    End Property

#End Region

End Class
