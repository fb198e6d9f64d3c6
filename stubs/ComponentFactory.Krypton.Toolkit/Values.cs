// Stands in for the Krypton toolkit's content values (Values, ValuesPrimary…): Text and Image go to the
// Windows Forms control that carries them, the rest are kept as plain values.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class ImageStates
    {
        public Image ImageCheckedNormal { get; set; }
        public Image ImageCheckedPressed { get; set; }
        public Image ImageCheckedTracking { get; set; }
    }

    /// <summary>Text, extra text and image of a button or label.</summary>
    public class ContentValues
    {
        private readonly Control _owner;
        private Image _image;

        public ContentValues(Control owner)
        {
            _owner = owner;
        }

        public string Text
        {
            get { return _owner.Text; }
            set { _owner.Text = value; }
        }

        public string ExtraText { get; set; }

        public Image Image
        {
            get { return _image; }
            set
            {
                _image = value;
                if (_owner is ButtonBase b) { b.Image = value; b.TextImageRelation = value == null ? TextImageRelation.Overlay : TextImageRelation.ImageBeforeText; }
                else if (_owner is Label l) { l.Image = value; l.ImageAlign = ContentAlignment.MiddleLeft; }
            }
        }

        public ImageStates ImageStates { get; } = new ImageStates();
    }

    /// <summary>Heading, description and image of a header or group box; the heading is the owner's text.</summary>
    public class HeaderValues
    {
        private readonly Control _owner;
        private string _heading;

        public HeaderValues(Control owner)
        {
            _owner = owner;
        }

        public string Heading
        {
            get { return _owner != null ? _owner.Text : _heading; }
            set { if (_owner != null) _owner.Text = value; else _heading = value; }
        }

        public string Description { get; set; }
        public Image Image { get; set; }
    }
}
