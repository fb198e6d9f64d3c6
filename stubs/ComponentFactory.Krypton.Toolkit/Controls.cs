// Stands in for the controls of the Krypton toolkit (ComponentFactory.Krypton.Toolkit): each derives from the
// matching Windows Forms control and adds the Krypton members the suite calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>
    /// TextExtra is only stored here and never reaches the caption, whereas Krypton draws it after
    /// Text.
    /// </summary>
    public class KryptonForm : Form
    {
        // The extra caption text Krypton draws after Text.
        public string TextExtra { get; set; } = "";
    }

    public class KryptonButton : Button
    {
        public KryptonButton()
        {
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
        public PaletteTriple StateCommon { get; } = new PaletteTriple();
    }

    public class KryptonDropButton : KryptonButton
    {
        public KryptonContextMenu KryptonContextMenu { get; set; }
        public bool Splitter { get; set; } = true;
        public VisualOrientation DropDownOrientation { get; set; } = VisualOrientation.Bottom;

        /// <summary>
        /// Every click opens the menu below the button, whatever Splitter and DropDownOrientation
        /// hold; Krypton, with Splitter set, opens it only from the drop-down arrow and places it
        /// by DropDownOrientation.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            KryptonContextMenu?.Show(this, KryptonContextMenuPositionH.Left, KryptonContextMenuPositionV.Below);
        }
    }

    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
        public LabelStyle LabelStyle { get; set; } = LabelStyle.NormalControl;
        public PaletteLabelState StateCommon { get; } = new PaletteLabelState();
    }

    public class KryptonWrapLabel : Label
    {
        public LabelStyle LabelStyle { get; set; } = LabelStyle.NormalControl;
        public PaletteWrapLabel StateCommon { get; } = new PaletteWrapLabel();
    }

    public class KryptonLinkLabel : LinkLabel
    {
        public KryptonLinkLabel()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
        public LabelStyle LabelStyle { get; set; } = LabelStyle.NormalControl;
    }

    public class KryptonCheckBox : CheckBox
    {
        public KryptonCheckBox()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
        public LabelStyle LabelStyle { get; set; } = LabelStyle.NormalControl;
    }

    public class KryptonRadioButton : RadioButton
    {
        public KryptonRadioButton()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
    }

    public class KryptonTextBox : TextBox, ISupportInitialize
    {
        /// <summary>The inner text box of the real control; here the control itself.</summary>
        public TextBox TextBox => this;

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class KryptonComboBox : ComboBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class KryptonNumericUpDown : NumericUpDown
    {
    }

    public class KryptonListBox : ListBox
    {
    }

    /// <summary>An entry of a list box; it shows its ShortText.</summary>
    public class KryptonListItem : Component
    {
        public string ShortText { get; set; }
        public string LongText { get; set; }
        public Image Image { get; set; }
        public object Tag { get; set; }

        /// <summary>
        /// Only ShortText is shown; LongText and Image are kept but never drawn, unlike the Krypton
        /// list box, which draws all three.
        /// </summary>
        public override string ToString() => ShortText ?? string.Empty;
    }

    public class KryptonPanel : Panel, ISupportInitialize
    {
        public PaletteBackStyle PanelBackStyle { get; set; } = PaletteBackStyle.PanelClient;
        public PaletteTriple StateCommon { get; } = new PaletteTriple();

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>The client panel of a group, header group or group box.</summary>
    public class KryptonGroupPanel : KryptonPanel
    {
        public KryptonGroupPanel()
        {
            Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Takes the bounds its group gives it once the designer has set the group's size (after placing the
        /// controls), and anchors those controls to that size, where the designer laid them out.
        /// </summary>
        internal void Fit(Rectangle bounds)
        {
            SuspendLayout();
            Bounds = bounds;
            foreach (Control c in Controls)
            {
                if (c.Dock != DockStyle.None) continue;
                AnchorStyles anchor = c.Anchor;
                c.Anchor = AnchorStyles.None;
                c.Anchor = anchor;
            }
            ResumeLayout(false);
        }
    }

    public class KryptonGroup : Panel, ISupportInitialize
    {
        public KryptonGroup()
        {
            Panel = new KryptonGroupPanel { Name = "Panel" };
            Controls.Add(Panel);
        }

        public KryptonGroupPanel Panel { get; }
        public PaletteBackStyle GroupBackStyle { get; set; } = PaletteBackStyle.ControlClient;
        public PaletteBorderStyle GroupBorderStyle { get; set; } = PaletteBorderStyle.ControlClient;
        public PaletteTriple StateCommon { get; } = new PaletteTriple();

        public void BeginInit() { }
        public void EndInit() { Panel.Fit(DisplayRectangle); }
    }

    public class KryptonGroupBox : GroupBox, ISupportInitialize
    {
        public KryptonGroupBox()
        {
            Values = new HeaderValues(this);
            Panel = new KryptonGroupPanel { Name = "Panel" };
            Controls.Add(Panel);
        }

        public KryptonGroupPanel Panel { get; }
        public HeaderValues Values { get; }
        public LabelStyle CaptionStyle { get; set; } = LabelStyle.GroupBoxCaption;
        public PaletteBackStyle GroupBackStyle { get; set; } = PaletteBackStyle.ControlClient;
        public PaletteBorderStyle GroupBorderStyle { get; set; } = PaletteBorderStyle.ControlGroupBox;
        public PaletteTriple StateCommon { get; } = new PaletteTriple();

        public void BeginInit() { }
        public void EndInit() { Panel.Fit(DisplayRectangle); }
    }

    /// <summary>A group with a primary header (its heading is the control's text) and a secondary one.</summary>
    public class KryptonHeaderGroup : Panel, ISupportInitialize
    {
        private readonly Label _header = new Label { Dock = DockStyle.Top, Height = 22, TextAlign = ContentAlignment.MiddleLeft, Font = new Font(Control.DefaultFont, FontStyle.Bold) };
        private readonly Label _secondary = new Label { Dock = DockStyle.Bottom, Height = 18, TextAlign = ContentAlignment.MiddleLeft };
        private bool _collapsed;
        private bool _secondaryShown = true;

        public KryptonHeaderGroup()
        {
            Panel = new KryptonGroupPanel { Name = "Panel" };
            ValuesPrimary = new HeaderValues(_header);
            ValuesSecondary = new HeaderValues(_secondary);
            Controls.Add(Panel);
            Controls.Add(_header);
            Controls.Add(_secondary);
            ButtonSpecs.Added += ShowButtonSpec;
        }

        /// <summary>Shows a button spec as a button at the right of the primary header, following its Visible and Enabled.</summary>
        private void ShowButtonSpec(ButtonSpecHeaderGroup spec)
        {
            Button button = new Button { Dock = DockStyle.Right, AutoSize = true, FlatStyle = FlatStyle.Flat, Name = spec.UniqueName };
            EventHandler show = (s, e) =>
            {
                button.Text = spec.Text;
                button.Image = spec.Image;
                button.Visible = spec.Visible;
                button.Enabled = spec.Enabled != ButtonEnabled.False;
            };
            show(null, EventArgs.Empty);
            spec.Changed += show;
            button.Click += (s, e) => spec.PerformClick();
            _header.Controls.Add(button);
        }

        public KryptonGroupPanel Panel { get; }
        public HeaderValues ValuesPrimary { get; }
        public HeaderValues ValuesSecondary { get; }
        public ButtonSpecCollection ButtonSpecs { get; } = new ButtonSpecCollection();
        public PaletteHeaderGroup StateCommon { get; } = new PaletteHeaderGroup();

        public bool HeaderVisibleSecondary
        {
            get { return _secondary.Visible; }
            set { _secondary.Visible = _secondaryShown = value; }
        }

        public bool Collapsed
        {
            get { return _collapsed; }
            // Collapsing only hides the client panel and the control keeps its height, while
            // Krypton shrinks a collapsed header group down to its headers.
            set { _collapsed = value; Panel.Visible = !value; }
        }

        public void BeginInit() { }

        public void EndInit()
        {
            Rectangle bounds = DisplayRectangle;
            bounds.Y += _header.Height;
            bounds.Height -= _header.Height + (_secondaryShown ? _secondary.Height : 0);
            Panel.Fit(bounds);
        }
    }

    /// <summary>A splitter panel of KryptonSplitContainer; it fills the Windows Forms splitter panel it sits in.</summary>
    public class KryptonSplitterPanel : KryptonPanel
    {
        public KryptonSplitterPanel()
        {
            Dock = DockStyle.Fill;
        }
    }

    public class KryptonSplitContainer : SplitContainer
    {
        public KryptonSplitContainer()
        {
            Panel1 = new KryptonSplitterPanel { Name = "Panel1" };
            Panel2 = new KryptonSplitterPanel { Name = "Panel2" };
            base.Panel1.Controls.Add(Panel1);
            base.Panel2.Controls.Add(Panel2);
        }

        public new KryptonSplitterPanel Panel1 { get; }
        public new KryptonSplitterPanel Panel2 { get; }
        public SeparatorStyle SeparatorStyle { get; set; } = SeparatorStyle.LowProfile;
    }

    /// <summary>A separating line along one edge.</summary>
    public class KryptonBorderEdge : Control
    {
        private Orientation _orientation = Orientation.Horizontal;

        public KryptonBorderEdge()
        {
            Size = new Size(50, 1);
            BackColor = SystemColors.ControlDark;
        }

        /// <summary>
        /// Setting Orientation only stores it and the edge stays the bar its size makes, while
        /// Krypton's edge draws its line along the chosen orientation.
        /// </summary>
        public Orientation Orientation
        {
            get { return _orientation; }
            set { _orientation = value; }
        }
    }

    public class KryptonDataGridView : DataGridView
    {
        public PaletteDataGridViewAll StateCommon { get; } = new PaletteDataGridViewAll();
    }

    public class KryptonDataGridViewTextBoxColumn : DataGridViewTextBoxColumn
    {
    }
}
