Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Background style of a labelled control or user control (the names the forms give it).</summary>
    Public Enum BackStyleType As Integer
        ''' <summary>
        ''' Each member has its own explicit value, from 0 to 40. Changing one changes what an
        ''' already stored integer maps to. Default (0) is what an unset BackStyleType holds.
        ''' </summary>
        [Default] = 0
        [None] = 1
        [Inherit] = 2
        ''' <summary>
        ''' Transparent, Inherit, OpaqueInherit, ClearBackColor, NoBackground, Parent, LabelInherit
        ''' and TransparentFacturation all give Color.Transparent in BackStyleHelper.BackColorOf.
        ''' </summary>
        [Transparent] = 3
        [Opaque] = 4
        [OpaqueInherit] = 5
        [Solid] = 6
        [Uniform] = 7
        [OneColor] = 8
        [Color] = 9
        [BackColor] = 10
        [ClearBackColor] = 11
        [NoBackground] = 12
        [Flat] = 13
        [Stale] = 14
        [Normal] = 15
        [Parent] = 16
        [Form] = 17
        [Page] = 18
        [Panel] = 19
        [PanelClient] = 20
        [KryptonPanel] = 21
        [Krypton] = 22
        [ThemeKrypton] = 23
        [StandardBackground] = 24
        [StateNormalBack] = 25
        [Control] = 26
        [Controle] = 27
        [ClasseBase] = 28
        [Content] = 29
        [ContentBorder] = 30
        [ClientBorder] = 31
        [ContainerArea] = 32
        [ContainerControlSchema] = 33
        [Detail] = 34
        [GridBackground] = 35
        [LabelInherit] = 36
        ''' <summary>
        ''' The only style BackStyleHelper.BackColorOf gives SystemColors.Window. Every member not
        ''' listed with Transparent gets SystemColors.Control.
        ''' </summary>
        [TextBox] = 37
        [ToolbarButtons] = 38
        [TransparentFacturation] = 39
        [Back_Tous] = 40
    End Enum

End Namespace
