// Stand-in for the Infragistics WinForms suite (tree and list view): TreeView and ListView subclasses with the members this suite uses.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.StandIn;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Makes the WinForms TreeView and ListView stand in for the Infragistics tree and list view.
    /// Nodes, items and groups live in the base controls. The Infragistics-style collections and
    /// events are thin adapters that read from and write to those controls. Many style settings are
    /// plain properties that are stored and change nothing on screen.
    /// </summary>
    public class Override
    {
        public Appearance NodeAppearance { get; set; } = new Appearance();
        public object NodeStyle { get; set; } public object Sort { get; set; } public object AllowCopy { get; set; } public object AllowCut { get; set; }
        public object AllowDelete { get; set; } public object AllowPaste { get; set; } public object SelectionType { get; set; } public object ShowColumns { get; set; }
        public object ShowExpansionIndicator { get; set; } public object Multiline { get; set; }
    }

    public class NodeEnumerator : Enumerator<UltraTreeNode> { internal NodeEnumerator(IEnumerable<UltraTreeNode> l) : base(l) { } }

    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        readonly TreeNodeCollection n; internal TreeNodesCollection(TreeNodeCollection n, UltraTreeNode parent = null) { this.n = n; ParentNode = parent; }
        public UltraTreeNode ParentNode { get; }
        public IEnumerable<UltraTreeNode> All => this.SelectMany(x => new[] { x }.Concat(x.Nodes.All));
        public void Dispose() { }
        public int Count => n.Count;
        public UltraTreeNode this[int i] => (UltraTreeNode)n[i];
        public UltraTreeNode this[string key] => (UltraTreeNode)n[key];
        public UltraTreeNode Add() => Add(new UltraTreeNode());
        public UltraTreeNode Add(string key) => Add(new UltraTreeNode(key, key));
        public UltraTreeNode Add(string key, string text) => Add(new UltraTreeNode(key, text));
        public UltraTreeNode Add(UltraTreeNode node) { n.Add(node); return node; }
        public UltraTreeNode Add(object node) => Add((UltraTreeNode)node);
        public void AddRange(UltraTreeNode[] nodes) => n.AddRange(nodes);
        public void Remove(UltraTreeNode node) => n.Remove(node);
        public void Clear() => n.Clear();
        public NodeEnumerator GetEnumerator() => new NodeEnumerator(n.Cast<UltraTreeNode>());
        IEnumerator<UltraTreeNode> IEnumerable<UltraTreeNode>.GetEnumerator() => GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class SelectedNodesCollection : List<UltraTreeNode> { }

    public class UltraTreeNode : TreeNode
    {
        public UltraTreeNode() { }
        public UltraTreeNode(string key) { Name = key; }
        public UltraTreeNode(string key, string text) : base(text) { Name = key; }
        public string Key { get => Name; set => Name = value; }
        public new TreeNodesCollection Nodes => new TreeNodesCollection(base.Nodes, this);
        public new UltraTreeNode Parent => base.Parent as UltraTreeNode;
        /// <summary>
        /// Setting Indeterminate counts as checked, and reading never gives Indeterminate. In
        /// Infragistics, CheckedState keeps all three states.
        /// </summary>
        public CheckState CheckedState { get => Checked ? CheckState.Checked : CheckState.Unchecked; set => Checked = value != CheckState.Unchecked; }
        public bool Expanded { get => IsExpanded; set { if (value) Expand(); else Collapse(); } }
        public bool HasNodes => base.Nodes.Count > 0;
        /// <summary>
        /// Enabled and Visible are only stored here, so the node stays shown whatever they hold. In
        /// Infragistics, setting Visible to false hides the node.
        /// </summary>
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public List<object> LeftImages { get; } = new List<object>();
        public Override Override { get; set; } = new Override();
        public override object Clone()
        {
            var c = (UltraTreeNode)Activator.CreateInstance(GetType(), true);
            c.Text = Text; c.Name = Name; c.Tag = Tag; c.Checked = Checked; c.LeftImages.AddRange(LeftImages);
            foreach (UltraTreeNode k in base.Nodes) c.Nodes.Add((UltraTreeNode)k.Clone());
            return c;
        }
    }

    public class UltraTreeNodeColumn : IKeyed { public string Key { get; set; } }
    public class UltraTreeColumnSet : IKeyed { public string Key { get; set; } public KeyedList<UltraTreeNodeColumn> Columns { get; } = new KeyedList<UltraTreeNodeColumn>(); }

    public class NodeEventArgs : EventArgs { public NodeEventArgs(UltraTreeNode n) { TreeNode = n; } public UltraTreeNode TreeNode { get; } }
    public class CancelableNodeEventArgs : CancelEventArgs { public CancelableNodeEventArgs(UltraTreeNode n) { TreeNode = n; } public UltraTreeNode TreeNode { get; } }
    public class SelectEventArgs : EventArgs { public SelectEventArgs(SelectedNodesCollection s) { NewSelections = s; } public SelectedNodesCollection NewSelections { get; } }

    public class UltraTree : TreeView, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public new UIElementBorderStyle BorderStyle { get; set; }
        EventHandler<NodeEventArgs> afterCheck;
        public new TreeNodesCollection Nodes => new TreeNodesCollection(base.Nodes);
        /// <summary>
        /// This holds at most one node, the base SelectedNode. In Infragistics, it can hold several
        /// nodes when Override.SelectionType allows extended selection, and this stub never reads
        /// that setting.
        /// </summary>
        public SelectedNodesCollection SelectedNodes { get { var s = new SelectedNodesCollection(); if (SelectedNode is UltraTreeNode n) s.Add(n); return s; } }
        public Override Override { get; set; } = new Override();
        public object ImageTransparentColor { get; set; } public object NodeConnectorColor { get; set; } public object ColumnSettings { get; } = new Bag(); public object UseFlatMode { get; set; }
        public new event EventHandler<SelectEventArgs> AfterSelect;
        public new event EventHandler<CancelableNodeEventArgs> BeforeExpand;
        public new event EventHandler<NodeEventArgs> AfterExpand;
        /// <summary>
        /// Adding a handler turns on check boxes for every node in the tree. Infragistics instead
        /// shows check boxes through NodeStyle in Override, which this stub stores but never reads.
        /// </summary>
        public new event EventHandler<NodeEventArgs> AfterCheck { add { afterCheck += value; CheckBoxes = true; } remove { afterCheck -= value; } }
        protected override void OnAfterSelect(TreeViewEventArgs e) { base.OnAfterSelect(e); AfterSelect?.Invoke(this, new SelectEventArgs(SelectedNodes)); }
        protected override void OnBeforeExpand(TreeViewCancelEventArgs e) { base.OnBeforeExpand(e); var a = new CancelableNodeEventArgs(e.Node as UltraTreeNode); BeforeExpand?.Invoke(this, a); e.Cancel = a.Cancel; }
        protected override void OnAfterExpand(TreeViewEventArgs e) { base.OnAfterExpand(e); AfterExpand?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode)); }
        protected override void OnAfterCheck(TreeViewEventArgs e) { base.OnAfterCheck(e); afterCheck?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode)); }
    }
}

namespace Infragistics.Win.UltraWinListView
{
    public class UltraListViewColumnBase : IKeyed
    {
        internal UltraListView Owner;
        string text;
        public string Key { get; set; }
        public string Text { get => text ?? Key; set { text = value; Owner?.SyncColumns(); } }
        public int Width { get; set; } = 100;
        public DefaultableBoolean VisibleInDetailsView { get; set; }
        public Type DataType { get; set; }
        public string Format { get; set; }
        public object VisiblePositionInDetailsView { get; set; } public object AllowMoving { get; set; } public object AllowSizing { get; set; } public object ShowSortIndicators { get; set; }
        public object NullText { get; set; } public object Sorting { get; set; } public object AllowSorting { get; set; }
        public Appearance HeaderAppearance { get; set; } = new Appearance();
    }
    public class UltraListViewMainColumn : UltraListViewColumnBase { public Appearance ItemAppearance { get; set; } = new Appearance(); }
    public class UltraListViewSubItemColumn : UltraListViewColumnBase
    {
        public UltraListViewSubItemColumn() { }
        public UltraListViewSubItemColumn(string key) { Key = key; }
        public Appearance SubItemAppearance { get; set; } = new Appearance();
    }

    public class SubItemColumnsCollection : KeyedList<UltraListViewSubItemColumn>
    {
        readonly UltraListView o; internal SubItemColumnsCollection(UltraListView o) { this.o = o; }
        protected override void InsertItem(int i, UltraListViewSubItemColumn c) { c.Owner = o; base.InsertItem(i, c); o.SyncColumns(); }
    }

    public class UltraListViewSubItem
    {
        readonly UltraListViewItem i; readonly string key; internal UltraListViewSubItem(UltraListViewItem i, string key) { this.i = i; this.key = key; }
        public object Value { get { i.Values.TryGetValue(key, out var v); return v; } set { i.Values[key] = value; i.Sync(); } }
        public string Text => Value?.ToString() ?? "";
    }

    public class UltraListViewSubItemsCollection
    {
        readonly UltraListViewItem i; internal UltraListViewSubItemsCollection(UltraListViewItem i) { this.i = i; }
        public UltraListViewSubItem this[string key] => new UltraListViewSubItem(i, key);
        public UltraListViewSubItem this[int index] => new UltraListViewSubItem(i, (i.ListView as UltraListView)?.SubItemColumns[index].Key ?? index.ToString());
    }

    public class UltraListViewItem : ListViewItem
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        object value;
        public UltraListViewItem() { }
        public UltraListViewItem(string key, object[] subItemValues = null, Appearance appearance = null) { Name = key; Value = key; if (subItemValues != null) pending = subItemValues; }
        internal object[] pending;
        public string Key { get => Name; set => Name = value; }
        public object Value { get => value; set { this.value = value; Text = value?.ToString() ?? ""; } }
        public new UltraListViewSubItemsCollection SubItems => new UltraListViewSubItemsCollection(this);
        UltraListViewGroup group;
        public new UltraListViewGroup Group { get => group; set { group = value; base.Group = value?.G; } }
        public bool IsSelected => Selected;
        public bool Enabled { get; set; } = true;
        public Appearance Appearance { get; set; } = new Appearance();
        public override object Clone() { var c = new UltraListViewItem(Key) { Value = value, Tag = Tag }; foreach (var kv in Values) c.Values[kv.Key] = kv.Value; return c; }
        internal void Sync()
        {
            if (!(ListView is UltraListView lv)) return;
            if (pending != null) { for (int n = 0; n < pending.Length && n < lv.SubItemColumns.Count; n++) Values[lv.SubItemColumns[n].Key] = pending[n]; pending = null; }
            var cols = lv.SubItemColumns.Where(c => c.VisibleInDetailsView != DefaultableBoolean.False).ToList();
            while (base.SubItems.Count > cols.Count + 1) base.SubItems.RemoveAt(base.SubItems.Count - 1);
            for (int n = 0; n < cols.Count; n++)
            {
                Values.TryGetValue(cols[n].Key, out var v);
                var t = v == null ? "" : cols[n].Format != null && v is IFormattable f ? f.ToString(cols[n].Format, null) : v.ToString();
                if (base.SubItems.Count > n + 1) base.SubItems[n + 1].Text = t; else base.SubItems.Add(t);
            }
        }
    }

    public class UltraListViewGroup : IKeyed
    {
        internal readonly ListViewGroup G = new ListViewGroup();
        public UltraListViewGroup() { }
        public UltraListViewGroup(string key) { Key = Text = key; }
        public string Key { get => G.Name; set => G.Name = value; }
        public string Text { get => G.Header; set => G.Header = value; }
        public bool Enabled { get; set; } = true;
        /// <summary>
        /// Enabled, Expanded and Visible are only stored, and CollapseAll below only clears
        /// Expanded. Groups therefore stay open on screen, whereas Infragistics hides a collapsed
        /// group's items.
        /// </summary>
        public bool Expanded { get; set; } = true;
        public bool Visible { get; set; } = true;
    }

    public class UltraListViewGroupsCollection : KeyedList<UltraListViewGroup>
    {
        readonly UltraListView o; internal UltraListViewGroupsCollection(UltraListView o) { this.o = o; }
        public UltraListViewGroup Add(string key) => Add(key, key);
        public UltraListViewGroup Add(string key, string text) { var g = new UltraListViewGroup(key) { Text = text }; Add(g); return g; }
        protected override void InsertItem(int i, UltraListViewGroup g) { base.InsertItem(i, g); o.BaseGroups.Add(g.G); }
        protected override void ClearItems() { base.ClearItems(); o.BaseGroups.Clear(); }
        public void CollapseAll() { foreach (var g in this) g.Expanded = false; }
    }

    public class UltraListViewStateSpecificItemsCollectionBase : IEnumerable<UltraListViewItem>
    {
        internal Func<IEnumerable> Source;
        public int Count => Source().Cast<object>().Count();
        public UltraListViewItem this[int i] => (UltraListViewItem)Source().Cast<object>().ElementAt(i);
        public UltraListViewItemEnumerator GetEnumerator() => new UltraListViewItemEnumerator(Source().Cast<UltraListViewItem>());
        IEnumerator<UltraListViewItem> IEnumerable<UltraListViewItem>.GetEnumerator() => GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public class UltraListViewItemEnumerator : Enumerator<UltraListViewItem> { internal UltraListViewItemEnumerator(IEnumerable<UltraListViewItem> l) : base(l) { } }
    }

    public class UltraListViewSelectedItemsCollection : UltraListViewStateSpecificItemsCollectionBase
    {
        public void Add(UltraListViewItem i) => i.Selected = true;
        public void AddRange(IEnumerable<UltraListViewItem> items) { foreach (var i in items) i.Selected = true; }
        public void Clear() { foreach (var i in this.ToList()) i.Selected = false; }
    }
    public class UltraListViewCheckedItemsCollection : UltraListViewStateSpecificItemsCollectionBase { }

    public class UltraListViewItemsCollection : UltraListViewStateSpecificItemsCollectionBase
    {
        readonly UltraListView o; internal UltraListViewItemsCollection(UltraListView o) { this.o = o; Source = () => o.BaseItems; }
        public UltraListViewItem this[string key] => o.BaseItems.Cast<UltraListViewItem>().FirstOrDefault(x => x.Key == key);
        public UltraListViewItem Add(string key) => Add(key, key);
        public UltraListViewItem Add(string key, object value) => Add(new UltraListViewItem(key) { Value = value });
        public UltraListViewItem Add(UltraListViewItem i) { o.BaseItems.Add(i); i.Sync(); return i; }
        public UltraListViewItem Add(object i) => Add((UltraListViewItem)i);
        public void AddRange(UltraListViewItem[] items) { o.BeginUpdate(); foreach (var i in items) Add(i); o.EndUpdate(); }
        public void Remove(UltraListViewItem i) => o.BaseItems.Remove(i);
        public void RemoveAt(int index) => o.BaseItems.RemoveAt(index);
        public void Clear() => o.BaseItems.Clear();
        public bool Exists(string key) => this[key] != null;
    }

    public class UltraListView : ListView, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public new UIElementBorderStyle BorderStyle { get; set; }
        public UltraListView()
        {
            base.View = System.Windows.Forms.View.Details; FullRowSelect = true;
            MainColumn = new UltraListViewMainColumn { Owner = this, Key = "Main" };
            SubItemColumns = new SubItemColumnsCollection(this);
            Items = new UltraListViewItemsCollection(this);
            SelectedItems = new UltraListViewSelectedItemsCollection { Source = () => base.SelectedItems };
            CheckedItems = new UltraListViewCheckedItemsCollection { Source = () => base.CheckedItems };
            Groups = new UltraListViewGroupsCollection(this);
            SyncColumns();
        }
        internal ListViewItemCollection BaseItems => base.Items;
        internal ListViewGroupCollection BaseGroups => base.Groups;
        public UltraListViewMainColumn MainColumn { get; }
        public SubItemColumnsCollection SubItemColumns { get; }
        public new UltraListViewItemsCollection Items { get; }
        public new UltraListViewSelectedItemsCollection SelectedItems { get; }
        public new UltraListViewCheckedItemsCollection CheckedItems { get; }
        public new UltraListViewGroupsCollection Groups { get; }
        public UltraListViewItem ActiveItem { get => FocusedItem as UltraListViewItem; set => FocusedItem = value; }
        /// <summary>
        /// This value is only stored, and the base view stays at Details as set in the constructor.
        /// In Infragistics, View switches the list between its display styles.
        /// </summary>
        public new UltraListViewStyle View { get; set; } = UltraListViewStyle.Details;
        public UltraListViewItem ItemFromPoint(int x, int y, bool ignoreNonItemArea = false) => GetItemAt(x, y) as UltraListViewItem;
        public object ItemSettings { get; } = new Bag(); public object ViewSettingsDetails { get; } = new Bag(); public object ViewSettingsList { get; } = new Bag();
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance GroupAppearance { get; set; } = new Appearance();
        public object ScrollBarLook { get; } = new Bag(); public object UseFlatMode { get; set; }
        public event EventHandler<ItemSelectionChangedEventArgs> ItemSelectionChanged;
        public event EventHandler<ItemActivatedEventArgs> ItemActivated;
        public event EventHandler<ItemEnteringEditModeEventArgs> ItemEnteringEditMode;
        public event EventHandler<ItemEnteredEditModeEventArgs> ItemEnteredEditMode;
        public event EventHandler<ItemExitingEditModeEventArgs> ItemExitingEditMode;
        public event EventHandler<ItemExitedEditModeEventArgs> ItemExitedEditMode;
        protected override void OnBeforeLabelEdit(LabelEditEventArgs e) { base.OnBeforeLabelEdit(e); var a = new ItemEnteringEditModeEventArgs(); ItemEnteringEditMode?.Invoke(this, a); e.CancelEdit = a.Cancel; if (!a.Cancel) ItemEnteredEditMode?.Invoke(this, new ItemEnteredEditModeEventArgs()); }
        protected override void OnAfterLabelEdit(LabelEditEventArgs e)
        {
            base.OnAfterLabelEdit(e); var a = new ItemExitingEditModeEventArgs(); ItemExitingEditMode?.Invoke(this, a);
            if (a.Cancel || !a.ApplyChanges) e.CancelEdit = true; else if (e.Label != null && base.Items[e.Item] is UltraListViewItem i) i.Value = e.Label;
            ItemExitedEditMode?.Invoke(this, new ItemExitedEditModeEventArgs());
        }
        internal void SyncColumns()
        {
            Columns.Clear();
            Columns.Add(MainColumn.Text, MainColumn.Width);
            foreach (var c in SubItemColumns.Where(c => c.VisibleInDetailsView != DefaultableBoolean.False)) Columns.Add(c.Text, c.Width);
            foreach (UltraListViewItem i in base.Items) i.Sync();
        }
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); ItemSelectionChanged?.Invoke(this, new ItemSelectionChangedEventArgs(SelectedItems)); }
        protected override void OnItemActivate(EventArgs e) { base.OnItemActivate(e); ItemActivated?.Invoke(this, new ItemActivatedEventArgs(ActiveItem)); }
    }

    public class ItemSelectionChangedEventArgs : EventArgs { public ItemSelectionChangedEventArgs(UltraListViewSelectedItemsCollection s) { SelectedItems = s; } public UltraListViewSelectedItemsCollection SelectedItems { get; } }
    public class ItemActivatedEventArgs : EventArgs { public ItemActivatedEventArgs(UltraListViewItem i) { Item = i; } public UltraListViewItem Item { get; } }
    public class ItemEnteringEditModeEventArgs : CancelEventArgs { }
    public class ItemEnteredEditModeEventArgs : EventArgs { }
    public class ItemExitingEditModeEventArgs : CancelEventArgs { public bool ApplyChanges { get; set; } = true; }
    public class ItemExitedEditModeEventArgs : EventArgs { }
}
