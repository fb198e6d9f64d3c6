Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Shows the <see cref="UserMessage"/> messages in the message boxes of the Krypton look; with
    ''' the toolkit replacement these are the Windows Forms boxes of <see cref="WinformMessageBox"/>.
    ''' </summary>
    Public Class CBKryptonMessageBox
        Inherits WinformMessageBox

        Public Sub New(ByVal ownedByActiveForm As Boolean)
            MyBase.New(ownedByActiveForm)
        End Sub

    End Class

End Namespace
