// Stands in for the enumerations of the Krypton toolkit (ComponentFactory.Krypton.Toolkit): the values the suite names.
using System;

namespace ComponentFactory.Krypton.Toolkit
{
    [Flags]
    public enum PaletteDrawBorders
    {
        Inherit = 16, None = 0, Top = 1, Bottom = 2, Left = 4, Right = 8,
        TopBottom = Top | Bottom, LeftRight = Left | Right,
        TopLeft = Top | Left, TopRight = Top | Right, BottomLeft = Bottom | Left, BottomRight = Bottom | Right,
        All = Top | Bottom | Left | Right
    }

    public enum PaletteRelativeAlign { Inherit = -1, Near = 0, Center = 1, Far = 2 }

    public enum InheritBool { Inherit = -1, False = 0, True = 1 }

    public enum PaletteColorStyle { Inherit = -1, Solid = 0, ThreeColorVertical, TabSelected }

    public enum PaletteImageStyle { Inherit = -1, Stretch = 0, Tile, CenterMiddle }

    public enum PaletteTextTrim { Inherit = -1, Hide = 0, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }

    public enum LabelStyle
    {
        NormalControl, BoldControl, ItalicControl, TitleControl,
        NormalPanel, BoldPanel, ItalicPanel, TitlePanel,
        GroupBoxCaption, ToolTip, SuperTip, KeyTip, Custom1, Custom2, Custom3
    }

    public enum PaletteBackStyle
    {
        ControlClient, ControlToolTip, GridBackgroundList, GridBackgroundSheet, GridBackgroundCustom1,
        PanelClient, PanelAlternate, PanelCustom1, PanelCustom2, PanelCustom3, GroupPanel, HeaderPrimary
    }

    public enum PaletteBorderStyle { ControlClient, ControlToolTip, ControlGroupBox, GroupPanel, HeaderPrimary }

    public enum SeparatorStyle { LowProfile, HighProfile, HighInternalProfile }

    public enum ButtonStyle { Standalone, Alternate, LowProfile, ButtonSpec, Custom1 }

    public enum ButtonEnabled { Container, True, False }

    public enum PaletteButtonSpecStyle { Generic, Close, ArrowUp, ArrowDown, ArrowLeft, ArrowRight }

    public enum VisualOrientation { Top, Bottom, Left, Right }

    public enum PaletteMode { Global, ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Custom }

    public enum PaletteModeManager { ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Custom }

    public enum KryptonContextMenuPositionH { Left, Before, After, Right }

    public enum KryptonContextMenuPositionV { Above, Top, Bottom, Below }
}
