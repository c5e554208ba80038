// Stand-in for the Infragistics WinForms suite (Infragistics.Win): shared types; thin WinForms subclasses with the members this suite uses.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Dynamic;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.StandIn
{
    public class Bag : DynamicObject
    {
        readonly Dictionary<string, object> v = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public override bool TryGetMember(GetMemberBinder b, out object r) { if (!v.TryGetValue(b.Name, out r)) v[b.Name] = r = new Bag(); return true; }
        public override bool TrySetMember(SetMemberBinder b, object x) { v[b.Name] = x; return true; }
        readonly List<object> items = new List<object>();
        public void Add(object item) => items.Add(item);
        public object this[object key] { get { if (!v.TryGetValue(key.ToString(), out var r)) v[key.ToString()] = r = new Bag(); return r; } set => v[key.ToString()] = value; }
    }

    public interface IKeyed { string Key { get; } }

    public class KeyedList<T> : System.Collections.ObjectModel.Collection<T> where T : class
    {
        public T this[string key] => this.FirstOrDefault(x => string.Equals(((IKeyed)x).Key, key, StringComparison.OrdinalIgnoreCase));
        public bool Exists(string key) => this[key] != null;
        public bool Contains(string key) => Exists(key);
        public void AddRange(System.Collections.IEnumerable items) { foreach (var i in items) Add((T)i); }
    }

    public class Enumerator<T> : IEnumerator<T>
    {
        readonly List<T> l; int i = -1; public Enumerator(IEnumerable<T> l) { this.l = new List<T>(l); }
        public T Current => l[i];
        object System.Collections.IEnumerator.Current => Current;
        public bool MoveNext() => ++i < l.Count;
        public void Reset() => i = -1;
        public void Dispose() { }
    }
}

namespace Infragistics.Win
{
    /// <summary>
    /// Every value set on this class is only stored, and no control in this stub paints with it,
    /// whereas the Infragistics controls draw their backgrounds, borders, images and text from
    /// their Appearance objects.
    /// </summary>
    public class Appearance
    {
        public object BackColor { get; set; } public object BackColor2 { get; set; } public object ForeColor { get; set; } public object BorderColor { get; set; }
        public object BackGradientStyle { get; set; } public object BackGradientAlignment { get; set; } public object Image { get; set; } public object ImageVAlign { get; set; }
        public object ImageHAlign { get; set; } public object TextVAlignAsString { get; set; } public object TextHAlignAsString { get; set; } public object AlphaLevel { get; set; }
        public object ImageAlpha { get; set; } public object ForegroundAlpha { get; set; } public object ImageBackgroundStyle { get; set; } public object ImageBackgroundAlpha { get; set; }
        public object ImageBackgroundStretchMargins { get; set; } public object BackColorDisabled { get; set; } public object BackColorDisabled2 { get; set; } public object ImageBackgroundOrigin { get; set; }
        public object TextTrimming { get; set; } public object BackHatchStyle { get; set; } public object BackColorAlpha { get; set; } public object ThemedElementAlpha { get; set; }
        public object BorderColor3DBase { get; set; } public object BorderAlpha { get; set; } public object ForeColorDisabled { get; set; }
        /// <summary>
        /// Font settings written through FontData go into a dynamic bag and never reach the
        /// control's Font, unlike Infragistics, where FontData changes the font the element is
        /// drawn with.
        /// </summary>
        public object FontData { get; } = new StandIn.Bag();
    }

    public class ImageBackgroundStretchMargins
    {
        public ImageBackgroundStretchMargins(int left, int top, int right, int bottom) { }
    }

    public struct DefaultableInteger
    {
        public DefaultableInteger(int value) { Value = value; }
        public int Value { get; }
    }

    public enum GlyphStyle { }

    public class ValueListItem
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }
        public object DataValue { get; set; }
        public string DisplayText { get; set; }
        public override string ToString() => DisplayText ?? DataValue?.ToString();
    }
}

namespace Infragistics.Win.UltraWinToolTip
{
    public class UltraToolTipInfo
    {
        public UltraToolTipInfo() { }
        /// <summary>
        /// The image and enabled arguments are dropped here, while the Infragistics constructor
        /// keeps them as the tip's image and enabled state.
        /// </summary>
        public UltraToolTipInfo(string text, ToolTipImage image, string title, DefaultableBoolean enabled) { ToolTipText = text; ToolTipTitle = title; }
        public string ToolTipText { get; set; }
        public string ToolTipTitle { get; set; }
        public object ToolTipImage { get; set; }
        public object Enabled { get; set; }
    }

    public class UltraToolTipManager : Component
    {
        readonly ToolTip tip = new ToolTip();
        public UltraToolTipManager() { }
        public UltraToolTipManager(IContainer c) { c.Add(this); }
        /// <summary>
        /// Only the tip text reaches the WinForms ToolTip, so the title and image are never shown,
        /// while the Infragistics manager displays both.
        /// </summary>
        public void SetUltraToolTip(Control c, UltraToolTipInfo info) => tip.SetToolTip(c, info?.ToolTipText);
        public Control ContainingControl { get; set; }
        public object DisplayStyle { get; set; } public object ToolTipImage { get; set; }
        public int AutoPopDelay { get => tip.AutoPopDelay; set => tip.AutoPopDelay = value; }
        public int InitialDelay { get => tip.InitialDelay; set => tip.InitialDelay = value; }
    }
}

namespace Infragistics.Win.UltraWinScrollBar
{
    public class ScrollBarLook
    {
        public object ViewStyle { get; set; } public object Appearance { get; set; } public object AppearanceHorizontal { get; set; }
        public object AppearanceVertical { get; set; } public object TrackAppearanceHorizontal { get; set; } public object TrackAppearanceVertical { get; set; }
    }
}

namespace Infragistics.Win.UltraWinProgressBar
{
    public class UltraProgressBar : ProgressBar
    {
        public new object BorderStyle { get; set; } public object UseOsThemes { get; set; } public Appearance Appearance { get; set; } = new Appearance();
        public Appearance FillAppearance { get; set; } = new Appearance(); public object UseFlatMode { get; set; }
        public void IncrementValue(int n) => Value = Math.Min(Maximum, Value + n);
    }
}

namespace Infragistics.Win.UltraWinDock
{
    public class DockableWindow : Panel { }
}

namespace Infragistics.Win.FormattedLinkLabel
{
    public class LinkClickedEventArgs : EventArgs { }
    public class UltraFormattedLinkLabel : Label
    {
        public event EventHandler<LinkClickedEventArgs> LinkClicked;
        /// <summary>
        /// Any click on the label raises LinkClicked here, while the Infragistics label raises it
        /// only for a click on a link inside its formatted text.
        /// </summary>
        protected override void OnClick(EventArgs e) { base.OnClick(e); LinkClicked?.Invoke(this, new LinkClickedEventArgs()); }
        /// <summary>
        /// Value becomes plain label text in this stub, whereas the Infragistics label can parse it
        /// as formatted text with links, as TreatValueAs directs.
        /// </summary>
        public object Value { get => Text; set => Text = value?.ToString(); }
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance LinkAppearance { get; set; } = new Appearance();
        public Appearance VisitedLinkAppearance { get; set; } = new Appearance(); public object TreatValueAs { get; set; }
        public object UnderlineLinks { get; set; } public object UseOsThemes { get; set; } public object TextRenderingMode { get; set; }
    }
}

namespace Infragistics.Win.Misc
{
    public class UltraLabel : Label
    {
        public new Size Padding { get => new Size(base.Padding.Left, base.Padding.Top); set => base.Padding = new Padding(value.Width, value.Height, value.Width, value.Height); }
        public Appearance Appearance { get; set; } = new Appearance();
        public object TextRenderingMode { get; set; } public object BorderStyleOuter { get; set; } public object BorderStyleInner { get; set; } public object WrapText { get; set; }
        public object UseOsThemes { get; set; } public object ImageSize { get; set; } public object InnerBorderPadding { get; set; } public object BackColorInternal { get; set; }
    }
    public class UltraButton : Button
    {
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance HotTrackAppearance { get; set; } = new Appearance();
        public Appearance PressedAppearance { get; set; } = new Appearance(); public object ButtonStyle { get; set; } public object UseOsThemes { get; set; }
        public object ShowOutline { get; set; } public object ShowFocusRect { get; set; } public object UseHotTracking { get; set; } public object AcceptsFocus { get; set; }
    }
    public class UltraDropDownButton : Button
    {
        public event EventHandler ClosedUp;
        public void CloseUp() => ClosedUp?.Invoke(this, EventArgs.Empty);
        /// <summary>
        /// PopupItem settings are only stored, so pressing this button opens no popup, unlike the
        /// Infragistics button, which drops down its popup item.
        /// </summary>
        public Appearance Appearance { get; set; } = new Appearance(); public object PopupItemKey { get; set; } public object PopupItemProvider { get; set; }
    }
    public class UltraGroupBox : GroupBox, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance ContentAreaAppearance { get; set; } = new Appearance(); public object ContentPadding { get; } = new StandIn.Bag();
        public object BorderStyle { get; set; } public object TextRenderingMode { get; set; } public object BackColorInternal { get; set; } public object ViewStyle { get; set; }
        public object UseAppStyling { get; set; } public object HeaderBorderStyle { get; set; } public object HeaderPosition { get; set; }
    }
    public class UltraExpandableGroupBox : GroupBox, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance HeaderAppearance { get; set; } = new Appearance();
        /// <summary>
        /// Setting Expanded to false changes nothing on screen in this stub, while the Infragistics
        /// group box collapses to its header.
        /// </summary>
        public bool Expanded { get; set; } = true; public object BorderStyle { get; set; } public object ExpandedSize { get; set; }
        public object HeaderBorderStyle { get; set; } public object TextRenderingMode { get; set; }
    }
    public class UltraExpandableGroupBoxPanel : Panel { }
    public class UltraPopupControlContainer : Component
    {
        public UltraPopupControlContainer() { }
        public UltraPopupControlContainer(IContainer c) { c.Add(this); }
        public Control PopupControl { get; set; }
    }
}

namespace Infragistics.Win.Misc.CommonControls
{
    public class AnimationControl : PictureBox
    {
        public string FileName { get; set; } public object AutoCenter { get; set; } public object UseTimer { get; set; }
        /// <summary>
        /// Play and Stop have empty bodies, so no animation ever runs, unlike the Infragistics
        /// control, which plays the animation file.
        /// </summary>
        public void Play() { } public void Stop() { }
    }
}

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public new UIElementBorderStyle BorderStyle { get; set; }
        public event EventHandler ValueChanged;
        public event EventHandler AfterExitEditMode;
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); ValueChanged?.Invoke(this, e); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); AfterExitEditMode?.Invoke(this, e); }
        public object Value { get => Text; set => Text = value?.ToString(); }
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance NullTextAppearance { get; set; } = new Appearance();
        /// <summary>
        /// NullText is only stored, so an empty editor here shows nothing, where the Infragistics
        /// editor shows NullText in place of an empty value.
        /// </summary>
        public string NullText { get; set; } public object DisplayStyle { get; set; } public object TextRenderingMode { get; set; } public object ShowOverflowIndicator { get; set; }
    }
    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        bool initializing;
        void ISupportInitialize.BeginInit() { initializing = true; }
        void ISupportInitialize.EndInit() { initializing = false; }
        public new Infragistics.Win.DropDownStyle DropDownStyle { get => base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; set => base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        public class ItemsCollection : System.Collections.IEnumerable
        {
            readonly ComboBox c; internal ItemsCollection(ComboBox c) { this.c = c; }
            public int Count => c.Items.Count;
            public object this[int i] => c.Items[i];
            public ValueListItem Add(object dataValue, string displayText) { var i = new ValueListItem(dataValue, displayText); c.Items.Add(i); return i; }
            public void AddRange(object[] items) => c.Items.AddRange(items);
            public void Clear() => c.Items.Clear();
            public System.Collections.IEnumerator GetEnumerator() => c.Items.GetEnumerator();
        }
        public UltraComboEditor() { Items = new ItemsCollection(this); }
        public new ItemsCollection Items { get; }
        public event EventHandler SelectionChanged;
        public event CancelEventHandler BeforeDropDown;
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); if (!initializing) SelectionChanged?.Invoke(this, e); }
        /// <summary>
        /// Setting Cancel in a BeforeDropDown handler has no effect here and the list always opens,
        /// whereas the Infragistics editor keeps the list closed when a handler cancels.
        /// </summary>
        protected override void OnDropDown(EventArgs e) { BeforeDropDown?.Invoke(this, new CancelEventArgs()); base.OnDropDown(e); }
        public new object BorderStyle { get; set; } public string NullText { get; set; }
    }
    public class UltraNumericEditor : NumericUpDown
    {
        public UltraNumericEditor() { Maximum = int.MaxValue; }
        public new object Value { get => base.Value; set => base.Value = Convert.ToDecimal(value); }
        public object MinValue { get => Minimum; set => Minimum = Convert.ToDecimal(value); }
        public object MaxValue { get => Maximum; set => Maximum = Convert.ToDecimal(value); }
        public Appearance Appearance { get; set; } = new Appearance(); public object PromptChar { get; set; } public object DisplayStyle { get; set; } public object SpinButtonDisplayStyle { get; set; }
    }
    public class UltraCheckEditor : CheckBox
    {
        public new Appearance Appearance { get; set; } = new Appearance();
        public event CancelEventHandler BeforeCheckStateChanged;
        protected override void OnClick(EventArgs e) { var a = new CancelEventArgs(); BeforeCheckStateChanged?.Invoke(this, a); if (!a.Cancel) base.OnClick(e); }
        public object TextRenderingMode { get; set; } public object BackColorInternal { get; set; } public object UseOsThemes { get; set; } public object GlyphStyle { get; set; }
    }
    public class UltraPictureBox : PictureBox
    {
        public new Size Padding { get => new Size(base.Padding.Left, base.Padding.Top); set => base.Padding = new Padding(value.Width, value.Height, value.Width, value.Height); }
        public object BorderShadowColor { get; set; } public Appearance Appearance { get; set; } = new Appearance(); public object MaintainAspectRatio { get; set; }
        public object ScaleImage { get; set; } public object ImageTransparentColor { get; set; }
    }
    public class UltraOptionSet : FlowLayoutPanel, ISupportInitialize
    {
        bool initializing;
        void ISupportInitialize.BeginInit() { initializing = true; }
        // A choice set while the designer initialises is raised once its items are in, so handlers see the form's start state.
        void ISupportInitialize.EndInit() { initializing = false; if (idx >= 0) ValueChanged?.Invoke(this, EventArgs.Empty); }
        public new UIElementBorderStyle BorderStyle { get; set; }
        public class ItemsCollection : List<ValueListItem>
        {
            readonly UltraOptionSet o; internal ItemsCollection(UltraOptionSet o) { this.o = o; }
            public new void Add(ValueListItem i) { base.Add(i); o.Rebuild(); }
            public new void AddRange(IEnumerable<ValueListItem> items) { base.AddRange(items); o.Rebuild(); }
            public new void Clear() { base.Clear(); o.Rebuild(); }
        }
        int idx = -1;
        public UltraOptionSet() { Items = new ItemsCollection(this); }
        public ItemsCollection Items { get; }
        public event EventHandler ValueChanged;
        void Rebuild()
        {
            Controls.Clear();
            foreach (var i in Items) { var r = new RadioButton { Text = i.DisplayText, AutoSize = true, Tag = i }; r.CheckedChanged += (s, e) => { if (r.Checked) CheckedIndex = Items.IndexOf(i); }; Controls.Add(r); }
            if (idx >= Items.Count) idx = -1; Sync();
        }
        void Sync() { for (int n = 0; n < Controls.Count; n++) ((RadioButton)Controls[n]).Checked = n == idx; }
        public int CheckedIndex { get => idx; set { if (idx == value) return; idx = value; Sync(); if (!initializing) ValueChanged?.Invoke(this, EventArgs.Empty); } }
        public ValueListItem CheckedItem { get => idx >= 0 && idx < Items.Count ? Items[idx] : null; set => CheckedIndex = Items.IndexOf(value); }
        public object Value { get => CheckedItem?.DataValue; set => CheckedIndex = Items.FindIndex(i => Equals(i.DataValue, value) || Equals(i.DataValue?.ToString(), value?.ToString())); }
        public object TextRenderingMode { get; set; } public Appearance Appearance { get; set; } = new Appearance(); public object ItemSpacingHorizontal { get; set; }
        public object ItemSpacingVertical { get; set; } public object UseOsThemes { get; set; }
    }
}

