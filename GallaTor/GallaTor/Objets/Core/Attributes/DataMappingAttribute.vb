Namespace GallaTor.Objets.Core.Attributes

    ''' <summary>
    ''' Nomme la colonne de la source de données qui alimente une propriété (vide : propriété
    ''' calculée, sans colonne).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
    Public NotInheritable Class DataMappingAttribute
        Inherits Attribute

        Private ReadOnly _ColumnName As String

        Public Sub New(ByVal columnName As String)
            _ColumnName = columnName
        End Sub

        Public ReadOnly Property ColumnName As String
            Get
                Return _ColumnName
            End Get
        End Property

    End Class

End Namespace
