// Stand-in for DevExpress's XtraGrid part (GridControl, GridView, columns, hit info, column menu) on a WinForms DataGridView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid
{
    /// <summary>
    /// Imitates the XtraGrid grid on a WinForms DataGridView. GridControl is the DataGridView
    /// itself, and setting its MainView attaches a GridView. The GridView's ColumnView base hooks
    /// the DataGridView's cell, row, selection and binding events and raises them again as the
    /// view's own events. Bind creates GridColumns from the data's properties when there are none
    /// and AutoPopulateColumns allows it. It then turns the visible GridColumns into check box,
    /// combo box or text DataGridView columns according to each ColumnEdit, and hands DataSource to
    /// the base grid. Column changes rebuild the grid columns unless BeginUpdate is pending, and
    /// the last EndUpdate binds again.
    /// </summary>
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }

    public class GridEmbeddedNavigator { public ToolTipController ToolTipController { get; set; } }

    /// <summary>A grid control: the rows of DataSource, shown through its MainView's columns.</summary>
    public class GridControl : DataGridView, ISupportInitialize
    {
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = int.MinValue + 1;
        public const int AutoFilterRowHandle = int.MinValue + 2;
        BaseView mainView;
        object dataSource;
        ToolTipController toolTips;
        public GridControl()
        {
            AutoGenerateColumns = false; AllowUserToAddRows = false; AllowUserToDeleteRows = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect; RowHeadersWidth = 24; BackgroundColor = SystemColors.Window;
            DataError += (s, e) => e.ThrowException = false;
        }
        public BaseView MainView { get => mainView; set { mainView = value; if (value != null) { value.Attach(this); if (!ViewCollection.Contains(value)) ViewCollection.Add(value); } } }
        public BaseView FocusedView => mainView;
        public ViewCollection ViewCollection { get; } = new ViewCollection();
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public GridEmbeddedNavigator EmbeddedNavigator { get; } = new GridEmbeddedNavigator();
        public object MenuManager { get; set; }
        public ToolTipController ToolTipController { get => toolTips; set { toolTips = value; value?.Attach(this); } }
        public new object DataSource { get => dataSource; set { dataSource = value; (mainView as ColumnView)?.Bind(); } }
        public event KeyEventHandler ProcessGridKey;
        public void BeginInit() { }
        public void EndInit() { (mainView as ColumnView)?.Bind(); }
        public void ForceInitialize() { (mainView as ColumnView)?.Bind(); }
        internal void SetBoundSource(object src) { base.DataSource = src; }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            ProcessGridKey?.Invoke(this, e);
            if (!e.Handled) base.OnKeyDown(e);
            (mainView as ColumnView)?.RaiseKeyDown(e);
        }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); (mainView as ColumnView)?.RaiseKeyUp(e); }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); (mainView as ColumnView)?.RaiseDoubleClick(e); }
        protected override void OnClick(EventArgs e) { base.OnClick(e); (mainView as ColumnView)?.RaiseClick(e); }
    }
    public class ViewCollection : System.Collections.ObjectModel.Collection<BaseView>
    {
        public void AddRange(BaseView[] views) { foreach (var v in views) if (!Contains(v)) Add(v); }
    }
}

namespace DevExpress.XtraGrid.Localization
{
    public enum GridStringId { MenuColumnSortAscending = 30, MenuColumnSortDescending = 31, MenuColumnClearSorting = 32, MenuColumnBestFit = 33, MenuColumnGroup = 37, MenuColumnGroupInterval = 76 }
}

namespace DevExpress.XtraGrid.Menu
{
    using DevExpress.XtraGrid.Localization;
    /// <summary>The column header menu: sort, clear sorting, group, best fit.</summary>
    public class GridViewColumnMenu : DXPopupMenu
    {
        public GridViewColumnMenu(GridView view, GridColumn column)
        {
            View = view; Column = column;
            Add("Sort Ascending", GridStringId.MenuColumnSortAscending, () => view.SortBy(column, ListSortDirection.Ascending));
            Add("Sort Descending", GridStringId.MenuColumnSortDescending, () => view.SortBy(column, ListSortDirection.Descending));
            // In this stub Clear Sorting only refreshes the data and leaves any sort applied
            // through Grid.Sort in place, unlike DevExpress, where this item removes the column
            // sorting.
            Add("Clear Sorting", GridStringId.MenuColumnClearSorting, () => view.RefreshData());
            // Here grouping only sorts the rows ascending by the column, unlike DevExpress, where
            // this item groups the view by the column.
            Add("Group By This Column", GridStringId.MenuColumnGroup, () => view.SortBy(column, ListSortDirection.Ascending)).BeginGroup = true;
            // Group Interval does nothing in this stub, unlike DevExpress, where it sets how date
            // values are grouped.
            Add("Group Interval", GridStringId.MenuColumnGroupInterval, () => { });
            Add("Best Fit", GridStringId.MenuColumnBestFit, () => view.BestFitColumns()).BeginGroup = true;
        }
        DXMenuItem Add(string caption, GridStringId id, Action action)
        {
            var i = new DXMenuItem(caption, (s, e) => action()) { Tag = id };
            Items.Add(i); return i;
        }
        public GridView View { get; }
        public GridColumn Column { get; }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public enum AutoFilterCondition { Default, Like, Equals, Contains, BeginsWith, EndsWith }
    public class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
        public DefaultBoolean AllowSort { get; set; } = DefaultBoolean.Default;
        public bool ShowCaption { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
    }
    public class OptionsColumnFilter
    {
        public bool AllowAutoFilter { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public AutoFilterCondition AutoFilterCondition { get; set; }
    }
    public class GridColumn : Component
    {
        internal ColumnView view;
        string caption, fieldName = "";
        bool visible;
        int width = 75;
        public GridColumn() { }
        public string Name { get; set; }
        public string FieldName { get => fieldName; set { fieldName = value ?? ""; Changed(); } }
        public string Caption { get => caption; set { caption = value; Changed(); } }
        public string GetCaption() => string.IsNullOrEmpty(caption) ? fieldName : caption;
        public bool Visible { get => visible; set { visible = value; Changed(); } }
        internal int visibleIndex = int.MaxValue;
        /// <summary>Place among the visible columns; a negative value hides the column.</summary>
        public int VisibleIndex
        {
            get => visible && view != null ? view.VisibleColumns().IndexOf(this) : -1;
            set { visible = value >= 0; visibleIndex = value; Changed(); }
        }
        public int ColumnHandle => view == null ? -1 : view.Columns.IndexOf(this);
        public int Width { get => width; set { width = value; Changed(); } }
        public int MinWidth { get; set; }
        public object Tag { get; set; }
        public RepositoryItem ColumnEdit { get; set; }
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public OptionsColumnFilter OptionsFilter { get; } = new OptionsColumnFilter();
        public ColumnSortMode SortMode { get; set; }
        /// <summary>
        /// SortOrder and GroupIndex are only stored in this stub, and setting them neither sorts
        /// nor groups the rows. In DevExpress, setting them sorts the view and groups it by the
        /// column.
        /// </summary>
        public DevExpress.Data.ColumnSortOrder SortOrder { get; set; }
        public int GroupIndex { get; set; } = -1;
        public DevExpress.Data.UnboundColumnType UnboundType { get; set; }
        public string ToolTip { get; set; }
        public ColumnView View => view;
        void Changed() => view?.ColumnsChanged();
        public void BestFit() => view?.BestFitColumns();
        public override string ToString() => GetCaption();
    }

    public class GridColumnCollection : System.Collections.ObjectModel.Collection<GridColumn>
    {
        readonly ColumnView view;
        internal GridColumnCollection(ColumnView view) { this.view = view; }
        public GridColumn this[string fieldName] => this.FirstOrDefault(c => c.FieldName == fieldName) ?? this.FirstOrDefault(c => c.Name == fieldName);
        public GridColumn Add() { var c = new GridColumn(); Add(c); return c; }
        public GridColumn AddField(string fieldName) { var c = new GridColumn { FieldName = fieldName, Name = "col" + fieldName }; Add(c); return c; }
        public GridColumn AddVisible(string fieldName) { var c = AddField(fieldName); c.Visible = true; return c; }
        public GridColumn AddVisible(string fieldName, string caption) { var c = AddVisible(fieldName); c.Caption = caption; return c; }
        public void AddRange(GridColumn[] columns) { foreach (var c in columns) Add(c); }
        protected override void InsertItem(int index, GridColumn item) { item.view = view; base.InsertItem(index, item); view.ColumnsChanged(); }
        protected override void RemoveItem(int index) { this[index].view = null; base.RemoveItem(index); view.ColumnsChanged(); }
        protected override void ClearItems() { foreach (var c in this) c.view = null; base.ClearItems(); view.ColumnsChanged(); }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportInitialize
    {
        public string Name { get; set; }
        public GridControl GridControl { get => grid; set { if (value != null) Attach(value); } }
        GridControl grid;
        internal virtual void Attach(GridControl grid) { this.grid = grid; }
        public virtual void BeginInit() { }
        public virtual void EndInit() { }
        public virtual void BeginUpdate() { }
        public virtual void EndUpdate() { }
        public virtual void RefreshData() { }
        public object Tag { get; set; }
    }

    public class RowObjectEventArgs : EventArgs
    {
        public RowObjectEventArgs(int rowHandle, object row) { RowHandle = rowHandle; Row = row; }
        public int RowHandle { get; }
        public object Row { get; }
    }
    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(int rowHandle, GridColumn column, object value) { RowHandle = rowHandle; Column = column; Value = value; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public object Value { get; }
    }
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
    public class CustomColumnDisplayTextEventArgs : EventArgs
    {
        public CustomColumnDisplayTextEventArgs(GridColumn column, object value, string displayText, int listSourceRow) { Column = column; Value = value; DisplayText = displayText; ListSourceRowIndex = listSourceRow; }
        public GridColumn Column { get; }
        public object Value { get; }
        public string DisplayText { get; set; }
        public int ListSourceRowIndex { get; }
    }
    public delegate void CustomColumnDisplayTextEventHandler(object sender, CustomColumnDisplayTextEventArgs e);
    public class CustomColumnDataEventArgs : EventArgs
    {
        public CustomColumnDataEventArgs(GridColumn column, int listSourceRow, object row, object value, bool isGet) { Column = column; ListSourceRowIndex = listSourceRow; Row = row; Value = value; IsGetData = isGet; }
        public GridColumn Column { get; }
        public int ListSourceRowIndex { get; }
        public object Row { get; }
        public object Value { get; set; }
        public bool IsGetData { get; }
    }
    public delegate void CustomColumnDataEventHandler(object sender, CustomColumnDataEventArgs e);
    public class ValidateRowEventArgs : RowObjectEventArgs
    {
        public ValidateRowEventArgs(int rowHandle, object row) : base(rowHandle, row) { }
        public bool Valid { get; set; } = true;
        public string ErrorText { get; set; }
    }
    public delegate void ValidateRowEventHandler(object sender, ValidateRowEventArgs e);
    public class RowFilterEventArgs : EventArgs
    {
        public RowFilterEventArgs(int listSourceRow) { ListSourceRow = listSourceRow; }
        public int ListSourceRow { get; }
        public bool Visible { get; set; } = true;
        public bool Handled { get; set; }
    }
    public delegate void RowFilterEventHandler(object sender, RowFilterEventArgs e);
    public class FocusedRowChangedEventArgs : EventArgs
    {
        public FocusedRowChangedEventArgs(int prev, int focused) { PrevFocusedRowHandle = prev; FocusedRowHandle = focused; }
        public int PrevFocusedRowHandle { get; }
        public int FocusedRowHandle { get; }
    }
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);

    /// <summary>A view of rows and columns over the grid's data source.</summary>
    public class ColumnView : BaseView
    {
        internal bool binding;
        int updates;
        public ColumnView() { Columns = new GridColumnCollection(this); DataController = new DevExpress.Data.BaseGridController(List); }
        public DevExpress.Data.BaseGridController DataController { get; }
        public GridColumnCollection Columns { get; }
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event CustomColumnDataEventHandler CustomUnboundColumnData;
        public event RowFilterEventHandler CustomRowFilter;
        public event DevExpress.Data.SelectionChangedEventHandler SelectionChanged;
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event CellValueChangedEventHandler CellValueChanged;
        public event ValidateRowEventHandler ValidateRow;
        public event CancelEventHandler ShowingEditor;
        public event DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event EventHandler DoubleClick;
        public event EventHandler Click;
        internal void RaiseKeyDown(KeyEventArgs e) => KeyDown?.Invoke(this, e);
        internal void RaiseKeyUp(KeyEventArgs e) => KeyUp?.Invoke(this, e);
        internal void RaiseDoubleClick(EventArgs e) => DoubleClick?.Invoke(this, e);
        internal void RaiseClick(EventArgs e) => Click?.Invoke(this, e);

        protected DataGridView Grid => GridControl;
        internal override void Attach(GridControl grid)
        {
            if (GridControl == grid) return;
            base.Attach(grid);
            grid.CellFormatting += OnCellFormatting;
            grid.CellValuePushed += (s, e) => { };
            grid.CellParsing += OnCellParsing;
            grid.CellValueChanged += (s, e) => { if (!binding && e.RowIndex >= 0 && e.ColumnIndex >= 0) CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(e.RowIndex, ColumnOf(e.ColumnIndex), grid[e.ColumnIndex, e.RowIndex].Value)); };
            grid.CellBeginEdit += (s, e) => { var c = new CancelEventArgs(); ShowingEditor?.Invoke(this, c); e.Cancel = c.Cancel || !IsEditable(ColumnOf(e.ColumnIndex)); };
            grid.CellValidating += OnCellValidating;
            grid.RowValidating += (s, e) =>
            {
                if (binding || ValidateRow == null || e.RowIndex < 0 || e.RowIndex >= grid.Rows.Count) return;
                var a = new ValidateRowEventArgs(e.RowIndex, GetRow(e.RowIndex));
                ValidateRow(this, a);
                if (!a.Valid) { e.Cancel = true; grid.Rows[e.RowIndex].ErrorText = a.ErrorText; } else grid.Rows[e.RowIndex].ErrorText = "";
            };
            grid.SelectionChanged += (s, e) => { if (!binding) SelectionChanged?.Invoke(this, new DevExpress.Data.SelectionChangedEventArgs(CollectionChangeAction.Refresh, FocusedRowHandle)); };
            grid.CurrentCellChanged += (s, e) =>
            {
                if (binding) return;
                int now = FocusedRowHandle;
                if (now != lastFocused) { var prev = lastFocused; lastFocused = now; FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, now)); }
            };
            grid.DataBindingComplete += (s, e) => ApplyRowFilter();
            OnAttached();
            Bind();
        }
        int lastFocused = GridControl.InvalidRowHandle;
        protected virtual void OnAttached() { }

        protected internal virtual bool IsEditable(GridColumn c) => c == null || (c.OptionsColumn.AllowEdit && !c.OptionsColumn.ReadOnly);
        internal GridColumn ColumnOf(int gridColumnIndex) => gridColumnIndex < 0 || Grid == null || gridColumnIndex >= Grid.Columns.Count ? null : Grid.Columns[gridColumnIndex].Tag as GridColumn;
        int GridColumnIndexOf(GridColumn c) { if (Grid == null || c == null) return -1; foreach (DataGridViewColumn gc in Grid.Columns) if (gc.Tag == c) return gc.Index; return -1; }

        IList List()
        {
            var src = GridControl?.DataSource;
            if (src is IListSource ls) return ls.GetList();
            return src as IList;
        }
        protected bool HasField(string field)
        {
            var list = List();
            if (list == null || string.IsNullOrEmpty(field)) return false;
            PropertyDescriptorCollection props = list is ITypedList tl ? tl.GetItemProperties(null) : list.Count > 0 ? TypeDescriptor.GetProperties(list[0]) : ListItemProperties(list);
            return props[field] != null;
        }
        static PropertyDescriptorCollection ListItemProperties(IList list)
        {
            var t = list.GetType();
            var it = t.IsArray ? t.GetElementType() : t.GetInterfaces().Where(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IList<>)).Select(i => i.GetGenericArguments()[0]).FirstOrDefault();
            return it == null ? PropertyDescriptorCollection.Empty : TypeDescriptor.GetProperties(it);
        }
        public virtual bool AutoPopulateColumns => true;

        /// <summary>Builds the grid's columns from Columns (or from the data's fields) and binds the data.</summary>
        internal void Bind()
        {
            if (Grid == null || updates > 0) return;
            binding = true;
            try
            {
                var list = List();
                if (Columns.Count == 0 && list != null && AutoPopulateColumns)
                {
                    PropertyDescriptorCollection props = list is ITypedList tl ? tl.GetItemProperties(null) : list.Count > 0 ? TypeDescriptor.GetProperties(list[0]) : ListItemProperties(list);
                    foreach (PropertyDescriptor p in props) if (p.IsBrowsable) Columns.Add(new GridColumn { FieldName = p.Name, Caption = p.DisplayName, Visible = true, Name = "col" + p.Name });
                }
                BuildColumns();
                GridControl.SetBoundSource(GridControl.DataSource);
                ApplyOptions();
            }
            finally { binding = false; }
            ApplyRowFilter();
        }
        internal void ColumnsChanged() { if (!binding && Grid != null && updates == 0) { binding = true; try { BuildColumns(); } finally { binding = false; } } }
        internal List<GridColumn> VisibleColumns() => Columns.Select((c, i) => (c, i)).Where(x => x.c.Visible).OrderBy(x => x.c.visibleIndex).ThenBy(x => x.i).Select(x => x.c).ToList();
        readonly HashSet<RepositoryItem> watched = new HashSet<RepositoryItem>();
        void BuildColumns()
        {
            Grid.Columns.Clear();
            foreach (var c in VisibleColumns())
            {
                if (c.ColumnEdit != null && watched.Add(c.ColumnEdit)) c.ColumnEdit.PropertiesChanged += (s, e) => ColumnsChanged();
                DataGridViewColumn gc;
                switch (c.ColumnEdit)
                {
                    case RepositoryItemCheckEdit _: gc = new DataGridViewCheckBoxColumn(); break;
                    case RepositoryItemLookUpEditBase lu:
                        var cc = new DataGridViewComboBoxColumn { DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing, FlatStyle = FlatStyle.Flat };
                        var rows = lu.Rows();
                        if (rows.Count > 0) { cc.DataSource = rows; cc.DisplayMember = lu.DisplayMember; cc.ValueMember = lu.ValueMember; }
                        gc = cc; break;
                    case RepositoryItemComboBox cb:
                        var c2 = new DataGridViewComboBoxColumn { DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing, FlatStyle = FlatStyle.Flat };
                        foreach (var i in cb.Items) c2.Items.Add(i);
                        gc = c2; break;
                    default: gc = new DataGridViewTextBoxColumn(); break;
                }
                gc.Tag = c; gc.Name = c.Name ?? c.FieldName; gc.HeaderText = c.OptionsColumn.ShowCaption ? c.GetCaption() : "";
                gc.Width = Math.Max(5, c.Width);
                if (HasField(c.FieldName)) gc.DataPropertyName = c.FieldName;
                gc.ReadOnly = !IsEditable(c);
                // Only the column's own AllowSort set to False turns off header sorting here.
                // OptionsCustomization.AllowSort is never read, unlike DevExpress, where setting
                // it to false stops end users from sorting any column.
                gc.SortMode = c.OptionsColumn.AllowSort == DefaultBoolean.False ? DataGridViewColumnSortMode.NotSortable : DataGridViewColumnSortMode.Automatic;
                Grid.Columns.Add(gc);
            }
        }
        protected virtual void ApplyOptions() { }

        void ApplyRowFilter()
        {
            if (Grid == null || CustomRowFilter == null) return;
            var cm = Grid.BindingContext != null && GridControl.DataSource != null ? (CurrencyManager)Grid.BindingContext[GridControl.DataSource] : null;
            cm?.SuspendBinding();
            try
            {
                foreach (DataGridViewRow r in Grid.Rows)
                {
                    if (r.IsNewRow) continue;
                    var e = new RowFilterEventArgs(ListSourceIndex(r.Index));
                    CustomRowFilter(this, e);
                    r.Visible = !e.Handled || e.Visible;
                }
            }
            finally { cm?.ResumeBinding(); }
        }
        int ListSourceIndex(int rowHandle)
        {
            var list = List();
            var item = rowHandle >= 0 && rowHandle < Grid.Rows.Count ? Grid.Rows[rowHandle].DataBoundItem : null;
            if (list == null || item == null) return rowHandle;
            int i = list.IndexOf(item);
            if (i < 0 && item is System.Data.DataRowView drv) i = list.Cast<object>().ToList().FindIndex(o => (o as System.Data.DataRowView)?.Row == drv.Row);
            return i < 0 ? rowHandle : i;
        }

        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            var c = ColumnOf(e.ColumnIndex);
            if (c == null || e.RowIndex < 0) return;
            if (string.IsNullOrEmpty(Grid.Columns[e.ColumnIndex].DataPropertyName) && CustomUnboundColumnData != null)
            {
                var a = new CustomColumnDataEventArgs(c, ListSourceIndex(e.RowIndex), GetRow(e.RowIndex), null, true);
                CustomUnboundColumnData(this, a);
                e.Value = a.Value; e.FormattingApplied = !(Grid.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn) && !(Grid.Columns[e.ColumnIndex] is DataGridViewComboBoxColumn);
                if (e.FormattingApplied) e.Value = Convert.ToString(a.Value);
            }
            if (CustomColumnDisplayText != null && Grid.Columns[e.ColumnIndex] is DataGridViewTextBoxColumn)
            {
                var a = new CustomColumnDisplayTextEventArgs(c, Grid[e.ColumnIndex, e.RowIndex].Value, Convert.ToString(e.Value), ListSourceIndex(e.RowIndex));
                CustomColumnDisplayText(this, a);
                e.Value = a.DisplayText; e.FormattingApplied = true;
            }
            FormatCell(e, c);
        }
        protected virtual void FormatCell(DataGridViewCellFormattingEventArgs e, GridColumn c) { }
        void OnCellParsing(object sender, DataGridViewCellParsingEventArgs e)
        {
            var c = ColumnOf(e.ColumnIndex);
            if (c == null || e.RowIndex < 0 || !string.IsNullOrEmpty(Grid.Columns[e.ColumnIndex].DataPropertyName)) return;
            CustomUnboundColumnData?.Invoke(this, new CustomColumnDataEventArgs(c, ListSourceIndex(e.RowIndex), GetRow(e.RowIndex), e.Value, false));
        }
        void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            if (binding || ValidatingEditor == null || !Grid.IsCurrentCellInEditMode) return;
            var a = new DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs(e.FormattedValue);
            ValidatingEditor(this, a);
            if (!a.Valid) { e.Cancel = true; Grid.Rows[e.RowIndex].ErrorText = a.ErrorText; } else Grid.Rows[e.RowIndex].ErrorText = "";
        }

        public object GetRow(int rowHandle) => Grid == null || rowHandle < 0 || rowHandle >= Grid.Rows.Count ? null : Grid.Rows[rowHandle].DataBoundItem;
        public object GetRowCellValue(int rowHandle, GridColumn column)
        {
            var row = GetRow(rowHandle);
            if (row == null || column == null) return null;
            var p = TypeDescriptor.GetProperties(row)[column.FieldName];
            if (p != null) return p.GetValue(row);
            if (CustomUnboundColumnData == null) return null;
            var a = new CustomColumnDataEventArgs(column, ListSourceIndex(rowHandle), row, null, true);
            CustomUnboundColumnData(this, a);
            return a.Value;
        }
        public object GetRowCellValue(int rowHandle, string fieldName) => GetRowCellValue(rowHandle, Columns[fieldName] ?? new GridColumn { FieldName = fieldName });
        public object GetFocusedRowCellValue(GridColumn column) => GetRowCellValue(FocusedRowHandle, column);
        public object GetFocusedRowCellValue(string fieldName) => GetRowCellValue(FocusedRowHandle, fieldName);
        public void SetRowCellValue(int rowHandle, GridColumn column, object value)
        {
            var row = GetRow(rowHandle);
            if (row == null || column == null) return;
            var p = TypeDescriptor.GetProperties(row)[column.FieldName];
            if (p != null && !p.IsReadOnly) p.SetValue(row, value);
            else CustomUnboundColumnData?.Invoke(this, new CustomColumnDataEventArgs(column, ListSourceIndex(rowHandle), row, value, false));
            CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(rowHandle, column, value));
            Grid.InvalidateRow(rowHandle);
        }
        public void SetRowCellValue(int rowHandle, string fieldName, object value) => SetRowCellValue(rowHandle, Columns[fieldName], value);
        public int DataRowCount => Grid == null ? 0 : Grid.Rows.Cast<DataGridViewRow>().Count(r => !r.IsNewRow);
        public int RowCount => Grid == null ? 0 : Grid.Rows.Cast<DataGridViewRow>().Count(r => r.Visible);
        public int FocusedRowHandle
        {
            get { if (Grid?.CurrentCell == null) return GridControl.InvalidRowHandle; int i = Grid.CurrentCell.RowIndex; return Grid.Rows[i].IsNewRow ? GridControl.NewItemRowHandle : i; }
            set
            {
                if (Grid == null) return;
                int i = value == GridControl.NewItemRowHandle ? Grid.NewRowIndex : value;
                if (i < 0 || i >= Grid.Rows.Count || Grid.Columns.Count == 0) return;
                var col = Grid.CurrentCell?.ColumnIndex ?? Grid.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Visible)?.Index ?? 0;
                try { Grid.CurrentCell = Grid[col, i]; } catch (InvalidOperationException) { }
            }
        }
        public GridColumn FocusedColumn
        {
            get => Grid?.CurrentCell == null ? null : ColumnOf(Grid.CurrentCell.ColumnIndex);
            set { int gi = GridColumnIndexOf(value); if (gi >= 0 && Grid.CurrentCell != null) Grid.CurrentCell = Grid[gi, Grid.CurrentCell.RowIndex]; }
        }
        public bool IsNewItemRow(int rowHandle) => rowHandle == GridControl.NewItemRowHandle || (Grid != null && rowHandle >= 0 && rowHandle < Grid.Rows.Count && Grid.Rows[rowHandle].IsNewRow);
        public bool IsValidRowHandle(int rowHandle) => Grid != null && rowHandle >= 0 && rowHandle < Grid.Rows.Count;
        public bool IsDataRow(int rowHandle) => IsValidRowHandle(rowHandle) && !IsNewItemRow(rowHandle);
        public int GetRowHandle(int listSourceRowIndex)
        {
            var list = List();
            if (Grid == null || list == null || listSourceRowIndex < 0 || listSourceRowIndex >= list.Count) return GridControl.InvalidRowHandle;
            var item = list[listSourceRowIndex];
            foreach (DataGridViewRow r in Grid.Rows) if (Equals(r.DataBoundItem, item)) return r.Index;
            return GridControl.InvalidRowHandle;
        }
        public int GetNextVisibleRow(int rowHandle) { for (int i = rowHandle < 0 ? 0 : rowHandle + 1; Grid != null && i < Grid.Rows.Count; i++) if (Grid.Rows[i].Visible && !Grid.Rows[i].IsNewRow) return i; return GridControl.InvalidRowHandle; }
        public int GetPrevVisibleRow(int rowHandle) { for (int i = Math.Min(rowHandle, Grid?.Rows.Count ?? 0) - 1; i >= 0; i--) if (Grid.Rows[i].Visible) return i; return GridControl.InvalidRowHandle; }
        public int[] GetSelectedRows()
        {
            if (Grid == null) return new int[0];
            var rows = Grid.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).Concat(Grid.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex)).Where(i => !Grid.Rows[i].IsNewRow).Distinct().OrderBy(i => i).ToArray();
            if (rows.Length == 0 && FocusedRowHandle >= 0) rows = new[] { FocusedRowHandle };
            return rows;
        }
        public int SelectedRowsCount => GetSelectedRows().Length;
        public void SelectRow(int rowHandle) { if (IsValidRowHandle(rowHandle)) Grid.Rows[rowHandle].Selected = true; }
        public void SelectAll() => Grid?.SelectAll();
        public void ClearSelection() => Grid?.ClearSelection();
        public void DeleteSelectedRows()
        {
            var list = List();
            var items = GetSelectedRows().Select(GetRow).Where(o => o != null).ToList();
            if (list == null || list.IsFixedSize || list.IsReadOnly) return;
            foreach (var o in items) { if (o is System.Data.DataRowView drv) drv.Delete(); else list.Remove(o); }
            RefreshData();
        }
        public void AddNewRow()
        {
            var list = List();
            if (list is IBindingList bl && bl.AllowNew) bl.AddNew();
            else if (list != null && !list.IsFixedSize)
            {
                var t = list.GetType().GetInterfaces().Where(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IList<>)).Select(i => i.GetGenericArguments()[0]).FirstOrDefault();
                if (t != null && t.GetConstructor(Type.EmptyTypes) != null) list.Add(Activator.CreateInstance(t));
            }
            RefreshData();
            FocusedRowHandle = DataRowCount - 1;
        }
        public void CloseEditor() { Grid?.EndEdit(); }
        public bool PostEditor() { return Grid == null || Grid.EndEdit(); }
        public void ShowEditor() { Grid?.BeginEdit(true); }
        public override void BeginUpdate() { updates++; Grid?.SuspendLayout(); }
        public override void EndUpdate() { if (updates > 0 && --updates == 0) { Grid?.ResumeLayout(); Bind(); } }
        public override void RefreshData()
        {
            if (Grid == null) return;
            var focused = FocusedRowHandle;
            if (GridControl.DataSource != null && Grid.BindingContext != null) ((CurrencyManager)Grid.BindingContext[GridControl.DataSource]).Refresh();
            Grid.Refresh();
            ApplyRowFilter();
            if (focused >= 0) FocusedRowHandle = Math.Min(focused, DataRowCount - 1);
        }
        public void BestFitColumns() { Grid?.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells); }
        internal void SortBy(GridColumn c, ListSortDirection dir) { int gi = GridColumnIndexOf(c); if (gi >= 0) try { Grid.Sort(Grid.Columns[gi], dir); } catch (InvalidOperationException) { } }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsBehavior
    {
        public bool Editable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public DefaultBoolean AllowAddRows { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowDeleteRows { get; set; } = DefaultBoolean.Default;
        public bool AllowIncrementalSearch { get; set; }
        public DefaultBoolean AllowPixelScrolling { get; set; }
        public bool AutoPopulateColumns { get; set; } = true;
        public DefaultBoolean AllowCopy { get; set; }
        public DefaultBoolean AllowCut { get; set; }
        public EditorShowMode EditorShowMode { get; set; }
    }
    public enum EditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused }
    public enum NewItemRowPosition { None, Top, Bottom }
    public class GridOptionsView
    {
        /// <summary>
        /// ShowGroupPanel, ShowAutoFilterRow and ShowFooter are stored but never applied in this
        /// stub. DevExpress shows the group panel, the auto filter row and the footer according to
        /// them.
        /// </summary>
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowColumnHeaders { get; set; } = true;
        public bool ShowIndicator { get; set; } = true;
        public bool ShowAutoFilterRow { get; set; }
        public bool ShowFooter { get; set; }
        public bool ColumnAutoWidth { get; set; } = true;
        public DefaultBoolean ShowHorizontalLines { get; set; }
        public DefaultBoolean ShowVerticalLines { get; set; }
        public NewItemRowPosition NewItemRowPosition { get; set; }
    }
    public class GridOptionsSelection { public bool MultiSelect { get; set; } }
    public class GridOptionsCustomization { public bool AllowColumnMoving { get; set; } = true; public bool AllowColumnResizing { get; set; } = true; public bool AllowGroup { get; set; } = true; public bool AllowFilter { get; set; } = true; public bool AllowSort { get; set; } = true; }
    public class GridOptionsDetail { public bool EnableDetailToolTip { get; set; } }
    public class GridOptionsFind { public bool ShowClearButton { get; set; } = true; public bool ShowCloseButton { get; set; } = true; public bool ShowFindButton { get; set; } = true; }
    public class GridOptionsMenu { public bool EnableColumnMenu { get; set; } = true; public bool EnableGroupPanelMenu { get; set; } = true; }
    public class GridOptionsPrint { public bool UsePrintStyles { get; set; } = true; }
    public class GridViewAppearances
    {
        public AppearanceObject Row { get; } = new AppearanceObject();
        public AppearanceObject OddRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject FooterPanel { get; } = new AppearanceObject();
        public AppearanceObject GroupPanel { get; } = new AppearanceObject();
        public AppearanceObject Empty { get; } = new AppearanceObject();
    }

    public enum GridMenuType { User, Summary, Column, Group, Row }
    public class PopupMenuShowingEventArgs : EventArgs
    {
        public PopupMenuShowingEventArgs(GridMenuType type, DXPopupMenu menu, GridHitInfo hitInfo) { MenuType = type; Menu = menu; HitInfo = hitInfo; }
        public GridMenuType MenuType { get; }
        public DXPopupMenu Menu { get; set; }
        public GridHitInfo HitInfo { get; }
        public bool Allow { get; set; } = true;
        public Point Point => HitInfo?.HitPoint ?? Point.Empty;
    }
    public delegate void PopupMenuShowingEventHandler(object sender, PopupMenuShowingEventArgs e);
    public class RowCellStyleEventArgs : EventArgs
    {
        public RowCellStyleEventArgs(int rowHandle, GridColumn column, AppearanceObject appearance) { RowHandle = rowHandle; Column = column; Appearance = appearance; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public AppearanceObject Appearance { get; }
        public object CellValue { get; internal set; }
    }
    public delegate void RowCellStyleEventHandler(object sender, RowCellStyleEventArgs e);
    public class RowHeightEventArgs : EventArgs
    {
        public RowHeightEventArgs(int rowHandle, int height) { RowHandle = rowHandle; RowHeight = height; }
        public int RowHandle { get; }
        public int RowHeight { get; set; }
    }
    public delegate void RowHeightEventHandler(object sender, RowHeightEventArgs e);
    public class CustomRowCellEditEventArgs : EventArgs
    {
        public CustomRowCellEditEventArgs(int rowHandle, GridColumn column, RepositoryItem item) { RowHandle = rowHandle; Column = column; RepositoryItem = item; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public RepositoryItem RepositoryItem { get; set; }
        public object CellValue { get; internal set; }
    }
    public delegate void CustomRowCellEditEventHandler(object sender, CustomRowCellEditEventArgs e);

    /// <summary>The grid view: options and appearances applied to the grid, hit testing, column menu.</summary>
    public class GridView : ColumnView
    {
        public GridView() { }
        public GridView(GridControl grid) { grid.MainView = this; }
        public GridOptionsBehavior OptionsBehavior { get; } = new GridOptionsBehavior();
        public GridOptionsView OptionsView { get; } = new GridOptionsView();
        public GridOptionsSelection OptionsSelection { get; } = new GridOptionsSelection();
        public GridOptionsCustomization OptionsCustomization { get; } = new GridOptionsCustomization();
        public GridOptionsDetail OptionsDetail { get; } = new GridOptionsDetail();
        public GridOptionsFind OptionsFind { get; } = new GridOptionsFind();
        public GridOptionsMenu OptionsMenu { get; } = new GridOptionsMenu();
        public GridOptionsPrint OptionsPrint { get; } = new GridOptionsPrint();
        public GridViewAppearances Appearance { get; } = new GridViewAppearances();
        public event PopupMenuShowingEventHandler PopupMenuShowing;
        public event RowCellStyleEventHandler RowCellStyle;
        public event RowHeightEventHandler CalcRowHeight;
        public event CustomRowCellEditEventHandler CustomRowCellEdit;
        public event CustomRowCellEditEventHandler CustomRowCellEditForEditing;
        public override bool AutoPopulateColumns => OptionsBehavior.AutoPopulateColumns;
        protected internal override bool IsEditable(GridColumn c) => OptionsBehavior.Editable && !OptionsBehavior.ReadOnly && base.IsEditable(c);
        protected override void OnAttached()
        {
            Grid.MouseUp += (s, e) =>
            {
                if (e.Button != MouseButtons.Right) return;
                var hit = CalcHitInfo(e.Location);
                DXPopupMenu menu = null; var type = GridMenuType.User;
                if (hit.InColumn && OptionsMenu.EnableColumnMenu) { menu = new DevExpress.XtraGrid.Menu.GridViewColumnMenu(this, hit.Column); type = GridMenuType.Column; }
                else if (hit.InRow) type = GridMenuType.Row;
                var a = new PopupMenuShowingEventArgs(type, menu, hit);
                PopupMenuShowing?.Invoke(this, a);
                if (a.Allow && a.Menu != null) a.Menu.Show(Grid, e.Location);
            };
            Grid.DataBindingComplete += (s, e) =>
            {
                if (CalcRowHeight == null) return;
                foreach (DataGridViewRow r in Grid.Rows) { var a = new RowHeightEventArgs(r.Index, r.Height); CalcRowHeight(this, a); if (a.RowHeight > 2) r.Height = a.RowHeight; }
            };
            Grid.CellBeginEdit += (s, e) =>
            {
                var h = CustomRowCellEditForEditing ?? CustomRowCellEdit;
                if (h == null) return;
                var c = ColumnOf(e.ColumnIndex);
                h(this, new CustomRowCellEditEventArgs(e.RowIndex, c, c?.ColumnEdit));
            };
        }
        protected override void ApplyOptions()
        {
            Grid.ReadOnly = !OptionsBehavior.Editable || OptionsBehavior.ReadOnly;
            Grid.AllowUserToAddRows = OptionsBehavior.AllowAddRows == DefaultBoolean.True && OptionsBehavior.Editable;
            Grid.AllowUserToDeleteRows = OptionsBehavior.AllowDeleteRows == DefaultBoolean.True;
            Grid.MultiSelect = OptionsSelection.MultiSelect;
            Grid.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            Grid.RowHeadersVisible = OptionsView.ShowIndicator;
            Grid.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            Grid.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing;
            bool h = OptionsView.ShowHorizontalLines != DefaultBoolean.False, v = OptionsView.ShowVerticalLines != DefaultBoolean.False;
            Grid.CellBorderStyle = h && v ? DataGridViewCellBorderStyle.Single : h ? DataGridViewCellBorderStyle.SingleHorizontal : v ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
            Grid.AutoSizeColumnsMode = OptionsView.ColumnAutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            if (Appearance.Row.Options.UseBackColor) Grid.DefaultCellStyle.BackColor = Appearance.Row.BackColor;
            if (Appearance.OddRow.Options.UseBackColor) Grid.AlternatingRowsDefaultCellStyle.BackColor = Appearance.OddRow.BackColor;
            if (Appearance.HeaderPanel.Options.UseBackColor) { Grid.EnableHeadersVisualStyles = false; Grid.ColumnHeadersDefaultCellStyle.BackColor = Appearance.HeaderPanel.BackColor; }
        }
        protected override void FormatCell(DataGridViewCellFormattingEventArgs e, GridColumn c)
        {
            if (RowCellStyle == null) return;
            var ap = new AppearanceObject();
            var a = new RowCellStyleEventArgs(e.RowIndex, c, ap) { CellValue = Grid[e.ColumnIndex, e.RowIndex].Value };
            RowCellStyle(this, a);
            if (ap.Options.UseBackColor) e.CellStyle.BackColor = ap.BackColor;
            if (ap.Options.UseForeColor) e.CellStyle.ForeColor = ap.ForeColor;
            if (ap.Font != null) e.CellStyle.Font = ap.Font;
        }
        public GridHitInfo CalcHitInfo(Point pt)
        {
            var hi = new GridHitInfo { HitPoint = pt, RowHandle = GridControl.InvalidRowHandle };
            if (Grid == null) return hi;
            var t = Grid.HitTest(pt.X, pt.Y);
            hi.Column = ColumnOf(t.ColumnIndex);
            hi.HitTest = t.Type == DataGridViewHitTestType.Cell ? GridHitTest.RowCell : t.Type == DataGridViewHitTestType.ColumnHeader ? GridHitTest.Column : t.Type == DataGridViewHitTestType.RowHeader ? GridHitTest.RowIndicator : GridHitTest.None;
            if (t.RowIndex >= 0) hi.RowHandle = Grid.Rows[t.RowIndex].IsNewRow ? GridControl.NewItemRowHandle : t.RowIndex;
            return hi;
        }
        public GridHitInfo CalcHitInfo(int x, int y) => CalcHitInfo(new Point(x, y));
        public object GetViewInfo() => new GridViewInfo(Grid);
        /// <summary>
        /// The body is empty here, so no find panel appears, unlike DevExpress, where this call
        /// opens the view's find panel.
        /// </summary>
        public void ShowFindPanel() { }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public enum GridHitTest { None, Column, RowCell, Row, RowIndicator, ColumnButton }
    public class GridHitInfo
    {
        public GridColumn Column { get; set; }
        public int RowHandle { get; set; }
        public GridHitTest HitTest { get; set; }
        public Point HitPoint { get; set; }
        public bool InRow => HitTest == GridHitTest.RowCell || HitTest == GridHitTest.Row || HitTest == GridHitTest.RowIndicator;
        public bool InRowCell => HitTest == GridHitTest.RowCell;
        public bool InColumn => HitTest == GridHitTest.Column;
        public bool IsValid => HitTest != GridHitTest.None;
    }
    public class GraphicsInfo { internal GraphicsInfo(Control c) { Graphics = c?.CreateGraphics() ?? Graphics.FromImage(new Bitmap(1, 1)); } public Graphics Graphics { get; } }
    public class GridViewInfo
    {
        internal GridViewInfo(Control c) { GInfo = new GraphicsInfo(c); }
        public GraphicsInfo GInfo { get; }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public class BaseContainerValidateEditorEventArgs : EventArgs
    {
        public BaseContainerValidateEditorEventArgs(object value) { Value = value; }
        public object Value { get; set; }
        public bool Valid { get; set; } = true;
        public string ErrorText { get; set; }
    }
    public delegate void BaseContainerValidateEditorEventHandler(object sender, BaseContainerValidateEditorEventArgs e);
}
