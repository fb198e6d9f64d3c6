// Stands in for the palette state objects of the Krypton toolkit (StateCommon and the like): plain values that the
// designer code sets; this replacement keeps them and draws with the standard Windows Forms look.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class PaletteContentText
    {
        public Font Font { get; set; }
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public PaletteColorStyle ColorStyle { get; set; } = PaletteColorStyle.Inherit;
        public PaletteRelativeAlign TextH { get; set; } = PaletteRelativeAlign.Inherit;
        public PaletteRelativeAlign TextV { get; set; } = PaletteRelativeAlign.Inherit;
        public PaletteRelativeAlign MultiLineH { get; set; } = PaletteRelativeAlign.Inherit;
        public InheritBool MultiLine { get; set; } = InheritBool.Inherit;
        public PaletteTextTrim Trim { get; set; } = PaletteTextTrim.Inherit;
    }

    public class PaletteContentImage
    {
        public PaletteRelativeAlign ImageH { get; set; } = PaletteRelativeAlign.Inherit;
        public PaletteRelativeAlign ImageV { get; set; } = PaletteRelativeAlign.Inherit;
    }

    public class PaletteContent
    {
        public PaletteContentText ShortText { get; } = new PaletteContentText();
        public PaletteContentText LongText { get; } = new PaletteContentText();
        public PaletteContentImage Image { get; } = new PaletteContentImage();
        public Padding Padding { get; set; } = new Padding(-1);
        public InheritBool MultiLine { get; set; } = InheritBool.Inherit;
        public PaletteRelativeAlign MultiLineH { get; set; } = PaletteRelativeAlign.Inherit;
    }

    public class PaletteBack
    {
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public PaletteColorStyle ColorStyle { get; set; } = PaletteColorStyle.Inherit;
    }

    public class PaletteBorder
    {
        public PaletteDrawBorders DrawBorders { get; set; } = PaletteDrawBorders.Inherit;
        public PaletteImageStyle ImageStyle { get; set; } = PaletteImageStyle.Inherit;
        public int Rounding { get; set; } = -1;
    }

    /// <summary>Back, border and content of one state.</summary>
    public class PaletteTriple
    {
        public PaletteBack Back { get; } = new PaletteBack();
        public PaletteBorder Border { get; } = new PaletteBorder();
        public PaletteContent Content { get; } = new PaletteContent();
    }

    /// <summary>State of a header group: its own back and border and those of its headers.</summary>
    public class PaletteHeaderGroup : PaletteTriple
    {
        public PaletteTriple HeaderPrimary { get; } = new PaletteTriple();
        public PaletteTriple HeaderSecondary { get; } = new PaletteTriple();
    }

    /// <summary>State of a label: the content values directly.</summary>
    public class PaletteLabelState : PaletteContent
    {
    }

    public class PaletteWrapLabel
    {
        public Font Font { get; set; }
        public Color TextColor { get; set; }
    }

    public class PaletteDataGridViewAll
    {
        public PaletteBackStyle BackStyle { get; set; } = PaletteBackStyle.GridBackgroundList;
        public PaletteBack Background { get; } = new PaletteBack();
        public PaletteTriple HeaderColumn { get; } = new PaletteTriple();
        public PaletteTriple HeaderRow { get; } = new PaletteTriple();
        public PaletteTriple DataCell { get; } = new PaletteTriple();
    }
}
