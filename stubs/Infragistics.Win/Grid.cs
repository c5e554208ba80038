// Stand-in for the Infragistics WinForms suite (grid, data source, Excel export): a DataGridView subclass with the members this suite uses.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Infragistics.Win.StandIn;

namespace Infragistics.Win.UltraWinDataSource
{
    public class UltraDataColumn : IKeyed
    {
        internal readonly DataColumn Col;
        public UltraDataColumn(string key) { Col = new DataColumn(key, typeof(string)); }
        public string Key { get => Col.ColumnName; set => Col.ColumnName = value; }
        public Type DataType { get => Col.DataType; set => Col.DataType = value; }
        public object DefaultValue { get => Col.DefaultValue; set => Col.DefaultValue = value ?? DBNull.Value; }
    }

    public class UltraDataBand
    {
        internal readonly DataTable Table = new DataTable("Band 0");
        public UltraDataBand() { Columns = new ColumnsCollection(this); }
        public string Key { get => Table.TableName; set => Table.TableName = value; }
        public ColumnsCollection Columns { get; }
        public class ColumnsCollection : KeyedList<UltraDataColumn>
        {
            readonly UltraDataBand b; internal ColumnsCollection(UltraDataBand b) { this.b = b; }
            public UltraDataColumn Add(string key) { var c = new UltraDataColumn(key); Add(c); return c; }
            protected override void InsertItem(int i, UltraDataColumn c) { base.InsertItem(i, c); b.Table.Columns.Add(c.Col); }
            public UltraDataColumn Add(string key, Type type) { var c = new UltraDataColumn(key) { DataType = type }; Add(c); return c; }
        }
    }

    public class UltraDataRow
    {
        static readonly ConditionalWeakTable<DataRow, UltraDataRow> map = new ConditionalWeakTable<DataRow, UltraDataRow>();
        internal readonly DataRow Row;
        UltraDataRow(DataRow r) { Row = r; }
        internal static UltraDataRow For(DataRow r) => map.GetValue(r, x => new UltraDataRow(x));
        public object this[string key] { get => GetCellValue(key); set => SetCellValue(key, value); }
        public object GetCellValue(string key) => Row[key] is DBNull ? null : Row[key];
        /// <summary>
        /// fireNotifications is ignored, so the DataTable raises its change events either way,
        /// whereas the library skips notifications when it is false.
        /// </summary>
        public void SetCellValue(string key, object value, bool fireNotifications = true) => Row[key] = value ?? DBNull.Value;
    }

    public class UltraDataRowsCollection : IEnumerable
    {
        readonly DataTable t; internal UltraDataRowsCollection(DataTable t) { this.t = t; }
        public int Count => t.Rows.Count;
        public UltraDataRow this[int i] => UltraDataRow.For(t.Rows[i]);
        public UltraDataRow Add() { var r = t.NewRow(); t.Rows.Add(r); return UltraDataRow.For(r); }
        public void Remove(UltraDataRow r, bool fireNotifications = true) => t.Rows.Remove(r.Row);
        public void Clear() => t.Rows.Clear();
        public IEnumerator GetEnumerator() { foreach (DataRow r in t.Rows) yield return UltraDataRow.For(r); }
    }

    public class UltraDataSource : Component, IListSource, ISupportInitialize
    {
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
        public UltraDataSource() { Rows = new UltraDataRowsCollection(Band.Table); }
        public UltraDataSource(IContainer c) : this() { c.Add(this); }
        public void ResumeBindingNotifications(bool refresh) { }
        public UltraDataBand Band { get; } = new UltraDataBand();
        public UltraDataRowsCollection Rows { get; }
        bool IListSource.ContainsListCollection => false;
        IList IListSource.GetList() => Band.Table.DefaultView;
    }
}

namespace Infragistics.Win.UltraWinGrid
{
    public enum FilterComparisionOperator { Equals, DoesNotContain }
    public enum PerformAutoSizeType { VisibleRows }

    public class UltraGridLayout
    {
        readonly UltraGrid g;
        internal UltraGridLayout(UltraGrid g) { this.g = g; Bands = new BandsCollection(g); }
        public BandsCollection Bands { get; }
        public BandsCollection BandsSerializer => Bands;
        public object Override { get; } = new Bag(); public object AddNewBox { get; } = new Bag(); public object GroupByBox { get; } = new Bag();
        public Appearance Appearance { get; set; } = new Appearance(); public Appearance CaptionAppearance { get; set; } = new Appearance();
        public object ScrollStyle { get; set; } public object TabNavigation { get; set; } public object AutoFitStyle { get; set; } public object CaptionVisible { get; set; }
        public object ColumnChooserEnabled { get; set; } public object FixedHeaderOffImage { get; set; } public object FixedHeaderOnImage { get; set; } public object FixedRowOffImage { get; set; }
        public object FixedRowOnImage { get; set; } public object RowConnectorStyle { get; set; } public object ScrollBarLook { get; set; } public object ScrollBounds { get; set; }
        public object ViewStyle { get; set; } public object ViewStyleBand { get; set; }
        public void RefreshFilters() => g.ApplyFilters();
    }

    public class FilterConditionsCollection : List<KeyValuePair<FilterComparisionOperator, object>>
    {
        readonly UltraGrid g; internal FilterConditionsCollection(UltraGrid g) { this.g = g; }
        public void Add(FilterComparisionOperator op, object value) { Add(new KeyValuePair<FilterComparisionOperator, object>(op, value)); g.ApplyFilters(); }
        public new void Clear() { base.Clear(); g.ApplyFilters(); }
        /// <summary>
        /// Only two operators exist, whereas the library offers many, such as Contains or
        /// GreaterThan. Equals goes through Same, and any other operator is treated as
        /// DoesNotContain, with null turned into an empty string. Every condition must pass.
        /// Because every string contains the empty string, a DoesNotContain condition whose value
        /// is null fails for every row.
        /// </summary>
        internal bool Pass(object v) => TrueForAll(c => c.Key == FilterComparisionOperator.Equals ? Same(v, c.Value) : !(v?.ToString() ?? "").Contains(c.Value?.ToString() ?? ""));
        static bool Same(object a, object b)
        {
            if (a is DBNull) a = null;
            if (Equals(a, b) || Equals(a?.ToString(), b?.ToString())) return true;
            try { return (a is Enum || b is Enum) && a != null && b != null && Convert.ToInt64(a) == Convert.ToInt64(b); } catch (Exception) { return false; }
        }
    }

    public class ColumnFilter
    {
        internal ColumnFilter(string key, UltraGrid g) { Key = key; FilterConditions = new FilterConditionsCollection(g); }
        public string Key { get; }
        public FilterConditionsCollection FilterConditions { get; }
        public override string ToString() => Key + ": " + string.Join(" and ", FilterConditions.Select(c => c.Key + " " + c.Value));
    }

    public class ColumnFiltersCollection
    {
        readonly UltraGrid g; internal ColumnFiltersCollection(UltraGrid g) { this.g = g; }
        internal readonly Dictionary<string, ColumnFilter> All = new Dictionary<string, ColumnFilter>(StringComparer.OrdinalIgnoreCase);
        public ColumnFilter this[string key] { get { if (!All.TryGetValue(key, out var f)) All[key] = f = new ColumnFilter(key, g); return f; } }
        public void ClearAllFilters() { All.Clear(); g.ApplyFilters(); }
    }

    public class SortedColumnsCollection
    {
        readonly UltraGrid g; internal SortedColumnsCollection(UltraGrid g) { this.g = g; }
        UltraGridColumn last; bool desc;
        public void Clear() => last = null;
        /// <summary>
        /// Only the last column added is kept, so adding a second column replaces the first instead
        /// of sorting by both as the library does. groupBy is ignored, and Clear leaves the grid in
        /// its current order.
        /// </summary>
        public void Add(UltraGridColumn c, bool descending, bool groupBy = false) { last = c; desc = descending; RefreshSort(false); }
        public void RefreshSort(bool regroup) { var col = last?.Column; if (col != null) g.Sort(col, desc ? ListSortDirection.Descending : ListSortDirection.Ascending); }
    }

    public class BandsCollection : KeyedList<UltraGridBand>
    {
        readonly UltraGrid g; internal BandsCollection(UltraGrid g) { this.g = g; }
        /// <summary>
        /// An index past the end creates empty bands named "Band n" instead of failing, as the
        /// library's collection does for an index out of range.
        /// </summary>
        public new UltraGridBand this[int i] { get { while (Count <= i) Add(new UltraGridBand("Band " + Count, -1)); return base[i]; } }
        protected override void InsertItem(int i, UltraGridBand b) { b.Grid = g; base.InsertItem(i, b); }
    }

    public class UltraGridBand : IKeyed
    {
        internal UltraGrid Grid;
        public UltraGridBand(string key, int parentIndex) { Key = key; Columns = new ColumnsCollection(this); }
        public string Key { get; set; }
        public ColumnsCollection Columns { get; }
        public ColumnFiltersCollection ColumnFilters => Grid.Filters;
        public SortedColumnsCollection SortedColumns => Grid.Sorted;
        public object Override { get; } = new Bag();
        public class ColumnsCollection : KeyedList<UltraGridColumn>
        {
            readonly UltraGridBand b; internal ColumnsCollection(UltraGridBand b) { this.b = b; }
            /// <summary>
            /// An unknown key adds a new unbound column instead of throwing as the library does.
            /// Its settings take effect only once a grid column with that DataPropertyName or Name
            /// exists and Apply runs.
            /// </summary>
            public new UltraGridColumn this[string key] { get { var c = base[key]; if (c == null) { c = new UltraGridColumn(key); Add(c); } return c; } }
            protected override void InsertItem(int i, UltraGridColumn c) { c.Band = b; base.InsertItem(i, c); }
            public UltraGridColumn Add(string key) { var c = new UltraGridColumn(key); Add(c); return c; }
            public new ColumnEnumerator GetEnumerator() => new ColumnEnumerator(this);
        }
    }

    public class ColumnEnumerator : Enumerator<UltraGridColumn> { internal ColumnEnumerator(IEnumerable<UltraGridColumn> l) : base(l) { } }

    public class ColumnHeader
    {
        readonly UltraGridColumn c; internal ColumnHeader(UltraGridColumn c) { this.c = c; }
        string caption; int pos = -1;
        public string Caption { get => caption ?? c.Key; set { caption = value; c.Apply(); } }
        public int VisiblePosition { get => pos; set { pos = value; c.Apply(); } }
        public Appearance Appearance { get; set; } = new Appearance();
        public object Fixed { get; set; } public string ToolTipText { get; set; }
    }

    public class UltraGridColumn : IKeyed
    {
        internal UltraGridBand Band;
        bool hidden; int width;
        public UltraGridColumn(string key) { Key = key; Header = new ColumnHeader(this); }
        public string Key { get; }
        public ColumnHeader Header { get; }
        public bool Hidden { get => hidden; set { hidden = value; Apply(); } }
        public int Width { get => width; set { width = value; Apply(); } }
        public string Format { get; set; }
        public object Tag { get; set; }
        public bool IsBound => Column != null;
        public object CellDisplayStyle { get; set; } public object MinWidth { get; set; } public object MaxWidth { get; set; } public object AutoSizeMode { get; set; }
        public object AutoSizeEdit { get; set; } public object SortComparisonType { get; set; } public object Style { get; set; }
        public object EditorControl { get; set; } public object MaxValue { get; set; } public object MinValue { get; set; }
        public string NullText { get => nullText; set { nullText = value; Apply(); } }
        string nullText;
        public void PerformAutoResize(PerformAutoSizeType t = PerformAutoSizeType.VisibleRows) { var c = Column; c?.DataGridView.AutoResizeColumn(c.Index); }
        internal DataGridViewColumn Column => Band?.Grid?.Columns.Cast<DataGridViewColumn>().FirstOrDefault(x => string.Equals(x.DataPropertyName, Key, StringComparison.OrdinalIgnoreCase) || x.Name == Key);
        internal void Apply()
        {
            var col = Column; if (col == null) return;
            col.Visible = !hidden; col.HeaderText = Header.Caption;
            if (width > 0) col.Width = width;
            if (Format != null) col.DefaultCellStyle.Format = Format;
            if (nullText != null) col.DefaultCellStyle.NullValue = nullText;
            if (Header.VisiblePosition >= 0 && Header.VisiblePosition < col.DataGridView.Columns.Count) col.DisplayIndex = Header.VisiblePosition;
        }
    }

    public class UltraGridCell
    {
        readonly DataGridViewCell c; internal UltraGridCell(DataGridViewCell c) { this.c = c; }
        public object Value { get => c.Value is DBNull ? null : c.Value; set => c.Value = value; }
        public UltraGridColumn Column => ((UltraGrid)c.DataGridView).DisplayLayout.Bands[0].Columns[string.IsNullOrEmpty(c.OwningColumn.DataPropertyName) ? c.OwningColumn.Name : c.OwningColumn.DataPropertyName];
    }

    public class UltraGridRow
    {
        static readonly ConditionalWeakTable<DataGridViewRow, UltraGridRow> map = new ConditionalWeakTable<DataGridViewRow, UltraGridRow>();
        internal readonly DataGridViewRow R;
        UltraGridRow(DataGridViewRow r) { R = r; }
        internal static UltraGridRow For(DataGridViewRow r) => r == null ? null : map.GetValue(r, x => new UltraGridRow(x));
        public CellsCollection Cells => new CellsCollection(R);
        public int Index => R.Index;
        /// <summary>
        /// Gives the grid row index, not the position in the bound list as in the library, so after
        /// sorting it no longer names the same list item.
        /// </summary>
        public int ListIndex => R.Index;
        public object ListObject => R.DataBoundItem;
        public bool Selected { get => R.Selected; set => R.Selected = value; }
        public bool Hidden { get => !R.Visible; set => R.Visible = !value; }
        /// <summary>
        /// Rows hidden by code and rows filtered out both use Visible, so a row hidden through
        /// Hidden also reports as filtered out. The library keeps these two states apart.
        /// </summary>
        public bool IsFilteredOut => !R.Visible;
        public void Refresh(RefreshRow how = RefreshRow.ReloadData) => R.DataGridView?.InvalidateRow(R.Index);
        public class CellsCollection : IEnumerable
        {
            readonly DataGridViewRow r; internal CellsCollection(DataGridViewRow r) { this.r = r; }
            public UltraGridCell this[int i] => new UltraGridCell(r.Cells[i]);
            public UltraGridCell this[string key] => new UltraGridCell(r.Cells.Cast<DataGridViewCell>().First(c => string.Equals(c.OwningColumn.DataPropertyName, key, StringComparison.OrdinalIgnoreCase) || c.OwningColumn.Name == key));
            public int Count => r.Cells.Count;
            public IEnumerator GetEnumerator() { foreach (DataGridViewCell c in r.Cells) yield return new UltraGridCell(c); }
        }
    }

    public class RowsCollection : IEnumerable
    {
        readonly IList rows; protected readonly UltraGrid g; internal RowsCollection(IList rows, UltraGrid g) { this.rows = rows; this.g = g; }
        public int Count => rows.Count;
        public UltraGridRow this[int i] => UltraGridRow.For((DataGridViewRow)rows[i]);
        public IEnumerator GetEnumerator() { foreach (DataGridViewRow r in rows) if (!r.IsNewRow) yield return UltraGridRow.For(r); }
        public ColumnFiltersCollection ColumnFilters => g.Filters;
        public void ExpandAll(bool recursive) { }
        public UltraGridRow[] GetFilteredInNonGroupByRows() => this.Cast<UltraGridRow>().Where(r => !r.Hidden).ToArray();
    }

    public class SelectedRowsCollection : RowsCollection
    {
        internal SelectedRowsCollection(UltraGrid g) : base(g.SelectedRowsInOrder(), g) { }
        public void Clear() => g.ClearSelection();
        public void AddRange(UltraGridRow[] rows) { foreach (var r in rows) r.Selected = true; }
    }

    public class SelectedRows
    {
        readonly UltraGrid g; internal SelectedRows(UltraGrid g) { this.g = g; }
        public SelectedRowsCollection Rows => new SelectedRowsCollection(g);
    }

    public class UltraGrid : DataGridView
    {
        /// <summary>
        /// Starts read-only, with full-row selection and no add-row, unlike the library's grid,
        /// whose cells can be edited by default.
        /// </summary>
        public UltraGrid() { Filters = new ColumnFiltersCollection(this); Sorted = new SortedColumnsCollection(this); DisplayLayout = new UltraGridLayout(this); Selected = new SelectedRows(this); SelectionMode = DataGridViewSelectionMode.FullRowSelect; AllowUserToAddRows = false; ReadOnly = true; }
        internal readonly ColumnFiltersCollection Filters;
        internal readonly SortedColumnsCollection Sorted;
        internal void ApplyFilters()
        {
            CurrentCell = null;
            foreach (DataGridViewRow r in base.Rows) ApplyFilters(r);
            AfterRowFilterChanged?.Invoke(this, new AfterRowFilterChangedEventArgs { NewColumnFilter = Filters.All.Values.LastOrDefault() });
        }
        void ApplyFilters(DataGridViewRow r)
        {
            if (r.IsNewRow) return;
            bool pass = true;
            foreach (var f in Filters.All.Values) { var c = Columns.Cast<DataGridViewColumn>().FirstOrDefault(x => string.Equals(x.DataPropertyName, f.Key, StringComparison.OrdinalIgnoreCase)); if (c != null && !f.FilterConditions.Pass(r.Cells[c.Index].Value)) pass = false; }
            // A row that fails a filter is always hidden. RowFilterAction is not consulted,
            // whereas the library can instead only restyle such rows.
            if (r.Visible != pass) { if (!pass && r == CurrentRow) CurrentCell = null; r.Visible = pass; }
        }
        protected override void OnRowsAdded(DataGridViewRowsAddedEventArgs e) { base.OnRowsAdded(e); if (Filters.All.Count > 0) for (int i = e.RowIndex; i < e.RowIndex + e.RowCount; i++) ApplyFilters(base.Rows[i]); }
        public UltraGridLayout DisplayLayout { get; }
        public SelectedRows Selected { get; }
        public new RowsCollection Rows => new RowsCollection(base.Rows, this);
        internal IList SelectedRowsInOrder() => base.SelectedRows.Cast<DataGridViewRow>().OrderBy(r => r.Index).ToList();
        public object UseOsThemes { get; set; }
        public void DataBind() => OnDataBindingComplete(new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
        public void SuspendRowSynchronization() { } public void ResumeRowSynchronization() { }
        /// <summary>
        /// Raises InitializePrintPreview and stops there. Unlike the library, no preview dialog is
        /// shown, and the event's Cancel is never read.
        /// </summary>
        public void PrintPreview(object layout = null, object printDocument = null) => InitializePrintPreview?.Invoke(this, new CancelablePrintPreviewEventArgs());
        public event EventHandler<InitializeLayoutEventArgs> InitializeLayout;
        public event EventHandler<DoubleClickRowEventArgs> DoubleClickRow;
        public event EventHandler<AfterSelectChangeEventArgs> AfterSelectChange;
        public event EventHandler<AfterRowFilterChangedEventArgs> AfterRowFilterChanged;
        public event EventHandler<BeforeCellUpdateEventArgs> BeforeCellUpdate;
        public event EventHandler<CellEventArgs> AfterCellUpdate;
        public event EventHandler<ColScrollRegionEventArgs> AfterColRegionSize;
        public event EventHandler<CancelablePrintPreviewEventArgs> InitializePrintPreview;
        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            base.OnCellValidating(e);
            if (e.RowIndex < 0 || !IsCurrentCellDirty) return;
            var a = new BeforeCellUpdateEventArgs(new UltraGridCell(base.Rows[e.RowIndex].Cells[e.ColumnIndex])); BeforeCellUpdate?.Invoke(this, a); e.Cancel = a.Cancel;
        }
        protected override void OnCellValueChanged(DataGridViewCellEventArgs e) { base.OnCellValueChanged(e); if (e.RowIndex >= 0) AfterCellUpdate?.Invoke(this, new CellEventArgs(new UltraGridCell(base.Rows[e.RowIndex].Cells[e.ColumnIndex]))); }
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e) { base.OnColumnWidthChanged(e); AfterColRegionSize?.Invoke(this, new ColScrollRegionEventArgs()); }
        protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
        {
            base.OnDataBindingComplete(e);
            var cols = DisplayLayout.Bands[0].Columns;
            foreach (DataGridViewColumn c in Columns) if (!cols.Exists(c.DataPropertyName)) cols.Add(c.DataPropertyName);
            foreach (var c in cols) c.Apply();
            InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
        }
        protected override void OnCellDoubleClick(DataGridViewCellEventArgs e) { base.OnCellDoubleClick(e); if (e.RowIndex >= 0) DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(UltraGridRow.For(base.Rows[e.RowIndex]))); }
        protected override void OnSelectionChanged(EventArgs e) { base.OnSelectionChanged(e); AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs()); }
    }

    public class InitializeLayoutEventArgs : EventArgs { public InitializeLayoutEventArgs(UltraGridLayout l) { Layout = l; } public UltraGridLayout Layout { get; } }
    public class DoubleClickRowEventArgs : EventArgs { public DoubleClickRowEventArgs(UltraGridRow r) { Row = r; } public UltraGridRow Row { get; } }
    public class ColScrollRegionEventArgs : EventArgs { }
    public class CellEventArgs : EventArgs { public CellEventArgs(UltraGridCell c) { Cell = c; } public UltraGridCell Cell { get; } }
    public class BeforeCellUpdateEventArgs : CancelEventArgs { public BeforeCellUpdateEventArgs(UltraGridCell c) { Cell = c; } public UltraGridCell Cell { get; } }
    public class CancelablePrintPreviewEventArgs : CancelEventArgs
    {
        public object DefaultLogicalPageLayoutInfo { get; } = new Bag(); public object PrintPreviewSettings { get; } = new Bag(); public object PrintDocument { get; set; }
    }
    public class AfterSelectChangeEventArgs : EventArgs { }
    public class AfterRowFilterChangedEventArgs : EventArgs { public object NewColumnFilter { get; set; } }
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    public class UltraGridExcelExporter : Component
    {
        public object DefaultWorkbookPaletteMode { get; set; }
        /// <summary>
        /// Writes comma-separated text rather than an Excel workbook as the library does. It covers
        /// the visible columns in display order and the rows that are not hidden, quotes each
        /// value, doubles inner quotes and uses the file name as given. DefaultWorkbookPaletteMode
        /// is ignored.
        /// </summary>
        public void Export(UltraGrid grid, string fileName)
        {
            string q(object v) => "\"" + (v?.ToString() ?? "").Replace("\"", "\"\"") + "\"";
            var cols = grid.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).OrderBy(c => c.DisplayIndex).ToList();
            var lines = new List<string> { string.Join(",", cols.Select(c => q(c.HeaderText))) };
            foreach (UltraGridRow r in grid.Rows) if (!r.Hidden) lines.Add(string.Join(",", cols.Select(c => q(r.R.Cells[c.Index].FormattedValue))));
            File.WriteAllLines(fileName, lines);
        }
    }
}
