Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Indique aux grilles comment trier la colonne d'une propriété ; <see cref="SortPropertyName"/>
    ''' nomme, le cas échéant, la propriété dont la valeur sert au tri.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
    Public NotInheritable Class SortTypeAttribute
        Inherits Attribute

        Private ReadOnly _SortType As SortType
        Private ReadOnly _SortPropertyName As String

        Public Sub New(ByVal sortType As SortType)
            Me.New(sortType, Nothing)
        End Sub

        Public Sub New(ByVal sortType As SortType, ByVal sortPropertyName As String)
            _SortType = sortType
            _SortPropertyName = sortPropertyName
        End Sub

        Public ReadOnly Property SortType As SortType
            Get
                Return _SortType
            End Get
        End Property

        Public ReadOnly Property SortPropertyName As String
            Get
                Return _SortPropertyName
            End Get
        End Property

    End Class

End Namespace
