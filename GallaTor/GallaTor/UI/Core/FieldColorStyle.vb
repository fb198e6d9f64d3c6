Namespace GallaTor.UI.Core

    ''' <summary>Colour style of a generated grid column.</summary>
    Public Enum FieldColorStyle As Integer
        ''' <summary>
        ''' None is 0 and each later member takes the next integer in order, so inserting or
        ''' reordering members changes the stored values.
        ''' </summary>
        None = 0
        Primary
        Secondary
        Tertiary
        Quaternary
        Quinary
        Senary
        Different
        SecondValue
        Visitor
        ExportXls
        FieldColumnSeparator
        PriceFooter3
        Style1
        Style2
        Style3
        Style4
        Style6
    End Enum

End Namespace
