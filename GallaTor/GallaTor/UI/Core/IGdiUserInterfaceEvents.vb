Namespace GallaTor.UI.Core

    ''' <summary>
    ''' What a task drawing with GDI+ asks of the screen that runs it: showing a print preview.
    ''' </summary>
    Public Interface IGdiUserInterfaceEvents

        Event UIGdiPrintPreviewUI As EventHandler(Of GdiPrintPreviewEventArgs)

    End Interface

End Namespace
