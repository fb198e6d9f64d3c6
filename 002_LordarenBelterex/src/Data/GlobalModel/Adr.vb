' Holds one IAdr record as a plain data object: a PaysCheptel and Cheptel pair, Civil and Nom
' text, phone and fax numbers, address lines with postal code, commune and department, and a TDFin
' date. Each property reads and writes only its own private field, with no checks or formatting,
' so every value comes back exactly as it was set.
Namespace Lordaren.Belterex.Data.GlobalModel
''' <summary>
''' The Implements clauses tie each property to an IAdr member, so changing a name or type here must
''' be matched in that interface.
''' </summary>
Public Class Adr
    Implements IAdr
    ''' <summary>
    ''' PaysCheptel and Cheptel are separate strings with no link enforced between them; setting one
    ''' never changes the other.
    ''' </summary>
    Private _PaysCheptel As String
    Public Property PaysCheptel() As String Implements IAdr.PaysCheptel
        Get
            Return _PaysCheptel
        End Get
        Set(ByVal value As String)
            _PaysCheptel= value
        End Set
    End Property

    Private _Cheptel As String
    Public Property Cheptel() As String Implements IAdr.Cheptel
        Get
            Return _Cheptel
        End Get
        Set(ByVal value As String)
            _Cheptel= value
        End Set
    End Property

    Private _Civil As String
    Public Property Civil() As String Implements IAdr.Civil
        Get
            Return _Civil
        End Get
        Set(ByVal value As String)
            _Civil= value
        End Set
    End Property

    Private _Nom As String
    Public Property Nom() As String Implements IAdr.Nom
        Get
            Return _Nom
        End Get
        Set(ByVal value As String)
            _Nom= value
        End Set
    End Property

    ''' <summary>
    ''' Tel1, Tel2 and Fax are free text. Nothing here trims them or checks their digits, so any
    ''' formatting comes from the caller.
    ''' </summary>
    Private _Tel1 As String
    Public Property Tel1() As String Implements IAdr.Tel1
        Get
            Return _Tel1
        End Get
        Set(ByVal value As String)
            _Tel1= value
        End Set
    End Property

    Private _Tel2 As String
    Public Property Tel2() As String Implements IAdr.Tel2
        Get
            Return _Tel2
        End Get
        Set(ByVal value As String)
            _Tel2= value
        End Set
    End Property

    Private _Fax As String
    Public Property Fax() As String Implements IAdr.Fax
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax= value
        End Set
    End Property

    Private _Adresse As String
    Public Property Adresse() As String Implements IAdr.Adresse
        Get
            Return _Adresse
        End Get
        Set(ByVal value As String)
            _Adresse= value
        End Set
    End Property

    Private _Adresse2 As String
    Public Property Adresse2() As String Implements IAdr.Adresse2
        Get
            Return _Adresse2
        End Get
        Set(ByVal value As String)
            _Adresse2= value
        End Set
    End Property

    ''' <summary>
    ''' The postal code is kept as a string, so leading zeros survive and no numeric range is
    ''' checked.
    ''' </summary>
    Private _CPostal As String
    Public Property CPostal() As String Implements IAdr.CPostal
        Get
            Return _CPostal
        End Get
        Set(ByVal value As String)
            _CPostal= value
        End Set
    End Property

    Private _Commune As String
    Public Property Commune() As String Implements IAdr.Commune
        Get
            Return _Commune
        End Get
        Set(ByVal value As String)
            _Commune= value
        End Set
    End Property

    ''' <summary>
    ''' TDFin is a Date value type, so an unset end date reads as Date.MinValue, never Nothing.
    ''' Callers cannot tell "not set" from that date by this field alone.
    ''' </summary>
    Private _TDFin As Date
    Public Property TDFin() As Date Implements IAdr.TDFin
        Get
            Return _TDFin
        End Get
        Set(ByVal value As Date)
            _TDFin= value
        End Set
    End Property

    Private _Departement As String
    Public Property Departement() As String Implements IAdr.Departement
        Get
            Return _Departement
        End Get
        Set(ByVal value As String)
            _Departement= value
        End Set
    End Property

End Class
End Namespace
