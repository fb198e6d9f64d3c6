Namespace GallaTor.UI.Core

    ''' <summary>
    ''' The answer of a printer dialog: the printer chosen, the printer used before, or the
    ''' cancelling of the printing.
    ''' </summary>
    Public Interface IUserChoosePrinter

        ReadOnly Property CancelPrint() As Boolean
        ReadOnly Property NewPrinter() As String
        ReadOnly Property OldPrinter() As String

    End Interface

End Namespace
