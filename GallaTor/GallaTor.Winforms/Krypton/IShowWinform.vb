Imports GallaTor.Winforms.Core

Namespace GallaTor.Winforms.Krypton

    ''' <summary>A form that can be shown at an <see cref="InitialFormPosition"/>.</summary>
    Public Interface IShowWinform

        Sub Show(ByVal position As InitialFormPosition)
        Function ShowDialog(ByVal position As InitialFormPosition, ByVal owner As IWin32Window) As DialogResult

    End Interface

End Namespace
