Namespace GallaTor.UI.Core

    ''' <summary>Describes one column that a grid generates from a list of objects.</summary>
    Public Class DataFieldInfo

        Public Sub New(ByVal headerText As String, ByVal width As Integer, ByVal dataPropertyName As String, ByVal frozen As Boolean, ByVal [readOnly] As Boolean,
                       ByVal sortMode As FieldSortMode, ByVal colorStyle As FieldColorStyle, ByVal visualType As FieldVisualType, ByVal listItems As IEnumerable)
            Me.HeaderText = headerText
            Me.Width = width
            Me.DataPropertyName = dataPropertyName
            Me.Frozen = frozen
            Me.ReadOnly = [readOnly]
            Me.SortMode = sortMode
            Me.ColorStyle = colorStyle
            Me.VisualType = visualType
            Me.ListItems = listItems
        End Sub

        Public ReadOnly Property HeaderText As String
        ''' <summary>Width in pixels; -1 sizes the column to its content.</summary>
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property DataPropertyName As String
        Public ReadOnly Property Frozen As Boolean
        Public ReadOnly Property [ReadOnly] As Boolean
        Public ReadOnly Property SortMode As FieldSortMode
        Public ReadOnly Property ColorStyle As FieldColorStyle
        Public ReadOnly Property VisualType As FieldVisualType
        ''' <summary>Items of a drop-down column (a combo item collection), or Nothing.</summary>
        Public ReadOnly Property ListItems As IEnumerable

    End Class

End Namespace
