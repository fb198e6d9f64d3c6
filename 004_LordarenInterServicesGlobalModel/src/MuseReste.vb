''' <summary>
''' Holds one record's values as a plain data object: each private field is read and written through
''' a matching public property, with no validation, conversion or side effect, so a value assigned
''' is returned unchanged. No constructor is declared, so a new instance starts with every Integer
''' and Decimal field at 0, every String field at Nothing and both Date fields at Date.MinValue
''' until callers set them. Nothing in the class links one field to another, so keeping the values
''' consistent with each other falls to the code that fills the object.
''' </summary>
Public Class MuseReste

#Region " Fields "

    ''' <summary>
    ''' Integer fields start at 0, so an identifier that was never assigned cannot be told apart by
    ''' value from one that really is 0.
    ''' </summary>
    Private _IdMuseReste As Integer
    Private _CodeMuseTitre As Integer
    ''' <summary>
    ''' String fields default to Nothing rather than an empty string, so code that calls methods on
    ''' them or compares their length has to allow for Nothing.
    ''' </summary>
    Private _CodeComptabilite As String
    Private _Etablissement As String
    Private _Comptabilite As String
    ''' <summary>
    ''' The fiscal-period and month values are kept as free text, so no date or number format is
    ''' enforced here and any string is accepted as it is.
    ''' </summary>
    Private _Exercice As String
    Private _CodeJournal As String
    Private _NumBrouillard As Integer
    Private _MoisComptable As String
    Private _LibelleEcriture As String
    Private _CompteImpute As String
    Private _LibelleCompte As String
    Private _Lettrage As String
    Private _NatureTiers As String
    Private _CodeTiers As String
    Private _RaisonSociale As String
    ''' <summary>
    ''' Date is a value type, so an unset date reads as Date.MinValue instead of Nothing; a test for
    ''' a missing date has to compare against that value.
    ''' </summary>
    Private _DateEcriture As Date
    ''' <summary>
    ''' Debit and Credit are stored separately and independently, and nothing here forces one of
    ''' them to zero or derives a balance; for example, with Debit 150 and Credit 40, a balance of
    ''' 110 (Debit minus Credit) would have to be computed outside this class.
    ''' </summary>
    Private _Debit As Decimal
    Private _Credit As Decimal
    ''' <summary>
    ''' The level is held as a String, so ordinary comparisons are textual: "10" sorts before "2".
    ''' </summary>
    Private _NiveauRelance As String
    Private _DateDerniereRelance As Date
    Private _CommentaireRelance As String
    Private _Observations As String

#End Region

#Region " Public Property "

    ''' <summary>
    ''' Every property below only reads or writes its own backing field; adding validation or
    ''' conversion to one of them would change what callers get back from a value they assigned.
    ''' </summary>
    Public Property IdMuseReste() As Integer
        Get
            Return _IdMuseReste
        End Get
        Set(ByVal Value As Integer)
            _IdMuseReste = Value
        End Set
    End Property
    Public Property CodeMuseTitre() As Integer
        Get
            Return _CodeMuseTitre
        End Get
        Set(ByVal Value As Integer)
            _CodeMuseTitre = Value
        End Set
    End Property
    Public Property CodeComptabilite() As String
        Get
            Return _CodeComptabilite
        End Get
        Set(ByVal Value As String)
            _CodeComptabilite = Value
        End Set
    End Property
    Public Property Etablissement() As String
        Get
            Return _Etablissement
        End Get
        Set(ByVal Value As String)
            _Etablissement = Value
        End Set
    End Property
    Public Property Comptabilite() As String
        Get
            Return _Comptabilite
        End Get
        Set(ByVal Value As String)
            _Comptabilite = Value
        End Set
    End Property
    Public Property Exercice() As String
        Get
            Return _Exercice
        End Get
        Set(ByVal Value As String)
            _Exercice = Value
        End Set
    End Property
    Public Property CodeJournal() As String
        Get
            Return _CodeJournal
        End Get
        Set(ByVal Value As String)
            _CodeJournal = Value
        End Set
    End Property
    Public Property NumBrouillard() As Integer
        Get
            Return _NumBrouillard
        End Get
        Set(ByVal Value As Integer)
            _NumBrouillard = Value
        End Set
    End Property
    Public Property MoisComptable() As String
        Get
            Return _MoisComptable
        End Get
        Set(ByVal Value As String)
            _MoisComptable = Value
        End Set
    End Property
    Public Property LibelleEcriture() As String
        Get
            Return _LibelleEcriture
        End Get
        Set(ByVal Value As String)
            _LibelleEcriture = Value
        End Set
    End Property
    Public Property CompteImpute() As String
        Get
            Return _CompteImpute
        End Get
        Set(ByVal Value As String)
            _CompteImpute = Value
        End Set
    End Property
    Public Property LibelleCompte() As String
        Get
            Return _LibelleCompte
        End Get
        Set(ByVal Value As String)
            _LibelleCompte = Value
        End Set
    End Property
    Public Property Lettrage() As String
        Get
            Return _Lettrage
        End Get
        Set(ByVal Value As String)
            _Lettrage = Value
        End Set
    End Property
    Public Property NatureTiers() As String
        Get
            Return _NatureTiers
        End Get
        Set(ByVal Value As String)
            _NatureTiers = Value
        End Set
    End Property
    Public Property CodeTiers() As String
        Get
            Return _CodeTiers
        End Get
        Set(ByVal Value As String)
            _CodeTiers = Value
        End Set
    End Property
    Public Property RaisonSociale() As String
        Get
            Return _RaisonSociale
        End Get
        Set(ByVal Value As String)
            _RaisonSociale = Value
        End Set
    End Property
    Public Property DateEcriture() As Date
        Get
            Return _DateEcriture
        End Get
        Set(ByVal Value As Date)
            _DateEcriture = Value
        End Set
    End Property
    ''' <summary>
    ''' The Decimal setters accept negative values and zero without any check.
    ''' </summary>
    Public Property Debit() As Decimal
        Get
            Return _Debit
        End Get
        Set(ByVal Value As Decimal)
            _Debit = Value
        End Set
    End Property
    Public Property Credit() As Decimal
        Get
            Return _Credit
        End Get
        Set(ByVal Value As Decimal)
            _Credit = Value
        End Set
    End Property
    Public Property NiveauRelance() As String
        Get
            Return _NiveauRelance
        End Get
        Set(ByVal Value As String)
            _NiveauRelance = Value
        End Set
    End Property
    ''' <summary>
    ''' Like DateEcriture, this date reads as Date.MinValue until it is set.
    ''' </summary>
    Public Property DateDerniereRelance() As Date
        Get
            Return _DateDerniereRelance
        End Get
        Set(ByVal Value As Date)
            _DateDerniereRelance = Value
        End Set
    End Property
    Public Property CommentaireRelance() As String
        Get
            Return _CommentaireRelance
        End Get
        Set(ByVal Value As String)
            _CommentaireRelance = Value
        End Set
    End Property
    Public Property Observations() As String
        Get
            Return _Observations
        End Get
        Set(ByVal Value As String)
            _Observations = Value
        End Set
    End Property

#End Region


End Class
