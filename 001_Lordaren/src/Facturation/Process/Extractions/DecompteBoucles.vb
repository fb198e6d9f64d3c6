' Holds six independent tag counts, one for each kind named by its property: N98; N10 in Hdx and
' Fdx; R2 in Conv, Hdx and Fdx. Each property reads and writes its own backing field directly,
' with no validation, so any Int32 value, including a negative one, is kept as given. No member
' combines the counts, so any total or sum is left to callers.
Namespace Facturation.Process.Extractions

    Public Class DecompteBoucles

#Region " Declarations "

        ''' <summary>
        ''' Backing fields for the six properties. Only the matching property reads or writes each
        ''' one.
        ''' </summary>
        Private _NombreN98 As Int32
        Private _NombreN10Hdx As Int32
        Private _NombreN10Fdx As Int32
        Private _NombreR2Conv As Int32
        Private _NombreR2Hdx As Int32
        Private _NombreR2Fdx As Int32

#End Region

#Region " Constructeur(s) "

        ''' <summary>
        ''' All six counters are set through their properties, so a new instance reports zero for
        ''' each count until a caller fills it.
        ''' </summary>
        Public Sub New()
            NombreN98 = 0
            NombreN10Hdx = 0
            NombreN10Fdx = 0
            NombreR2Conv = 0
            NombreR2Hdx = 0
            NombreR2Fdx = 0
        End Sub

#End Region

#Region " Propriétés "

        Public Property NombreN98() As Int32
            Get
                Return _NombreN98
            End Get
            Set(ByVal value As Int32)
                _NombreN98 = value
            End Set
        End Property

        Public Property NombreN10Hdx() As Int32
            Get
                Return _NombreN10Hdx
            End Get
            Set(ByVal value As Int32)
                _NombreN10Hdx = value
            End Set
        End Property

        Public Property NombreN10Fdx() As Int32
            Get
                Return _NombreN10Fdx
            End Get
            Set(ByVal value As Int32)
                _NombreN10Fdx = value
            End Set
        End Property

        Public Property NombreR2Conv() As Int32
            Get
                Return _NombreR2Conv
            End Get
            Set(ByVal value As Int32)
                _NombreR2Conv = value
            End Set
        End Property

        Public Property NombreR2Hdx() As Int32
            Get
                Return _NombreR2Hdx
            End Get
            Set(ByVal value As Int32)
                _NombreR2Hdx = value
            End Set
        End Property

        Public Property NombreR2Fdx() As Int32
            Get
                Return _NombreR2Fdx
            End Get
            Set(ByVal value As Int32)
                _NombreR2Fdx = value
            End Set
        End Property

#End Region

    End Class

End Namespace
