' Holds one record of bank-account, party and date data as a mutable object with no behaviour. It
' has seventeen private fields, each exposed through a public read-write property whose getter
' returns the field and whose setter stores the given value unchanged. Nothing is computed,
' validated or shared between properties, so callers can fill them in any order and read back
' exactly what they wrote. Unset members keep their .NET defaults: Nothing for strings, 0 for the
' two Int32 members and DateTime.MinValue for the two dates. The class stands alone and does not
' derive from BasePoco.
#Region "Imports"

Imports System

#End Region
Public Class AdhesionPrelAutoGM
        
    ''' <summary>
    ''' Stays 0 until assigned, so a freshly created instance cannot be told apart from one whose
    ''' identifier really is 0.
    ''' </summary>
    Private _IdAdhesion As Int32
        
    Private _NumTiers As String
        
    Private _CodeOrganisme As String
        
    Private _CodeCatPrest As String
        
    ''' <summary>
    ''' Both date fields start at DateTime.MinValue, so a reader gets that value, not Nothing, when
    ''' no date was assigned.
    ''' </summary>
    Private _DateDebutAutorisation As DateTime
        
    ''' <summary>
    ''' Nothing ties this field to the start date, so an end earlier than the start is stored as
    ''' given.
    ''' </summary>
    Private _DateFinAutorisation As DateTime
        
    ''' <summary>
    ''' The four fields from _CodeBanque to _CleRib are held as strings, so leading zeros survive
    ''' exactly as supplied; no length, digit or consistency check is made between them.
    ''' </summary>
    Private _CodeBanque As String
        
    Private _CodeGuichet As String
        
    Private _NumCompte As String
        
    Private _CleRib As String
        
    Private _NomBanque As String
        
    Private _Observations As String
        
    Private _CodePaysTiers As String
        
    ''' <summary>
    ''' Any Int32 is accepted, negative values included; the allowed values are not defined anywhere
    ''' in this class.
    ''' </summary>
    Private _TypeTiers As Int32
        
    Private _NumDetenteur As String
        
    ''' <summary>
    ''' _Iban and _Bic are free text with no format, length or checksum check on assignment, and
    ''' they are independent of the four account fields above, so both sets may be filled, left
    ''' empty or disagree.
    ''' </summary>
    Private _Iban As String
        
    Private _Bic As String
        
    '*******************************************************************************
    Public Property IdAdhesion () As Int32
        Get
            Return _IdAdhesion
        End Get
        Set (ByVal value As Int32)
            ' Like every setter in this class, assigns the value directly with no validation,
            ' trimming or change notification.
            _IdAdhesion = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property NumTiers () As String
        Get
            Return _NumTiers
        End Get
        Set (ByVal value As String)
            _NumTiers = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeOrganisme () As String
        Get
            Return _CodeOrganisme
        End Get
        Set (ByVal value As String)
            _CodeOrganisme = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeCatPrest () As String
        Get
            Return _CodeCatPrest
        End Get
        Set (ByVal value As String)
            _CodeCatPrest = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property DateDebutAutorisation () As DateTime
        Get
            Return _DateDebutAutorisation
        End Get
        Set (ByVal value As DateTime)
            _DateDebutAutorisation = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property DateFinAutorisation () As DateTime
        Get
            Return _DateFinAutorisation
        End Get
        Set (ByVal value As DateTime)
            _DateFinAutorisation = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBanque () As String
        Get
            Return _CodeBanque
        End Get
        Set (ByVal value As String)
            _CodeBanque = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeGuichet () As String
        Get
            Return _CodeGuichet
        End Get
        Set (ByVal value As String)
            _CodeGuichet = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property NumCompte () As String
        Get
            Return _NumCompte
        End Get
        Set (ByVal value As String)
            _NumCompte = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CleRib () As String
        Get
            Return _CleRib
        End Get
        Set (ByVal value As String)
            _CleRib = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property NomBanque () As String
        Get
            Return _NomBanque
        End Get
        Set (ByVal value As String)
            _NomBanque = value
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
    Public Property CodePaysTiers () As String
        Get
            Return _CodePaysTiers
        End Get
        Set (ByVal value As String)
            _CodePaysTiers = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property TypeTiers () As Int32
        Get
            Return _TypeTiers
        End Get
        Set (ByVal value As Int32)
            _TypeTiers = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property NumDetenteur () As String
        Get
            Return _NumDetenteur
        End Get
        Set (ByVal value As String)
            _NumDetenteur = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property Iban () As String
        Get
            Return _Iban
        End Get
        Set (ByVal value As String)
            _Iban = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property Bic () As String
        Get
            Return _Bic
        End Get
        Set (ByVal value As String)
            _Bic = value
        End Set
    End Property
        
End Class
