''' <summary>
''' Holds one record as plain read/write properties, each backed by a private field named like it
''' with a leading underscore. No setter checks or changes its value, and no property is computed
''' from another. Callers must therefore keep related values consistent themselves, for example
''' NombreTitresRenseignes against TitresCompletes. A field never assigned keeps its type default:
''' Nothing for String, 0 for numbers, Date.MinValue for Date, the null character for Char and False
''' for Boolean.
''' </summary>
Public Class DemandeFacturation
#Region "DECLARATIONS PROPRIETES"

    Private _IdDemFact As Integer
    Private _CodeOrganisme As String
    ''' <summary>
    ''' Annee is stored as text rather than a number, so no numeric check or range applies and
    ''' comparisons between values are textual.
    ''' </summary>
    Private _Annee As String
    ''' <summary>
    ''' A Short limits NumDemande to -32768 to 32767. Converting a larger Integer into it from
    ''' loosely typed code throws OverflowException.
    ''' </summary>
    Private _NumDemande As Short
    ''' <summary>
    ''' Date is a value type and can never be Nothing, so an unset date here and in the other Date
    ''' fields reads as Date.MinValue rather than as a missing value.
    ''' </summary>
    Private _DateCreation As Date
    Private _DateCompta As Date
    ''' <summary>
    ''' A Char holds exactly one character. Converting a longer String into it from loosely typed
    ''' code keeps only the first character.
    ''' </summary>
    Private _TypeFacture As Char
    Private _DateEcheance As Date
    Private _DateReglement As Date
    Private _LibelleObjet As String
    Private _Observations As String
    Private _DateTransCompta As Date
    Private _ModeTransCompta As Char
    Private _UserTransCompta As String
    Private _ModeRegroupementFact As String
    ''' <summary>
    ''' The two counts are plain Integers with no lower bound here, so a negative value is stored as
    ''' given.
    ''' </summary>
    Private _NombreFactures As Integer
    Private _NombreTitresRenseignes As Integer
    ''' <summary>
    ''' TitresCompletes is set independently. Changing NombreTitresRenseignes or NombreFactures does
    ''' not update it.
    ''' </summary>
    Private _TitresCompletes As Boolean

#End Region

#Region "PROPRIETES"

    ''' <summary>
    ''' Like every setter in this class, it stores the value without validation, so ordering of
    ''' assignments does not matter.
    ''' </summary>
    Public Property IdDemFact() As Integer
        Get
            Return _IdDemFact
        End Get
        Set(ByVal value As Integer)
            _IdDemFact = value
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

    Public Property Annee() As String
        Get
            Return _Annee
        End Get
        Set(ByVal value As String)
            _Annee = value
        End Set
    End Property

    Public Property NumDemande() As Short
        Get
            Return _NumDemande
        End Get
        Set(ByVal value As Short)
            _NumDemande = value
        End Set
    End Property

    Public Property DateCreation() As Date
        Get
            Return _DateCreation
        End Get
        Set(ByVal value As Date)
            _DateCreation = value
        End Set
    End Property

    Public Property DateCompta() As Date
        Get
            Return _DateCompta
        End Get
        Set(ByVal value As Date)
            _DateCompta = value
        End Set
    End Property

    Public Property TypeFacture() As Char
        Get
            Return _TypeFacture
        End Get
        Set(ByVal value As Char)
            _TypeFacture = value
        End Set
    End Property

    Public Property DateEcheance() As Date
        Get
            Return _DateEcheance
        End Get
        Set(ByVal value As Date)
            _DateEcheance = value
        End Set
    End Property

    Public Property DateReglement() As Date
        Get
            Return _DateReglement
        End Get
        Set(ByVal value As Date)
            _DateReglement = value
        End Set
    End Property

    Public Property LibelleObjet() As String
        Get
            Return _LibelleObjet
        End Get
        Set(ByVal value As String)
            _LibelleObjet = value
        End Set
    End Property

    Public Property Observations() As String
        Get
            Return _Observations
        End Get
        Set(ByVal value As String)
            _Observations = value
        End Set
    End Property

    Public Property DateTransCompta() As Date
        Get
            Return _DateTransCompta
        End Get
        Set(ByVal value As Date)
            _DateTransCompta = value
        End Set
    End Property

    Public Property ModeTransCompta() As Char
        Get
            Return _ModeTransCompta
        End Get
        Set(ByVal value As Char)
            _ModeTransCompta = value
        End Set
    End Property

    Public Property UserTransCompta() As String
        Get
            Return _UserTransCompta
        End Get
        Set(ByVal value As String)
            _UserTransCompta = value
        End Set
    End Property

    Public Property ModeRegroupementFact() As String
        Get
            Return _ModeRegroupementFact
        End Get
        Set(ByVal value As String)
            _ModeRegroupementFact = value
        End Set
    End Property

    Public Property NombreFactures() As Integer
        Get
            Return _NombreFactures
        End Get
        Set(ByVal value As Integer)
            _NombreFactures = value
        End Set
    End Property

    Public Property NombreTitresRenseignes() As Integer
        Get
            Return _NombreTitresRenseignes
        End Get
        Set(ByVal value As Integer)
            _NombreTitresRenseignes = value
        End Set
    End Property

    Public Property TitresCompletes() As Boolean
        Get
            Return _TitresCompletes
        End Get
        Set(ByVal value As Boolean)
            _TitresCompletes = value
        End Set
    End Property

#End Region

End Class
