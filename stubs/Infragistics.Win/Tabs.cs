// Stand-in for the Infragistics WinForms suite (tabs, explorer bar, toolbars, status bar, chart): thin WinForms subclasses with the members this suite uses.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.StandIn;

namespace Infragistics.Win.UltraWinTabControl
{
    public class UltraTab : IKeyed
    {
        internal UltraTabControl Owner;
        UltraTabPageControl page; string text; bool visible = true;
        public UltraTab() { }
        public UltraTab(bool b) { }
        public string Key { get; set; }
        public object Tag { get; set; }
        public UltraTabPageControl TabPage { get => page; set { page = value; if (value != null) { value.Tab = this; value.Text = text; } } }
        public string Text { get => text; set { text = value; if (page != null) page.Text = value; } }
        public bool Visible { get => visible; set { visible = value; Owner?.SyncPages(); } }
        public int Index => Owner?.Tabs.IndexOf(this) ?? -1;
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        public Appearance ActiveAppearance { get; set; } = new Appearance(); public object AllowMoving { get; set; }
    }

    public class UltraTabPageControl : TabPage { public UltraTab Tab { get; internal set; } }
    public class UltraTabSharedControlsPage : Panel { }

    public class UltraTabsCollection : KeyedList<UltraTab>
    {
        readonly UltraTabControl o; internal UltraTabsCollection(UltraTabControl o) { this.o = o; }
        protected override void InsertItem(int i, UltraTab t) { t.Owner = o; base.InsertItem(i, t); o.SyncPages(); }
    }

    public class UltraTabControl : TabControl, ISupportInitialize
    {
        bool initializing;
        void ISupportInitialize.BeginInit() { initializing = true; }
        void ISupportInitialize.EndInit() { initializing = false; }
        class Pages : ControlCollection
        {
            readonly UltraTabControl o; public Pages(UltraTabControl o) : base(o) { this.o = o; }
            public override void Add(Control c) { if (c is UltraTabSharedControlsPage p) o.SharedControlsPage = p; else base.Add(c); }
        }
        UltraTabSharedControlsPage shared;
        public UltraTabControl() { Tabs = new UltraTabsCollection(this); }
        protected override Control.ControlCollection CreateControlsInstance() => new Pages(this);
        public UltraTabsCollection Tabs { get; }
        public UltraTabSharedControlsPage SharedControlsPage { get => shared; set { shared = value; if (value != null) value.Dock = DockStyle.Fill; MoveShared(); } }
        public Control.ControlCollection SharedControls => (shared ?? (SharedControlsPage = new UltraTabSharedControlsPage())).Controls;
        public new UltraTab SelectedTab { get => (base.SelectedTab as UltraTabPageControl)?.Tab; set { if (value?.TabPage != null) base.SelectedTab = value.TabPage; } }
        public void PerformAction(UltraTabControlAction a) { if (SelectedIndex < TabCount - 1) SelectedIndex++; }
        internal void SyncPages()
        {
            var sel = base.SelectedTab;
            SuspendLayout(); TabPages.Clear();
            foreach (var t in Tabs) if (t.Visible && t.TabPage != null) TabPages.Add(t.TabPage);
            if (sel != null && TabPages.Contains(sel)) base.SelectedTab = sel;
            ResumeLayout(); MoveShared();
        }
        protected override void OnCreateControl() { base.OnCreateControl(); MoveShared(); }
        void MoveShared() { if (shared != null && base.SelectedTab != null) { shared.Parent = base.SelectedTab; shared.SendToBack(); } }
        public event EventHandler<SelectedTabChangedEventArgs> SelectedTabChanged;
        public event EventHandler<SelectedTabChangingEventArgs> SelectedTabChanging;
        public event EventHandler<ActiveTabChangedEventArgs> ActiveTabChanged;
        public event EventHandler<ActiveTabChangingEventArgs> ActiveTabChanging;
        protected override void OnSelecting(TabControlCancelEventArgs e)
        {
            base.OnSelecting(e);
            var t = (e.TabPage as UltraTabPageControl)?.Tab;
            var a = new SelectedTabChangingEventArgs(t); SelectedTabChanging?.Invoke(this, a);
            var b = new ActiveTabChangingEventArgs(t); ActiveTabChanging?.Invoke(this, b);
            e.Cancel |= a.Cancel || b.Cancel;
        }
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e); MoveShared();
            if (initializing) return;
            SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(SelectedTab));
            ActiveTabChanged?.Invoke(this, new ActiveTabChangedEventArgs(SelectedTab));
        }
        public new Appearance Appearance { get; set; } = new Appearance();
        public object TextRenderingMode { get; set; } public Appearance ActiveTabAppearance { get; set; } = new Appearance(); public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        object style;
        public object Style { get => style; set { style = value; PerformLayout(); } }
        // Both wizard styles lay the pages over the whole control (the designers record pages at y 0, full height).
        public override Rectangle DisplayRectangle => UltraTabControlStyle.Wizard.Equals(style) || UltraTabControlStyle.WindowsVistaCalendar.Equals(style) ? ClientRectangle : base.DisplayRectangle;
        public object TabOrientation { get; set; } public object ViewStyle { get; set; } public Appearance SelectedTabAppearance { get; set; } = new Appearance();
        public object UseOsThemes { get; set; } public object BackColorInternal { get; set; } public object TabLayoutStyle { get; set; } public object TabPageMargins { get; } = new Bag();
        public object InterTabSpacing { get; set; } public object ScrollButtons { get; set; } public object ScrollTrackExtent { get; set; } public object ShowPartialTabs { get; set; }
        public object ShowTabListButton { get; set; } public object TabPadding { get; set; } public object TextOrientation { get; set; }
    }

    public class SelectedTabChangedEventArgs : EventArgs { public SelectedTabChangedEventArgs(UltraTab t) { Tab = t; } public UltraTab Tab { get; } }
    public class SelectedTabChangingEventArgs : CancelEventArgs { public SelectedTabChangingEventArgs(UltraTab t) { Tab = t; } public UltraTab Tab { get; } }
    public class ActiveTabChangedEventArgs : EventArgs { public ActiveTabChangedEventArgs(UltraTab t) { Tab = t; } public UltraTab Tab { get; } }
    public class ActiveTabChangingEventArgs : CancelEventArgs { public ActiveTabChangingEventArgs(UltraTab t) { Tab = t; } public UltraTab Tab { get; } }
}

namespace Infragistics.Win.UltraWinExplorerBar
{
    public class UltraExplorerBarItem : IKeyed
    {
        public UltraExplorerBarItem() { }
        public UltraExplorerBarItem(string key) { Key = key; }
        public string Key { get; set; }
        internal LinkLabel Label; string text;
        public string Text { get => text; set { text = value; if (Label != null) Label.Text = value ?? Key; } }
        public string ToolTipText { get; set; }
        /// <summary>
        /// ToolTipText and Checked are only stored. No tooltip or check state is shown for an item
        /// in this stub, unlike the library.
        /// </summary>
        public bool Checked { get; set; }
        public object Settings { get; } = new Bag();
    }

    public class UltraExplorerBarGroup : IKeyed
    {
        internal UltraExplorerBar Owner;
        bool expanded = true, enabled = true;
        public UltraExplorerBarGroup() { }
        public UltraExplorerBarGroup(string key) { Key = key; }
        public string Key { get; set; }
        public string Text { get; set; }
        public UltraExplorerBarContainerControl Container { get; set; }
        /// <summary>
        /// A plain list, so adding items does not redraw the bar. New items appear only at the next
        /// Rebuild, which runs when a group is added or a group's Expanded or Enabled changes. The
        /// library shows new items at once.
        /// </summary>
        public KeyedList<UltraExplorerBarItem> Items { get; } = new KeyedList<UltraExplorerBarItem>();
        public bool Expanded { get => expanded; set { expanded = value; Owner?.Rebuild(); } }
        public bool Enabled { get => enabled; set { enabled = value; Owner?.Rebuild(); } }
        public object Settings { get; } = new Bag(); public object ItemSettings { get; } = new Bag();
    }

    public class UltraExplorerBarContainerControl : Panel { }

    public class GroupsCollection : KeyedList<UltraExplorerBarGroup>
    {
        readonly UltraExplorerBar o; internal GroupsCollection(UltraExplorerBar o) { this.o = o; }
        protected override void InsertItem(int i, UltraExplorerBarGroup g) { g.Owner = o; base.InsertItem(i, g); o.Rebuild(); }
        public void CollapseAll() { foreach (var g in this) g.Expanded = false; }
    }

    public class UltraExplorerBar : FlowLayoutPanel, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public new UIElementBorderStyle BorderStyle { get; set; }
        public UltraExplorerBar() { Groups = new GroupsCollection(this); FlowDirection = FlowDirection.TopDown; WrapContents = false; AutoScroll = true; }
        public GroupsCollection Groups { get; }
        public event EventHandler<ItemEventArgs> ItemClick;
        public event EventHandler<CancelableGroupEventArgs> GroupExpanding;
        public event EventHandler<CancelableGroupEventArgs> GroupCollapsing;
        /// <summary>
        /// Never raised by this stub; the library raises it before showing the bar's context menu.
        /// </summary>
        public event EventHandler<CancelableContextMenuInitializingEventArgs> ContextMenuInitializing;
        internal void Rebuild()
        {
            SuspendLayout(); Controls.Clear();
            foreach (var g in Groups)
            {
                var h = new Button { Text = g.Text, Enabled = g.Enabled, Width = Width - 8, FlatStyle = FlatStyle.Flat, TextAlign = ContentAlignment.MiddleLeft };
                h.Click += (s, e) => { var a = new CancelableGroupEventArgs(g); (g.Expanded ? GroupCollapsing : GroupExpanding)?.Invoke(this, a); if (!a.Cancel) g.Expanded = !g.Expanded; };
                Controls.Add(h);
                if (!g.Expanded) continue;
                foreach (var i in g.Items)
                {
                    var l = i.Label = new LinkLabel { Text = i.Text ?? i.Key, AutoSize = true, Enabled = g.Enabled };
                    l.LinkClicked += (s, e) => ItemClick?.Invoke(this, new ItemEventArgs(i));
                    Controls.Add(l);
                }
                if (g.Container != null) { g.Container.Width = Width - 8; Controls.Add(g.Container); }
            }
            ResumeLayout();
        }
        public object GroupSettings { get; } = new Bag(); public object ItemSettings { get; } = new Bag(); public object Margins { get; } = new Bag();
        public object UseOsThemes { get; set; } public Appearance Appearance { get; set; } = new Appearance(); public object NavigationMaxGroupHeaders { get; set; }
        public object ScrollBarLook { get; set; } public object TextRenderingMode { get; set; } public object ViewStyle { get; set; } public object AcceptsFocus { get; set; }
        public object ColumnSpacing { get; set; } public object GroupSpacing { get; set; } public object NavigationAllowGroupReorder { get; set; }
        public object NavigationCurrentGroupAreaHeaderVisible { get; set; } public object Scrollbars { get; set; } public object UseAppStyling { get; set; } public object UseFlatMode { get; set; }
    }

    public class CancelableContextMenuInitializingEventArgs : CancelEventArgs { }
    public class CancelableGroupEventArgs : CancelEventArgs { public CancelableGroupEventArgs(UltraExplorerBarGroup g) { Group = g; } public UltraExplorerBarGroup Group { get; } }
    public class ItemEventArgs : EventArgs { public ItemEventArgs(UltraExplorerBarItem i) { Item = i; } public UltraExplorerBarItem Item { get; } }
}

namespace Infragistics.Win.UltraWinToolbars
{
    public class ToolPropsBase : Bag
    {
        internal event Action Changed;
        string caption; bool visible = true, enabled = true;
        public string Caption { get => caption; set { caption = value; Changed?.Invoke(); } }
        public bool Visible { get => visible; set { visible = value; Changed?.Invoke(); } }
        public bool Enabled { get => enabled; set { enabled = value; Changed?.Invoke(); } }
    }

    public class ToolBase : IKeyed
    {
        public ToolBase(string key) { Key = key; }
        public string Key { get; }
        public object SharedProps { get; internal set; } = new ToolPropsBase();
        internal ToolPropsBase Props => (ToolPropsBase)SharedProps;
    }
    public class ButtonTool : ToolBase { public ButtonTool(string key) : base(key) { } }
    public class TextBoxTool : ToolBase { public TextBoxTool(string key) : base(key) { } }

    public class UltraToolbar : IKeyed
    {
        public UltraToolbar(string key) { Key = key; }
        public string Key { get; }
        public string Text { get; set; }
        public KeyedList<ToolBase> NonInheritedTools { get; } = new KeyedList<ToolBase>();
        public object Settings { get; } = new Bag();
        public object DockedColumn { get; set; } public object DockedRow { get; set; } public object ShowInToolbarList { get; set; }
        public object FloatingLocation { get; set; } public object FloatingSize { get; set; }
    }

    public class UltraToolbarsDockArea : ToolStrip
    {
        UltraToolbarsManager m;
        public DockedPosition DockedPosition { get; set; }
        public UltraToolbarsManager ToolbarsManager { get => m; set { m = value; m.Areas.Add(this); } }
        internal void Build()
        {
            Items.Clear();
            // Only an area docked at Top shows tools, and it takes every tool of every toolbar.
            // Other areas are hidden, whereas the library docks each toolbar in its own area.
            if (DockedPosition != DockedPosition.Top) { Visible = false; return; }
            foreach (var bar in m.Toolbars) foreach (var t in bar.NonInheritedTools)
            {
                var shared = m.Tools[t.Key] ?? t;
                var p = shared.Props;
                ToolStripItem b = shared is TextBoxTool ? (ToolStripItem)new ToolStripTextBox() : new ToolStripButton();
                void sync() { b.Text = p.Caption ?? t.Key; b.Visible = p.Visible; b.Enabled = p.Enabled; }
                sync(); p.Changed += sync;
                b.Click += (s, e) => m.OnToolClick(shared);
                Items.Add(b);
            }
        }
    }

    public class UltraToolbarsManager : Component, ISupportInitialize
    {
        internal readonly List<UltraToolbarsDockArea> Areas = new List<UltraToolbarsDockArea>();
        public UltraToolbarsManager() { }
        public UltraToolbarsManager(IContainer c) { c.Add(this); }
        public KeyedList<ToolBase> Tools { get; } = new KeyedList<ToolBase>();
        public KeyedList<UltraToolbar> Toolbars { get; } = new KeyedList<UltraToolbar>();
        public event EventHandler<ToolClickEventArgs> ToolClick;
        internal void OnToolClick(ToolBase t) => ToolClick?.Invoke(this, new ToolClickEventArgs(t));
        void ISupportInitialize.BeginInit() { }
        /// <summary>
        /// Buttons are built only here, so tools or toolbars added after EndInit never appear,
        /// unlike the library. Before building, each toolbar entry takes the SharedProps of the
        /// manager tool with the same key, so a later caption, Visible or Enabled change on that
        /// tool updates its button.
        /// </summary>
        void ISupportInitialize.EndInit()
        {
            foreach (var t in Toolbars.SelectMany(b => b.NonInheritedTools)) { var s = Tools[t.Key]; if (s != null) t.SharedProps = s.SharedProps; }
            foreach (var a in Areas) a.Build();
        }
        public object ToolbarSettings { get; } = new Bag(); public object MenuSettings { get; } = new Bag();
        public object DesignerFlags { get; set; } public Control DockWithinContainer { get; set; } public object LockToolbars { get; set; } public object MdiMergeable { get; set; }
        public object MenuAnimationStyle { get; set; } public object RightAlignedMenus { get; set; } public object RuntimeCustomizationOptions { get; set; }
        public object ShowFullMenusDelay { get; set; } public object ShowQuickCustomizeButton { get; set; } public object Style { get; set; } public object TransitionAreas { get; set; }
        public object UseFlatMode { get; set; } public object UseOsThemes { get; set; } public object Visible { get; set; }
    }

    public class ToolClickEventArgs : EventArgs { public ToolClickEventArgs(ToolBase t) { Tool = t; } public ToolBase Tool { get; } }
}

namespace Infragistics.Win.UltraWinStatusBar
{
    public class UltraStatusPanel : IKeyed
    {
        internal readonly ToolStripStatusLabel L = new ToolStripStatusLabel();
        public string Key { get; set; }
        public string Text { get => L.Text; set => L.Text = value; }
        public bool Visible { get => L.Visible; set => L.Visible = value; }
        /// <summary>
        /// Setting Width turns auto-size off for the label. SizingMode, such as Spring, and Style,
        /// such as ProgressBar, are stored but not applied, unlike the library.
        /// </summary>
        public int Width { get => L.Width; set { L.AutoSize = false; L.Width = value; } }
        public string ToolTipText { get => L.ToolTipText; set => L.ToolTipText = value; }
        public object SizingMode { get; set; } public object Style { get; set; } public Appearance Appearance { get; set; } = new Appearance();
        public object ProgressBarInfo { get; } = new Bag();
    }

    public class PanelsCollection : KeyedList<UltraStatusPanel>
    {
        readonly StatusStrip s; internal PanelsCollection(StatusStrip s) { this.s = s; }
        protected override void InsertItem(int i, UltraStatusPanel p) { base.InsertItem(i, p); s.Items.Add(p.L); }
    }

    public class PanelEventArgs : EventArgs { public PanelEventArgs(UltraStatusPanel p) { Panel = p; } public UltraStatusPanel Panel { get; } }

    public class UltraStatusBar : StatusStrip
    {
        public UltraStatusBar() { Panels = new PanelsCollection(this); }
        public PanelsCollection Panels { get; }
        public event EventHandler<PanelEventArgs> ButtonClick;
        /// <summary>
        /// Raised when any panel is clicked, not only panels whose Style is Button as in the
        /// library.
        /// </summary>
        protected override void OnItemClicked(ToolStripItemClickedEventArgs e) { base.OnItemClicked(e); var p = Panels.FirstOrDefault(x => x.L == e.ClickedItem); if (p != null) ButtonClick?.Invoke(this, new PanelEventArgs(p)); }
        public object SizeGripVisible { get; set; }
        public Appearance Appearance { get; set; } = new Appearance(); public object TextRenderingMode { get; set; } public object UseOsThemes { get; set; } public object ViewStyle { get; set; }
    }
}

namespace Infragistics.Win.UltraWinChart
{
    public class UltraChart : Control, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public object Axis { get; } = new Bag(); public object Legend { get; } = new Bag(); public object TitleBottom { get; } = new Bag(); public object TitleTop { get; } = new Bag();
        public object Border { get; } = new Bag(); public object PieChart { get; set; } = new Bag(); public object Tooltips { get; } = new Bag(); public object ColorModel { get; } = new Bag();
        public object Data { get; } = new Bag(); public object Effects { get; } = new Bag(); public object Transform3D { get; set; } = new Bag();
        public object DataSource { get; set; } public object ChartType { get; set; } public object EmptyChartText { get; set; } public object SmoothingMode { get; set; }
        public object AcceptsFocus { get; set; } public object AutoSizeMode { get; set; }
        /// <summary>
        /// The control draws nothing, so DataBind only repaints a blank area, and ChartDrawItem is
        /// never raised, unlike the library's chart, which renders its data.
        /// </summary>
        public void DataBind() => Invalidate();
        public event EventHandler<Infragistics.UltraChart.Shared.Events.ChartDrawItemEventArgs> ChartDrawItem;
    }
}

namespace Infragistics.UltraChart.Resources.Appearance
{
    public class View3DAppearance { public object Perspective { get; set; } public object Scale { get; set; } public object XRotation { get; set; } public object Outline { get; set; } }
    public class PieChartAppearance
    {
        public object Labels { get; } = new Bag(); public object BreakAllSlices { get; set; } public object BreakDistancePercentage { get; set; } public object OthersCategoryPercent { get; set; }
        public object PieThickness { get; set; } public object RadiusFactor { get; set; } public object StartAngle { get; set; } public object ShowConcentricLegend { get; set; }
    }
    public class PaintElement { public object ElementType { get; set; } public object Fill { get; set; } }
    public class GradientEffect { }
}

namespace Infragistics.UltraChart.Shared.Events
{
    public class ChartDrawItemEventArgs : EventArgs { public bool HasData { get; set; } public object Primitive { get; set; } }
}
