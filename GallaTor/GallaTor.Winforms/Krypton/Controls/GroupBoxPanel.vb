Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>A Krypton group box (caption and client panel) with a background style.</summary>
    Public Class GroupBoxPanel
        Inherits ComponentFactory.Krypton.Toolkit.KryptonGroupBox

        Private _BackStyleType As BackStyleType = BackStyleType.[Default]

        ''' <summary>
        ''' The Default style is left out of the designer's serialized code.
        ''' </summary>
        <DefaultValue(BackStyleType.[Default])>
        Public Property BackStyleType As BackStyleType
            Get
                Return _BackStyleType
            End Get
            Set(value As BackStyleType)
                _BackStyleType = value
                ' The colour comes from the style and the current Parent and is computed only when
                ' the style is set; copying it to Panel makes the client area match the frame.
                BackColor = BackStyleHelper.BackColorOf(value, Parent)
                Panel.BackColor = BackColor
            End Set
        End Property

    End Class

End Namespace
