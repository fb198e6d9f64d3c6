''' <summary>
''' Holds one entry of three text fields and an Integer order, all as unvalidated read/write
''' properties.
''' </summary>
Public Class FacRefDivers
#Region "DECLARATIONS PROPRIETES"
    Private _CodeRef As String
    Private _ValRef As String
    Private _LibRef As String
    Private _Ordre As Integer

#End Region

#Region "PROPRIETES"

    Public Property CodeRef() As String
        Get
            Return _CodeRef
        End Get
        Set(ByVal value As String)
            _CodeRef = value
        End Set
    End Property

    Public Property ValRef() As String
        Get
            Return _ValRef
        End Get
        Set(ByVal value As String)
            _ValRef = value
        End Set
    End Property

    Public Property LibRef() As String
        Get
            Return _LibRef
        End Get
        Set(ByVal value As String)
            _LibRef = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class sorts by Ordre, and duplicate or negative values are accepted, so
    ''' callers decide ordering themselves.
    ''' </summary>
    Public Property Ordre() As Integer
        Get
            Return _Ordre
        End Get
        Set(ByVal value As Integer)
            _Ordre = value
        End Set
    End Property

#End Region

End Class
