' Holds the values of one IAboInternet record as a plain data object made of strings, two dates
' and one integer. Every property reads and writes its own private field, with no validation,
' conversion or change notification, so whatever a caller sets is exactly what is read back.
' Nothing here loads or saves the record; it only carries values between the code that fills it
' and the code that reads it.
Namespace Lordaren.Belterex.Data.GlobalModel
''' <summary>
''' Each property is bound to its interface member by an Implements clause, so renaming or retyping
''' one here requires the same change in IAboInternet.
''' </summary>
Public Class AboInternet
    Implements IAboInternet
    ''' <summary>
    ''' String fields start as Nothing until set, and the setters store whatever is given, Nothing
    ''' included, without trimming.
    ''' </summary>
    Private _Cheptel As String
    Public Property Cheptel() As String Implements IAboInternet.Cheptel
        Get
            Return _Cheptel
        End Get
        Set(ByVal value As String)
            _Cheptel= value
        End Set
    End Property

    Private _Civil As String
    Public Property Civil() As String Implements IAboInternet.Civil
        Get
            Return _Civil
        End Get
        Set(ByVal value As String)
            _Civil= value
        End Set
    End Property

    Private _Adresse As String
    Public Property Adresse() As String Implements IAboInternet.Adresse
        Get
            Return _Adresse
        End Get
        Set(ByVal value As String)
            _Adresse= value
        End Set
    End Property

    Private _Adresse2 As String
    Public Property Adresse2() As String Implements IAboInternet.Adresse2
        Get
            Return _Adresse2
        End Get
        Set(ByVal value As String)
            _Adresse2= value
        End Set
    End Property

    Private _CPostal As String
    Public Property CPostal() As String Implements IAboInternet.CPostal
        Get
            Return _CPostal
        End Get
        Set(ByVal value As String)
            _CPostal= value
        End Set
    End Property

    Private _Commune As String
    Public Property Commune() As String Implements IAboInternet.Commune
        Get
            Return _Commune
        End Get
        Set(ByVal value As String)
            _Commune= value
        End Set
    End Property

    Private _Service As String
    Public Property Service() As String Implements IAboInternet.Service
        Get
            Return _Service
        End Get
        Set(ByVal value As String)
            _Service= value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type, so on a new object this field holds Date.MinValue rather than Nothing.
    ''' Reading an unset start date returns that value, not an error.
    ''' </summary>
    Private _TDatDebAbo As Date
    Public Property TDatDebAbo() As Date Implements IAboInternet.TDatDebAbo
        Get
            Return _TDatDebAbo
        End Get
        Set(ByVal value As Date)
            _TDatDebAbo= value
        End Set
    End Property

    ''' <summary>
    ''' The end date is not compared with the start date, so an end earlier than the start is
    ''' accepted as set.
    ''' </summary>
    Private _TDatFinAbo As Date
    Public Property TDatFinAbo() As Date Implements IAboInternet.TDatFinAbo
        Get
            Return _TDatFinAbo
        End Get
        Set(ByVal value As Date)
            _TDatFinAbo= value
        End Set
    End Property

    Private _Departement As String
    Public Property Departement() As String Implements IAboInternet.Departement
        Get
            Return _Departement
        End Get
        Set(ByVal value As String)
            _Departement= value
        End Set
    End Property

    Private _Pack As String
    Public Property Pack() As String Implements IAboInternet.Pack
        Get
            Return _Pack
        End Get
        Set(ByVal value As String)
            _Pack= value
        End Set
    End Property

    Private _CodeService As String
    Public Property CodeService() As String Implements IAboInternet.CodeService
        Get
            Return _CodeService
        End Get
        Set(ByVal value As String)
            _CodeService= value
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer rather than a Boolean, so the setter accepts any integer, not only 0 and
    ''' 1, and a new object reads 0 until set.
    ''' </summary>
    Private _EstActif As Integer
    Public Property EstActif() As Integer Implements IAboInternet.EstActif
        Get
            Return _EstActif
        End Get
        Set(ByVal value As Integer)
            _EstActif= value
        End Set
    End Property

    Private _CodePack As String
    Public Property CodePack() As String Implements IAboInternet.CodePack
        Get
            Return _CodePack
        End Get
        Set(ByVal value As String)
            _CodePack= value
        End Set
    End Property

End Class
End Namespace
