// Stands in for the Krypton toolkit's components (ComponentFactory.Krypton.Toolkit): commands, context menus shown
// as a Windows Forms ContextMenuStrip, header buttons, and the manager and palette, which keep the values set.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonCommand : Component
    {
        public KryptonCommand() { }
        public KryptonCommand(IContainer container) { container?.Add(this); }

        public string Text { get; set; }
        public Image ImageSmall { get; set; }
        public bool Enabled { get; set; } = true;

        public event EventHandler Execute;

        public void PerformExecute() => Execute?.Invoke(this, EventArgs.Empty);
    }

    public abstract class KryptonContextMenuItemBase : Component
    {
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }

        internal abstract void AddTo(ToolStripItemCollection target);
    }

    public class KryptonContextMenuCollection : List<KryptonContextMenuItemBase>
    {
    }

    public class KryptonContextMenuItems : KryptonContextMenuItemBase
    {
        public KryptonContextMenuItems() { }
        public KryptonContextMenuItems(KryptonContextMenuItemBase[] children) { Items.AddRange(children); }

        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();

        internal override void AddTo(ToolStripItemCollection target)
        {
            foreach (KryptonContextMenuItemBase item in Items)
                if (item.Visible) item.AddTo(target);
        }
    }

    public class KryptonContextMenuHeading : KryptonContextMenuItemBase
    {
        public KryptonContextMenuHeading() { }
        public KryptonContextMenuHeading(string text) { Text = text; }

        public string Text { get; set; }
        public string ExtraText { get; set; }

        internal override void AddTo(ToolStripItemCollection target)
        {
            target.Add(new ToolStripLabel(Text) { Font = new Font(Control.DefaultFont, FontStyle.Bold) });
        }
    }

    public class KryptonContextMenuSeparator : KryptonContextMenuItemBase
    {
        internal override void AddTo(ToolStripItemCollection target)
        {
            target.Add(new ToolStripSeparator());
        }
    }

    public class KryptonContextMenuItem : KryptonContextMenuItemBase
    {
        private CheckState _checkState = CheckState.Unchecked;

        public KryptonContextMenuItem() { }
        public KryptonContextMenuItem(string text) { Text = text; }

        public string Text { get; set; }
        public Image Image { get; set; }
        public bool CheckOnClick { get; set; }
        public bool Enabled { get; set; } = true;
        public KryptonCommand KryptonCommand { get; set; }

        public CheckState CheckState
        {
            get { return _checkState; }
            set
            {
                if (_checkState == value) return;
                bool wasChecked = Checked;
                _checkState = value;
                CheckStateChanged?.Invoke(this, EventArgs.Empty);
                if (wasChecked != Checked) CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public bool Checked
        {
            get { return _checkState != CheckState.Unchecked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }

        public event EventHandler Click;
        public event EventHandler CheckedChanged;
        public event EventHandler CheckStateChanged;

        public void PerformClick()
        {
            if (CheckOnClick) Checked = !Checked;
            Click?.Invoke(this, EventArgs.Empty);
            KryptonCommand?.PerformExecute();
        }

        internal override void AddTo(ToolStripItemCollection target)
        {
            var item = new ToolStripMenuItem(Text ?? KryptonCommand?.Text, Image ?? KryptonCommand?.ImageSmall)
            {
                Checked = Checked,
                Enabled = Enabled && (KryptonCommand == null || KryptonCommand.Enabled)
            };
            item.Click += (s, e) => PerformClick();
            target.Add(item);
        }
    }

    public class KryptonContextMenu : Component
    {
        public KryptonContextMenu() { }
        public KryptonContextMenu(IContainer container) { container?.Add(this); }

        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();

        /// <summary>Shows the menu at the mouse position (or beside the calling control).</summary>
        public bool Show(object caller, KryptonContextMenuPositionH horz, KryptonContextMenuPositionV vert)
        {
            var strip = new ContextMenuStrip();
            foreach (KryptonContextMenuItemBase item in Items)
                if (item.Visible) item.AddTo(strip.Items);
            // Only Right and Below or Bottom move the point off the control's top-left corner, and
            // the strip opens down and to the right of that point, so Above and Before never put
            // the menu above or before the control as Krypton does.
            if (caller is Control c)
                strip.Show(c, new Point(horz == KryptonContextMenuPositionH.Right ? c.Width : 0, vert == KryptonContextMenuPositionV.Below || vert == KryptonContextMenuPositionV.Bottom ? c.Height : 0));
            else
                strip.Show(Cursor.Position);
            return true;
        }
    }

    /// <summary>A button shown in the header of a KryptonHeaderGroup.</summary>
    public class ButtonSpecHeaderGroup : Component
    {
        private string _text;
        private Image _image;
        private ButtonEnabled _enabled = ButtonEnabled.Container;
        private bool _visible = true;

        public string Text { get { return _text; } set { _text = value; OnChanged(); } }
        public Image Image { get { return _image; } set { _image = value; OnChanged(); } }
        public string UniqueName { get; set; }
        /// <summary>
        /// Type is only stored here: a Close or arrow spec with no Image shows as an empty button,
        /// while Krypton draws the matching glyph for these styles.
        /// </summary>
        public PaletteButtonSpecStyle Type { get; set; } = PaletteButtonSpecStyle.Generic;
        public ButtonEnabled Enabled { get { return _enabled; } set { _enabled = value; OnChanged(); } }
        public bool Visible { get { return _visible; } set { _visible = value; OnChanged(); } }
        /// <summary>The command executed when the button is clicked.</summary>
        public KryptonCommand KryptonCommand { get; set; }

        public event EventHandler Click;

        /// <summary>Raised when the text, image, Visible or Enabled change, so that the header shows them.</summary>
        internal event EventHandler Changed;

        private void OnChanged()
        {
            Changed?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// The command only receives Execute here; its Text, ImageSmall and Enabled never reach the
        /// header button, whereas a Krypton button spec takes them from its command.
        /// </summary>
        public void PerformClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
            KryptonCommand?.PerformExecute();
        }
    }

    /// <summary>The header's buttons; the header group shows each one added.</summary>
    public class ButtonSpecCollection : System.Collections.ObjectModel.Collection<ButtonSpecHeaderGroup>
    {
        internal event Action<ButtonSpecHeaderGroup> Added;

        public void AddRange(IEnumerable<ButtonSpecHeaderGroup> specs)
        {
            foreach (ButtonSpecHeaderGroup spec in specs) Add(spec);
        }

        /// <summary>
        /// Only insertions reach the header: a spec removed from the collection or replaced through
        /// the indexer keeps its button here, while Krypton takes it out of the header.
        /// </summary>
        protected override void InsertItem(int index, ButtonSpecHeaderGroup item)
        {
            base.InsertItem(index, item);
            Added?.Invoke(item);
        }
    }

    public class KryptonPaletteCommon
    {
        public PaletteTriple StateCommon { get; } = new PaletteTriple();
    }

    public class KryptonPaletteLabel
    {
        public PaletteLabelState StateCommon { get; } = new PaletteLabelState();
    }

    public class KryptonPaletteLabels
    {
        public KryptonPaletteLabel LabelTitleControl { get; } = new KryptonPaletteLabel();
    }

    public class KryptonPalette : Component
    {
        public KryptonPalette() { }
        public KryptonPalette(IContainer container) { container?.Add(this); }

        public InheritBool AllowFormChrome { get; set; } = InheritBool.Inherit;
        public PaletteMode BasePaletteMode { get; set; } = PaletteMode.Office2007Blue;
        public KryptonPaletteCommon Common { get; } = new KryptonPaletteCommon();
        public KryptonPaletteLabels LabelStyles { get; } = new KryptonPaletteLabels();
    }

    public class KryptonManager : Component
    {
        public KryptonManager() { }
        public KryptonManager(IContainer container) { container?.Add(this); }

        public PaletteModeManager GlobalPaletteMode { get; set; } = PaletteModeManager.Office2007Blue;
        public KryptonPalette GlobalPalette { get; set; }
    }
}
