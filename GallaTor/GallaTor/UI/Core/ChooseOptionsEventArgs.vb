Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Asks the user interface for the options of a task (the screen shows its options dialog).
    ''' </summary>
    Public Class ChooseOptionsEventArgs
        Inherits EventArgs

        ''' <summary>Whether the user cancelled the task.</summary>
        Public Property Cancel As Boolean

    End Class

End Namespace
