''' <summary>
''' Holds one detail record as three private fields behind plain read-write properties that store
''' and return values unchanged. The two identifiers are Int32 and default to 0, while CodeAnnee is
''' a String, so any text, Nothing included, is accepted and no year range or format is enforced.
''' The class has no behaviour and does not derive from BasePoco.
''' </summary>
Public Class BordereauAtmDetail
        
    Private _IdBordereauAtmDetail As Int32
        
    Private _CodeBordereauAtm As Int32
        
    Private _CodeAnnee As String
        
    '*******************************************************************************
    Public Property IdBordereauAtmDetail () As Int32
        Get
            Return _IdBordereauAtmDetail
        End Get
        Set (ByVal value As Int32)
            _IdBordereauAtmDetail = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBordereauAtm () As Int32
        Get
            Return _CodeBordereauAtm
        End Get
        Set (ByVal value As Int32)
            _CodeBordereauAtm = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeAnnee () As String
        Get
            Return _CodeAnnee
        End Get
        Set (ByVal value As String)
            _CodeAnnee = value
        End Set
    End Property
        
End Class
