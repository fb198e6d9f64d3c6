Namespace GallaTor.Winforms.Core

    ''' <summary>Base of the application's plain (non-Krypton) user controls.</summary>
    Public Class BaseUserControl
        Inherits UserControl

    End Class

End Namespace
