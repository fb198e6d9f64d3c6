Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Asks the user interface to show the print preview of a document drawn with GDI+.
    ''' </summary>
    Public Class GdiPrintPreviewEventArgs
        Inherits EventArgs

    End Class

End Namespace
