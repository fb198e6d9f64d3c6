' Holds one ordered series of N10 tags as a plain mutable record (first and last identifier,
' electronic type, order date and count), with no validation and no link between its values.
Namespace Belterex

    ''' <summary>
    ''' Série de boucles N10 commandée
    ''' </summary>
    Public Class SerieN10

#Region " Champs "

        ''' <summary>
        ''' Start and end of the series are stored independently; nothing checks that Debut comes
        ''' before Fin or that Nombre matches the span between them.
        ''' </summary>
        Private _Debut As IdentifiantBovin
        Private _Fin As IdentifiantBovin
        Private _TypeElectronique As String
        Private _DateCommande As Date
        Private _Nombre As Integer

#End Region

#Region " Propriétés "

        Public Property Debut() As IdentifiantBovin
            Get
                Return _Debut
            End Get
            Set(ByVal value As IdentifiantBovin)
                _Debut = value
            End Set
        End Property

        Public Property Fin() As IdentifiantBovin
            Get
                Return _Fin
            End Get
            Set(ByVal value As IdentifiantBovin)
                _Fin = value
            End Set
        End Property

        Public Property TypeElectronique() As String
            Get
                Return _TypeElectronique
            End Get
            Set(ByVal value As String)
                _TypeElectronique = value
            End Set
        End Property

        Public Property DateCommande() As Date
            Get
                Return _DateCommande
            End Get
            Set(ByVal value As Date)
                _DateCommande = value
            End Set
        End Property

        ''' <summary>
        ''' Any integer is accepted here, including zero or a negative count.
        ''' </summary>
        Public Property Nombre() As Integer
            Get
                Return _Nombre
            End Get
            Set(ByVal value As Integer)
                _Nombre = value
            End Set
        End Property

#End Region

    End Class

End Namespace
