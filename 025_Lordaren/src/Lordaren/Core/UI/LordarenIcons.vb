' Adds application icon codes on top of the BasicIcons set. Each code is a shared private field,
' and a shared read-only property with the matching name returns it. Callers read these properties
' to get an integer code and never see the fields themselves.
Namespace Lordaren.Core.UI
    Public Class LordarenIcons
        Inherits GallaTor.UI.Core.BasicIcons

#Region " Définition des codes des icones "

        ''' <summary>
        ''' Eleven consecutive codes from 100 to 110, one per icon name. A new icon would take the
        ''' next number, 111, and would need both a field and a property.
        ''' </summary>
        Private Shared _Bovins As Integer = 100
        Private Shared _Ovins As Integer = 101
        Private Shared _Caprins As Integer = 102
        Private Shared _Porcins As Integer = 103
        Private Shared _Volailles As Integer = 104
        Private Shared _FlagRouge As Integer = 105
        Private Shared _Enveloppe As Integer = 106
        Private Shared _Etoile As Integer = 107
        Private Shared _Telephone As Integer = 108
        Private Shared _LogoCA As Integer = 109
        Private Shared _Ignorer As Integer = 110

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Every property below follows this pattern: it returns its field and has no setter, so
        ''' callers cannot change the codes.
        ''' </summary>
        Public Shared ReadOnly Property Bovins() As Integer
            Get
                Return _Bovins
            End Get
        End Property

        Public Shared ReadOnly Property Ovins() As Integer
            Get
                Return _Ovins
            End Get
        End Property

        Public Shared ReadOnly Property Caprins() As Integer
            Get
                Return _Caprins
            End Get
        End Property

        Public Shared ReadOnly Property Porcins() As Integer
            Get
                Return _Porcins
            End Get
        End Property

        Public Shared ReadOnly Property Volailles() As Integer
            Get
                Return _Volailles
            End Get
        End Property

        Public Shared ReadOnly Property FlagRouge() As Integer
            Get
                Return _FlagRouge
            End Get
        End Property

        Public Shared ReadOnly Property Enveloppe() As Integer
            Get
                Return _Enveloppe
            End Get
        End Property

        Public Shared ReadOnly Property Etoile() As Integer
            Get
                Return _Etoile
            End Get
        End Property

        Public Shared ReadOnly Property Telephone() As Integer
            Get
                Return _Telephone
            End Get
        End Property

        Public Shared ReadOnly Property LogoCA() As Integer
            Get
                Return _LogoCA
            End Get
        End Property

        Public Shared ReadOnly Property Ignorer() As Integer
            Get
                Return _Ignorer
            End Get
        End Property

#End Region

    End Class
End Namespace
