Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Asks the user interface for the options of a task (the screen shows its options dialog): the
    ''' documents to print, of those offered, or the cancelling of the task.
    ''' </summary>
    Public Class ChooseOptionsEventArgs
        Inherits EventArgs

        ''' <summary>Whether the user cancelled the task.</summary>
        Public Property Cancel As Boolean

        ''' <summary>Titles of the documents offered; the screen leaves in it those the user chose.</summary>
        Public ReadOnly Property Documents As New List(Of String)

    End Class

End Namespace
