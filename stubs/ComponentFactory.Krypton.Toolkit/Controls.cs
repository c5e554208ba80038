// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): thin WinForms subclasses with the members this suite uses.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>
    /// WinForms controls under Krypton's names carry the members callers set, but they draw as
    /// plain WinForms. Palette, style and mode properties are only stored, whereas Krypton paints
    /// with them. ContentValues forwards Text to its host control. It shows an image as label
    /// padding or as a button image, and paints ExtraText or Description to the right of the text.
    /// Button specs are real Buttons that each collection's Add hands to a placing callback
    /// supplied by the owning control.
    /// </summary>
    public class ContentValues
    {
        readonly Control _c;
        Image _image;
        public ContentValues(Control c) { _c = c; }
        public string Text { get => _c.Text; set => _c.Text = value; }
        public string Heading { get => Text; set => Text = value; }
        public string ExtraText { get; set; }
        public string Description { get; set; }
        public Color ImageTransparentColor { get; set; }
        internal void Paint(PaintEventArgs e)
        {
            if (_image != null) e.Graphics.DrawImage(_image, 0, (_c.Height - _image.Height) / 2);
            var extra = string.IsNullOrEmpty(Description) ? ExtraText : Description;
            if (!string.IsNullOrEmpty(extra))
                TextRenderer.DrawText(e.Graphics, extra, _c.Font, new Point(_c.Padding.Left + TextRenderer.MeasureText(_c.Text, _c.Font).Width + 6, (_c.Height - _c.Font.Height) / 2), SystemColors.GrayText);
        }
        public Image Image
        {
            get => _image;
            set
            {
                _image = value;
                if (_c is Label l) { l.Padding = new Padding(value == null ? 0 : value.Width + 3, l.Padding.Top, l.Padding.Right, l.Padding.Bottom); l.Invalidate(); }
                else if (_c is ButtonBase b) { b.Image = value; b.TextImageRelation = TextImageRelation.ImageBeforeText; }
            }
        }
    }

    public class KryptonLabel : Label
    {
        public PaletteMode PaletteMode { get; set; }
        public VisualOrientation Orientation { get; set; }
        public KryptonLabel() { Values = new ContentValues(this); AutoSize = true; }
        protected override void OnPaint(PaintEventArgs e) { base.OnPaint(e); Values.Paint(e); }
        public ContentValues Values { get; }
        public LabelStyle LabelStyle { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
        public PaletteState StateNormal { get; } = new PaletteState();
    }

    public class KryptonWrapLabel : Label
    {
        public PaletteMode PaletteMode { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonPanel : Panel, ISupportInitialize
    {
        public PaletteState StateDisabled { get; } = new PaletteState();
        public void BeginInit() { }
        public void EndInit() { }
        public PaletteState StateCommon { get; } = new PaletteState();
        public PaletteState StateNormal { get; } = new PaletteState();
        public PaletteBackStyle PanelBackStyle { get; set; }
        public PaletteMode PaletteMode { get; set; }
    }

    public class KryptonButton : Button
    {
        public VisualOrientation Orientation { get; set; }
        public KryptonButton() { Values = new ContentValues(this); }
        public ContentValues Values { get; }
        public ButtonStyle ButtonStyle { get; set; }
        public PaletteMode PaletteMode { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
        public PaletteState OverrideFocus { get; } = new PaletteState();
    }

    public class KryptonCheckBox : CheckBox
    {
        public VisualOrientation CheckPosition { get; set; }
        public KryptonCheckBox() { Values = new ContentValues(this); AutoSize = true; }
        public ContentValues Values { get; }
        public LabelStyle LabelStyle { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonRadioButton : RadioButton
    {
        public PaletteState StateNormal { get; } = new PaletteState();
        public KryptonRadioButton() { Values = new ContentValues(this); AutoSize = true; }
        public ContentValues Values { get; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonCheckButton : CheckBox
    {
        public ButtonStyle ButtonStyle { get; set; }
        public KryptonCheckButton() { Values = new ContentValues(this); Appearance = Appearance.Button; }
        public ContentValues Values { get; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonTextBox : TextBox
    {
        public KryptonTextBox()
        {
            ButtonSpecs = new ButtonSpecCollection<ButtonSpecAny>(s => PlaceSpecs());
            ParentChanged += (s, e) => PlaceSpecs(); LocationChanged += (s, e) => PlaceSpecs(); SizeChanged += (s, e) => PlaceSpecs();
        }
        /// <summary>
        /// Spec buttons are added to the text box's parent and laid right to left over its right
        /// end, whereas Krypton draws button specs inside the text box itself.
        /// </summary>
        void PlaceSpecs()
        {
            int x = Right;
            foreach (var b in ButtonSpecs.ConvertAll(s => s.Button))
            {
                if (b.Parent != Parent) Parent?.Controls.Add(b);
                b.Dock = DockStyle.None; b.Height = Height; x -= b.Width; b.Location = new Point(x, Top); b.BringToFront();
            }
        }
        public ButtonSpecCollection<ButtonSpecAny> ButtonSpecs { get; }
        public PaletteMode PaletteMode { get; set; }
        public string NullText { get; set; }
        public Color NullTextColor { get; set; }
        public Font NullTextFont { get; set; }
        public StringAlignment NullTextAlignment { get; set; }
        public StringAlignment NullTextVerticalAlignment { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonRichTextBox : RichTextBox
    {
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonComboBox : ComboBox, ISupportInitialize
    {
        public PaletteMode PaletteMode { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonListBox : ListBox
    {
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonNumericUpDown : NumericUpDown
    {
        public PaletteMode PaletteMode { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonTrackBar : TrackBar
    {
        public PaletteMode PaletteMode { get; set; }
        public bool DrawBackground { get; set; }
        public PaletteBackStyle BackStyle { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonLinkLabel : KryptonLabel
    {
        public PaletteState OverrideFocus { get; } = new PaletteState();
        public PaletteState OverrideVisited { get; } = new PaletteState();
        public PaletteState OverrideNotVisited { get; } = new PaletteState();
        public KryptonLinkLabel() { ForeColor = SystemColors.HotTrack; Cursor = Cursors.Hand; }
        public KryptonLinkBehavior LinkBehavior { get; set; }
        public event EventHandler LinkClicked;
        protected override void OnClick(EventArgs e) { base.OnClick(e); LinkClicked?.Invoke(this, e); }
    }

    public class KryptonBorderEdge : Control
    {
        public PaletteState StateCommon { get; } = new PaletteState();
        public Orientation Orientation { get; set; }
    }

    public class KryptonDataGridView : DataGridView
    {
        public GridStyles GridStyles { get; } = new GridStyles();
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class GridStyles
    {
        public DataGridViewStyle Style { get; set; }
        public PaletteBackStyle StyleBackground { get; set; }
    }

    public class KryptonDataGridViewTextBoxColumn : DataGridViewTextBoxColumn { }
    public class KryptonDataGridViewCheckBoxColumn : DataGridViewCheckBoxColumn { }

    public class KryptonForm : Form
    {
        public PaletteState StateCommon { get; } = new PaletteState();
        public PaletteState StateActive { get; } = new PaletteState();
        public PaletteState StateInactive { get; } = new PaletteState();
        public PaletteMode PaletteMode { get; set; }
        public PaletteBackStyle GroupBackStyle { get; set; }
        public bool AllowFormChrome { get; set; }
        public bool AllowButtonSpecToolTips { get; set; }
        public string TextExtra { get; set; }
    }

    public class ButtonSpec : Component
    {
        public LabelStyle ToolTipStyle { get; set; }
        public string ToolTipBody { get; set; }
        public bool AllowInheritToolTipTitle { get; set; }
        internal readonly Button Button = new Button { AutoSize = true, Dock = DockStyle.Right };
        PaletteButtonSpecStyle _type;
        bool _visible = true;
        ButtonEnabled _enabled = ButtonEnabled.Container;
        public ButtonSpec() { Button.Click += (s, e) => Click?.Invoke(this, e); }
        public event EventHandler Click;
        public void PerformClick() { if (_enabled != ButtonEnabled.False) Click?.Invoke(this, EventArgs.Empty); }
        public string Text { get => Button.Text; set => Button.Text = value; }
        public Image Image { get => Button.Image; set { Button.Image = value; Button.TextImageRelation = TextImageRelation.ImageBeforeText; } }
        public bool Visible { get => _visible; set => Button.Visible = _visible = value; }
        /// <summary>
        /// Container counts as enabled here, while in Krypton it makes the button follow its
        /// container's enabled state.
        /// </summary>
        public ButtonEnabled Enabled { get => _enabled; set { _enabled = value; Button.Enabled = value != ButtonEnabled.False; } }
        /// <summary>
        /// Writes the type's name as button text when no text is set, where Krypton draws a
        /// built-in glyph for these types.
        /// </summary>
        public PaletteButtonSpecStyle Type { get => _type; set { _type = value; if (string.IsNullOrEmpty(Text)) Text = value.ToString(); } }
        public PaletteButtonStyle Style { get; set; }
        public PaletteRelativeEdgeAlign Edge { get; set; }
        public HeaderLocation HeaderLocation { get; set; }
        public string UniqueName { get; set; }
        public string ToolTipTitle { get; set; }
    }

    public class ButtonSpecAny : ButtonSpec { }
    public class ButtonSpecHeaderGroup : ButtonSpec { }

    public class ButtonSpecCollection<T> : List<T> where T : ButtonSpec
    {
        readonly Action<T> _place;
        public ButtonSpecCollection(Action<T> place) { _place = place; }
        public new void Add(T spec) { base.Add(spec); _place(spec); }
        public new void AddRange(IEnumerable<T> specs) { foreach (var s in specs) Add(s); }
    }

    public class KryptonHeader : Label
    {
        public PaletteState StateNormal { get; } = new PaletteState();
        public KryptonHeader()
        {
            Values = new ContentValues(this);
            ButtonSpecs = new ButtonSpecCollection<ButtonSpecAny>(s => Controls.Add(s.Button));
            Dock = DockStyle.Top; TextAlign = ContentAlignment.MiddleLeft; Height = 28;
        }
        protected override void OnPaint(PaintEventArgs e) { base.OnPaint(e); Values.Paint(e); }
        public ContentValues Values { get; }
        public ButtonSpecCollection<ButtonSpecAny> ButtonSpecs { get; }
        public HeaderStyle HeaderStyle { get; set; }
        public PaletteMode PaletteMode { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonGroup : Panel, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public KryptonGroup() { Controls.Add(Panel); }
        public KryptonPanel Panel { get; } = new KryptonPanel { Dock = DockStyle.Fill };
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonGroupBox : GroupBox, ISupportInitialize
    {
        public PaletteBackStyle GroupBackStyle { get; set; }
        public LabelStyle CaptionStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public KryptonGroupBox() { Values = new ContentValues(this); Controls.Add(Panel); }
        public ContentValues Values { get; }
        public KryptonPanel Panel { get; } = new KryptonPanel { Dock = DockStyle.Fill };
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class KryptonHeaderGroup : Panel, ISupportInitialize
    {
        public Cursor PrimaryHeaderCursor { get => _primary.Cursor; set => _primary.Cursor = value; }
        public Cursor SecondaryHeaderCursor { get => _secondary.Cursor; set => _secondary.Cursor = value; }
        bool _collapsed, _secondaryVisible = true;
        public void BeginInit() { }
        public void EndInit() { }
        public bool Collapsed
        {
            get => _collapsed;
            set { if (_collapsed == value) return; _collapsed = value; Panel.Visible = !value; CollapsedChanged?.Invoke(this, EventArgs.Empty); }
        }
        public event EventHandler CollapsedChanged;
        public bool AutoCollapseArrow { get; set; }
        public bool AllowButtonSpecToolTips { get; set; }
        public PaletteMode PaletteMode { get; set; }
        readonly KryptonHeader _primary = new KryptonHeader(), _secondary = new KryptonHeader { Dock = DockStyle.Bottom };
        public KryptonHeaderGroup()
        {
            Controls.Add(Panel); Controls.Add(_primary); Controls.Add(_secondary);
            ButtonSpecs = new ButtonSpecCollection<ButtonSpecHeaderGroup>(s => (s.HeaderLocation == HeaderLocation.SecondaryHeader ? _secondary : _primary).Controls.Add(s.Button));
        }
        public KryptonPanel Panel { get; } = new KryptonPanel { Dock = DockStyle.Fill };
        public ContentValues ValuesPrimary => _primary.Values;
        public ContentValues ValuesSecondary => _secondary.Values;
        public ButtonSpecCollection<ButtonSpecHeaderGroup> ButtonSpecs { get; }
        public bool HeaderVisibleSecondary { get => _secondaryVisible; set => _secondary.Visible = _secondaryVisible = value; }
        public HeaderStyle HeaderStylePrimary { get; set; }
        public PaletteState StateCommon { get; } = new PaletteState();
        public PaletteState StateNormal { get; } = new PaletteState();
    }

    public class KryptonCheckSet : Component, ISupportInitialize
    {
        KryptonCheckButton _checked;
        public KryptonCheckSet() { CheckButtons = new ButtonCollection(this); }
        public KryptonCheckSet(IContainer container) : this() { container?.Add(this); }
        public ButtonCollection CheckButtons { get; }
        public KryptonCheckButton CheckedButton
        {
            get => _checked;
            set { _checked = value; foreach (var b in CheckButtons) b.Checked = b == value; }
        }
        public void BeginInit() { }
        public void EndInit() { }
        public class ButtonCollection : List<KryptonCheckButton>
        {
            readonly KryptonCheckSet _set;
            internal ButtonCollection(KryptonCheckSet set) { _set = set; }
            public new void Add(KryptonCheckButton b) { base.Add(b); b.CheckedChanged += (s, e) => { if (b.Checked && _set._checked != b) _set.CheckedButton = b; else if (!b.Checked && _set._checked == b) b.Checked = true; }; }
        }
    }

    public class PaletteBase : Component { }
    public class PaletteOffice2010Blue : PaletteBase { }

    public class KryptonPalette : PaletteBase
    {
        public KryptonPalette() { }
        public KryptonPalette(IContainer container) { container?.Add(this); }
        public PaletteMode BasePaletteMode { get; set; }
        public RendererMode BaseRenderMode { get; set; }
        public PaletteBase BasePalette { get; set; }
        public PaletteStyle Common { get; } = new PaletteStyle();
        public PaletteStyles HeaderStyles { get; } = new PaletteStyles();
        public PaletteStyles ButtonStyles { get; } = new PaletteStyles();
        public void ResumeUpdates(bool update) { }
    }

    public class PaletteStyle : PaletteState
    {
        public PaletteState StateCommon { get; } = new PaletteState();
    }

    public class PaletteStyles
    {
        public PaletteStyle HeaderCommon { get; } = new PaletteStyle();
        public PaletteStyle ButtonCommon { get; } = new PaletteStyle();
    }

    public class KryptonManager : Component
    {
        public KryptonManager() { }
        public KryptonManager(IContainer container) { container?.Add(this); }
        public PaletteModeManager GlobalPaletteMode { get; set; }
        public KryptonPalette GlobalPalette { get; set; }
    }

    public static class KryptonMessageBox
    {
        /// <summary>
        /// Shows the standard Windows message box, not Krypton's own themed one.
        /// </summary>
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton = MessageBoxDefaultButton.Button1) => MessageBox.Show(owner, text, caption, buttons, icon, defaultButton);
    }
}
