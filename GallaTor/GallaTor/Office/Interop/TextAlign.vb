Namespace GallaTor.Office.Interop

    ''' <summary>Alignment of a paragraph written by <see cref="WordDocument.WriteParagraph"/>.</summary>
    Public Enum TextAlign As Integer
        Left = 0
        Center = 1
        Right = 2
        Justify = 3
    End Enum

End Namespace
