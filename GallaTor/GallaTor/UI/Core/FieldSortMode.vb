Namespace GallaTor.UI.Core

    ''' <summary>How a generated grid column sorts.</summary>
    Public Enum FieldSortMode As Integer
        ''' <summary>
        ''' There are only two distinct values: every other name is an alias of Automatic (0) or
        ''' NotSortable (1), so aliases compare equal.
        ''' </summary>
        Automatic = 0
        NotSortable = 1
        None = NotSortable
        NoSort = NotSortable
        NotSorted = NotSortable
        NaturalSort = Automatic
        Sortable = Automatic
    End Enum

End Namespace
