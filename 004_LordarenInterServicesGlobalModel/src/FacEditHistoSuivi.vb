''' <summary>
''' Historique de suivi des données dites editées via FacEditHisto
''' </summary>
Public Class FacEditHistoSuivi

#Region "DECLARATIONS PROPRIETES"

    ''' <summary>
    ''' CodeEditHisto has the same Integer type as FacEditHisto.IdEditHisto, the record the class
    ''' summary names as tracked, so values can be matched without conversion.
    ''' </summary>
    Private _CodeEditHisto As Integer

    ''' <summary>
    ''' A Byte limits Rang to 0 to 255. Converting 256 or more from loosely typed code throws
    ''' OverflowException.
    ''' </summary>
    Private _Rang As Byte

    ''' <summary>
    ''' DateHeureEdition holds both date and time. It reads as Date.MinValue until assigned.
    ''' </summary>
    Private _DateHeureEdition As System.DateTime

    ''' <summary>
    ''' SuiviReponse is independent of CodeReponse and DateReponse. Setting it to False does not
    ''' clear them.
    ''' </summary>
    Private _SuiviReponse As Boolean

    Private _CodeReponse As String

    Private _DateReponse As System.DateTime

#End Region

#Region "PROPRIETES"

    Public Property CodeEditHisto() As Integer
        Get
            Return _CodeEditHisto
        End Get
        Set(ByVal value As Integer)
            _CodeEditHisto = value
        End Set
    End Property

    Public Property Rang() As Byte
        Get
            Return _Rang
        End Get
        Set(ByVal value As Byte)
            _Rang = value
        End Set
    End Property

    Public Property DateHeureEdition() As System.DateTime
        Get
            Return _DateHeureEdition
        End Get
        Set(ByVal value As System.DateTime)
            _DateHeureEdition = value
        End Set
    End Property

    Public Property SuiviReponse() As Boolean
        Get
            Return _SuiviReponse
        End Get
        Set(ByVal value As Boolean)
            _SuiviReponse = value
        End Set
    End Property

    Public Property CodeReponse() As String
        Get
            Return _CodeReponse
        End Get
        Set(ByVal value As String)
            _CodeReponse = value
        End Set
    End Property

    Public Property DateReponse() As System.DateTime
        Get
            Return _DateReponse
        End Get
        Set(ByVal value As System.DateTime)
            _DateReponse = value
        End Set
    End Property

#End Region

End Class
