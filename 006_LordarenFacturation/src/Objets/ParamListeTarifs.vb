Imports Lordaren.InterServices.Objets

Namespace Objets
    ''' <summary>
    ''' Classe permettant de définir les critères de sélection pour obtenir la liste des tarifs
    ''' </summary>
    Public NotInheritable Class ParamListeTarifs

#Region "Variables locales"
        ''' <summary>
        ''' The organisation is fixed once built and has no setter, while the date can be changed
        ''' afterwards, so one criteria object can be reused for several dates.
        ''' </summary>
        Private _Organisme As Organisme
        Private _Date As Date
#End Region 'Variables locales

#Region "Constructeurs"
        ''' <summary>
        ''' Constructeur avec organisme et date
        ''' </summary>
        ''' <param name="orga">Organisme</param>
        ''' <param name="dt">Date</param>
        Public Sub New(ByVal orga As Organisme, ByVal dt As Date)
            _Organisme = orga
            ' Goes through the property rather than the field. The brackets are needed because
            ' Date is a Visual Basic keyword.
            [Date] = dt
        End Sub
#End Region 'Constructeurs

#Region "Propriétés"
        ''' <summary>
        ''' Obtient l'organisme
        ''' </summary>
        Public ReadOnly Property Organisme() As Organisme
            Get
                Return _Organisme
            End Get
        End Property

        ''' <summary>
        ''' Date
        ''' </summary>
        Public Property [Date]() As Date
            Get
                Return _Date
            End Get
            Set(ByVal value As Date)
                _Date = value
            End Set
        End Property
#End Region 'Propriétés

    End Class
End Namespace
