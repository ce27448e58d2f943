// Stand-in for DevExpress's XtraSpreadsheet part: SpreadsheetControl (a plain painted grid that selects and edits cells), its commands, services, popup menu and ribbon items.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Spreadsheet;
using DevExpress.Utils.Menu;
using DevExpress.XtraSpreadsheet.Commands;
using DevExpress.XtraSpreadsheet.Menu;
using DevExpress.XtraSpreadsheet.Services;

namespace DevExpress.XtraSpreadsheet
{
    public interface ISpreadsheetControl
    {
        IWorkbook Document { get; }
        object GetService(Type serviceType);
    }

    public class PopupMenuShowingEventArgs : EventArgs
    {
        public PopupMenuShowingEventArgs(SpreadsheetPopupMenu menu, SpreadsheetMenuType type) { Menu = menu; MenuType = type; }
        public SpreadsheetPopupMenu Menu { get; set; }
        public SpreadsheetMenuType MenuType { get; }
    }
    public delegate void PopupMenuShowingEventHandler(object sender, PopupMenuShowingEventArgs e);
    public class SpreadsheetCellEventArgs : EventArgs
    {
        public SpreadsheetCellEventArgs(Cell cell, CellValue oldValue) { Cell = cell; OldValue = oldValue; }
        public Cell Cell { get; }
        public CellValue OldValue { get; }
        public CellValue Value => Cell.Value;
        public Worksheet Worksheet => Cell.Worksheet;
        public int RowIndex => Cell.RowIndex;
        public int ColumnIndex => Cell.ColumnIndex;
    }
    public delegate void CellValueChangedEventHandler(object sender, SpreadsheetCellEventArgs e);

    /// <summary>Shows the active worksheet as a grid with headers and sheet tabs; selects, edits and clears cells.</summary>
    public class SpreadsheetControl : Control, ISpreadsheetControl, ISupportInitialize
    {
        const int RowHeaderWidth = 44, ColumnHeaderHeight = 20, TabsHeight = 22;
        readonly Workbook workbook = new Workbook();
        readonly Dictionary<Type, object> services = new Dictionary<Type, object>();
        readonly TextBox editor = new TextBox { Visible = false, BorderStyle = BorderStyle.FixedSingle };
        readonly VScrollBar vscroll = new VScrollBar { Dock = DockStyle.Right, Maximum = 10000, LargeChange = 20 };
        readonly HScrollBar hscroll = new HScrollBar { Dock = DockStyle.Bottom, Maximum = 500, LargeChange = 5 };
        int firstRow, firstColumn, updates;
        (int r, int c)? anchor;
        public SpreadsheetControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            BackColor = Color.White;
            Controls.Add(editor); Controls.Add(vscroll); Controls.Add(hscroll);
            vscroll.ValueChanged += (s, e) => { firstRow = vscroll.Value; Invalidate(); };
            hscroll.ValueChanged += (s, e) => { firstColumn = hscroll.Value; Invalidate(); };
            editor.KeyDown += OnEditorKey;
            editor.LostFocus += (s, e) => { if (editor.Visible) CommitEdit(); };
            services[typeof(ISpreadsheetCommandFactoryService)] = new SpreadsheetCommandFactoryService(this);
            workbook.ContentChanged += (s, e) => { if (updates == 0) { Invalidate(); ContentChanged?.Invoke(this, e); } };
            workbook.SelectionChanged += (s, e) => { Invalidate(); SelectionChanged?.Invoke(this, e); };
            workbook.ActiveSheetChanged += (s, e) => { Invalidate(); ActiveSheetChanged?.Invoke(this, e); };
            workbook.SheetInserted += (s, e) => SheetInserted?.Invoke(this, e);
            workbook.SheetRemoved += (s, e) => { Invalidate(); SheetRemoved?.Invoke(this, e); };
            workbook.BeforeExport += (s, e) => BeforeExport?.Invoke(this, e);
            workbook.ModifiedChanged += (s, e) => ModifiedChanged?.Invoke(this, e);
            workbook.DocumentLoaded += (s, e) => DocumentLoaded?.Invoke(this, e);
        }
        public IWorkbook Document => workbook;
        public Worksheet ActiveWorksheet { get => workbook.Worksheets.ActiveWorksheet; set => workbook.Worksheets.ActiveWorksheet = value; }
        public Cell ActiveCell => ActiveWorksheet.ActiveCell;
        public Range SelectedCell { get => ActiveWorksheet.SelectedCell; set => ActiveWorksheet.SelectedCell = value; }
        public Range Selection { get => ActiveWorksheet.Selection; set => ActiveWorksheet.Selection = value; }
        public bool ReadOnly { get; set; }
        public object MenuManager { get; set; }
        public bool IsCellEditorActive => editor.Visible;
        public bool IsUpdateLocked => updates > 0;
        public event PopupMenuShowingEventHandler PopupMenuShowing;
        public event EventHandler SelectionChanged;
        public event EventHandler ActiveSheetChanged;
        public event EventHandler ContentChanged;
        public event EventHandler ModifiedChanged;
        public event EventHandler DocumentLoaded;
        public event EventHandler EmptyDocumentCreated;
        public event SheetInsertedEventHandler SheetInserted;
        public event SheetRemovedEventHandler SheetRemoved;
        public event SpreadsheetBeforeExportEventHandler BeforeExport;
        public event CellValueChangedEventHandler CellValueChanged;

        public void BeginInit() { }
        public void EndInit() { }
        public void BeginUpdate() { updates++; workbook.BeginUpdate(); }
        public void EndUpdate() { if (updates == 0) return; updates--; workbook.EndUpdate(); if (updates == 0) Invalidate(); }
        /// <summary>
        /// Here CancelUpdate does exactly what EndUpdate does, including the final repaint and the
        /// change events. In DevExpress, CancelUpdate releases the update lock without applying the
        /// pending refresh.
        /// </summary>
        public void CancelUpdate() => EndUpdate();
        public bool CreateNewDocument() { workbook.CreateNewDocument(); firstRow = firstColumn = 0; EmptyDocumentCreated?.Invoke(this, EventArgs.Empty); Invalidate(); return true; }
        /// <summary>
        /// This stub always reads the file as Xlsx, whatever its extension. The DevExpress overload
        /// that takes only a file name picks the format from the extension.
        /// </summary>
        public bool LoadDocument(string fileName) => LoadDocument(fileName, DevExpress.Spreadsheet.DocumentFormat.Xlsx);
        public bool LoadDocument(string fileName, DevExpress.Spreadsheet.DocumentFormat format) { var ok = workbook.LoadDocument(fileName, format); firstRow = firstColumn = 0; Invalidate(); return ok; }
        public bool LoadDocument(System.IO.Stream stream, DevExpress.Spreadsheet.DocumentFormat format) { var ok = workbook.LoadDocument(stream, format); Invalidate(); return ok; }
        public void SaveDocument() { if (string.IsNullOrEmpty(workbook.Path)) new SaveDocumentAsCommand(this).Execute(); else workbook.SaveDocument(workbook.Path, DevExpress.Spreadsheet.DocumentFormat.Xlsx); }
        /// <summary>
        /// This stub always writes Xlsx, whatever the file extension. The DevExpress overload that
        /// takes only a file name picks the format from the extension.
        /// </summary>
        public void SaveDocument(string fileName) => workbook.SaveDocument(fileName, DevExpress.Spreadsheet.DocumentFormat.Xlsx);
        public void SaveDocument(string fileName, DevExpress.Spreadsheet.DocumentFormat format) => workbook.SaveDocument(fileName, format);
        public void SaveDocument(System.IO.Stream stream, DevExpress.Spreadsheet.DocumentFormat format) => workbook.SaveDocument(stream, format);
        /// <summary>
        /// Only the command factory service is registered in this stub, so any other service type
        /// gives null. The DevExpress control provides many built-in services through GetService.
        /// </summary>
        public new object GetService(Type serviceType) => services.TryGetValue(serviceType, out var s) ? s : null;
        public T GetService<T>() where T : class => GetService(typeof(T)) as T;
        public T ReplaceService<T>(T newService) where T : class { var old = GetService<T>(); services[typeof(T)] = newService; return old; }

        // ---- geometry ----
        int ColumnWidth(int c) => ActiveWorksheet.hiddenColumns.Contains(c) ? 0 : Math.Max(1, ActiveWorksheet.Columns[c].WidthInPixels);
        int RowHeight(int r) => ActiveWorksheet.hiddenRows.Contains(r) ? 0 : Math.Max(1, (int)Math.Round(ActiveWorksheet.Rows[r].Height * 96 / 72));
        Rectangle GridArea => new Rectangle(RowHeaderWidth, ColumnHeaderHeight, Math.Max(0, ClientSize.Width - vscroll.Width - RowHeaderWidth), Math.Max(0, ClientSize.Height - hscroll.Height - TabsHeight - ColumnHeaderHeight));
        int ColumnX(int c) { int x = RowHeaderWidth; for (int i = firstColumn; i < c; i++) x += ColumnWidth(i); return x; }
        int RowY(int r) { int y = ColumnHeaderHeight; for (int i = firstRow; i < r; i++) y += RowHeight(i); return y; }
        (int r, int c)? HitCell(Point p)
        {
            var area = GridArea;
            if (!area.Contains(p)) return null;
            int c = firstColumn, x = RowHeaderWidth; while (x + ColumnWidth(c) <= p.X && c < Worksheet.MaxColumns - 1) x += ColumnWidth(c++);
            int r = firstRow, y = ColumnHeaderHeight; while (y + RowHeight(r) <= p.Y && r < Worksheet.MaxRows - 1) y += RowHeight(r++);
            return (r, c);
        }
        List<(Rectangle rect, Worksheet sheet)> TabRects(Graphics g)
        {
            var list = new List<(Rectangle, Worksheet)>();
            int x = 4, y = ClientSize.Height - hscroll.Height - TabsHeight;
            foreach (var s in workbook.Worksheets.Where(w => w.Visible))
            {
                int w = (int)g.MeasureString(s.Name, Font).Width + 16;
                list.Add((new Rectangle(x, y, w, TabsHeight - 2), s)); x += w + 2;
            }
            return list;
        }

        // ---- painting ----
        internal static string Display(CellValue v, string numberFormat)
        {
            // The Excel number format code is passed straight to .NET numeric formatting, so most
            // codes render differently from DevExpress, which applies Excel's format rules. A code
            // that .NET rejects falls back to the plain value text.
            if (v.IsNumeric && !string.IsNullOrEmpty(numberFormat) && numberFormat != "General")
                try { return v.NumericValue.ToString(numberFormat.Replace("\"", "'"), CultureInfo.CurrentCulture); } catch (FormatException) { }
            if (v.IsDateTime) return v.DateTimeValue.ToShortDateString();
            return v.ToString();
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics; var sheet = ActiveWorksheet; if (sheet == null) return;
            sheet.Book.CalculatePending();
            var area = GridArea;
            bool lines = sheet.ActiveView.ShowGridlines;
            using (var gridPen = new Pen(Color.Gainsboro))
            using (var headerBrush = new SolidBrush(SystemColors.Control))
            {
                g.FillRectangle(headerBrush, 0, 0, ClientSize.Width, ColumnHeaderHeight);
                g.FillRectangle(headerBrush, 0, 0, RowHeaderWidth, ClientSize.Height);
                var sel = sheet.Selection;
                int x = RowHeaderWidth;
                for (int c = firstColumn; x < area.Right && c < Worksheet.MaxColumns; c++)
                {
                    int w = ColumnWidth(c); if (w == 0) continue;
                    var hr = new Rectangle(x, 0, w, ColumnHeaderHeight);
                    g.DrawRectangle(Pens.Silver, hr);
                    TextRenderer.DrawText(g, A1.ColumnName(c), Font, hr, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                    int y = ColumnHeaderHeight;
                    for (int r = firstRow; y < area.Bottom && r < Worksheet.MaxRows; r++)
                    {
                        int h = RowHeight(r); if (h == 0) continue;
                        var rect = new Rectangle(x, y, w, h);
                        var d = sheet.Data(r, c, false);
                        var f = d?.Format ?? sheet.DefaultFormat(r, c);
                        if (f.Fill.PatternType != PatternType.None && !f.Fill.Back.IsEmpty) using (var b = new SolidBrush(f.Fill.Back)) g.FillRectangle(b, rect);
                        if (lines) g.DrawRectangle(gridPen, rect);
                        if (d != null && !d.Value.IsEmpty)
                        {
                            var style = (f.Font.Bold ? FontStyle.Bold : 0) | (f.Font.Italic ? FontStyle.Italic : 0) | (f.Font.Underline != UnderlineType.None ? FontStyle.Underline : 0) | (f.Font.Strike ? FontStyle.Strikeout : 0);
                            using (var font = new Font(f.Font.Name, (float)Math.Max(1, f.Font.Size * 0.75 * 96 / 72), style, GraphicsUnit.Point))
                            {
                                var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
                                var h2 = f.Align.H == SpreadsheetHorizontalAlignment.General ? (d.Value.IsNumeric || d.Value.IsDateTime ? SpreadsheetHorizontalAlignment.Right : SpreadsheetHorizontalAlignment.Left) : f.Align.H;
                                flags |= h2 == SpreadsheetHorizontalAlignment.Right ? TextFormatFlags.Right : h2 == SpreadsheetHorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left;
                                if (f.Align.Wrap) flags |= TextFormatFlags.WordBreak;
                                TextRenderer.DrawText(g, Display(d.Value, f.NumberFormat), font, Rectangle.Inflate(rect, -2, 0), f.Font.Color.IsEmpty ? Color.Black : f.Font.Color, flags);
                            }
                        }
                        void Edge(BorderData b, int x1, int y1, int x2, int y2) { if (b.Style != BorderLineStyle.None) using (var p = new Pen(b.Color.IsEmpty ? Color.Black : b.Color, b.Style == BorderLineStyle.Thick || b.Style == BorderLineStyle.Medium ? 2 : 1)) g.DrawLine(p, x1, y1, x2, y2); }
                        Edge(f.Left, rect.Left, rect.Top, rect.Left, rect.Bottom); Edge(f.Right, rect.Right, rect.Top, rect.Right, rect.Bottom);
                        Edge(f.Top, rect.Left, rect.Top, rect.Right, rect.Top); Edge(f.Bottom, rect.Left, rect.Bottom, rect.Right, rect.Bottom);
                        if (r >= sel.TopRowIndex && r <= sel.BottomRowIndex && c >= sel.LeftColumnIndex && c <= sel.RightColumnIndex && !(r == sel.TopRowIndex && c == sel.LeftColumnIndex))
                            using (var b = new SolidBrush(Color.FromArgb(50, SystemColors.Highlight))) g.FillRectangle(b, rect);
                        y += h;
                    }
                    x += w;
                }
                int yy = ColumnHeaderHeight;
                for (int r = firstRow; yy < area.Bottom && r < Worksheet.MaxRows; r++)
                {
                    int h = RowHeight(r); if (h == 0) continue;
                    var hr = new Rectangle(0, yy, RowHeaderWidth, h);
                    g.DrawRectangle(Pens.Silver, hr);
                    TextRenderer.DrawText(g, (r + 1).ToString(), Font, hr, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                    yy += h;
                }
                if (sel.BottomRowIndex >= firstRow && sel.RightColumnIndex >= firstColumn)
                {
                    int sx = ColumnX(Math.Max(sel.LeftColumnIndex, firstColumn)), sy = RowY(Math.Max(sel.TopRowIndex, firstRow));
                    int ex = ColumnX(Math.Min(sel.RightColumnIndex + 1, firstColumn + 200)), ey = RowY(Math.Min(sel.BottomRowIndex + 1, firstRow + 400));
                    using (var p = new Pen(SystemColors.Highlight, 2)) g.DrawRectangle(p, sx, sy, Math.Max(1, ex - sx), Math.Max(1, ey - sy));
                }
            }
            int tabsTop = ClientSize.Height - hscroll.Height - TabsHeight;
            g.FillRectangle(SystemBrushes.Control, 0, tabsTop, ClientSize.Width, TabsHeight);
            foreach (var (rect, s) in TabRects(g))
            {
                g.FillRectangle(s == sheet ? Brushes.White : SystemBrushes.ControlLight, rect);
                g.DrawRectangle(Pens.Gray, rect);
                TextRenderer.DrawText(g, s.Name, Font, rect, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
        }

        // ---- input ----
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e); Focus();
            if (editor.Visible) CommitEdit();
            using (var g = CreateGraphics())
                foreach (var (rect, s) in TabRects(g)) if (rect.Contains(e.Location)) { ActiveWorksheet = s; return; }
            var hit = HitCell(e.Location);
            if (hit == null) return;
            var (r, c) = hit.Value;
            var sheet = ActiveWorksheet;
            bool inside = r >= sheet.Selection.TopRowIndex && r <= sheet.Selection.BottomRowIndex && c >= sheet.Selection.LeftColumnIndex && c <= sheet.Selection.RightColumnIndex;
            if (e.Button == MouseButtons.Right && inside) { ShowMenu(e.Location); return; }
            if ((ModifierKeys & Keys.Shift) != 0 && anchor != null) Select(anchor.Value, (r, c));
            else { anchor = (r, c); Select((r, c), (r, c)); }
            if (e.Button == MouseButtons.Right) ShowMenu(e.Location);
        }
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Button == MouseButtons.Left && anchor != null && HitCell(e.Location) is (int r, int c) hit) Select(anchor.Value, hit);
        }
        protected override void OnMouseDoubleClick(MouseEventArgs e) { base.OnMouseDoubleClick(e); if (HitCell(e.Location) != null) StartEdit(null); }
        protected override void OnMouseWheel(MouseEventArgs e) { base.OnMouseWheel(e); vscroll.Value = Math.Max(0, Math.Min(vscroll.Maximum, vscroll.Value - Math.Sign(e.Delta) * 3)); }
        void Select((int r, int c) a, (int r, int c) b)
        {
            ActiveWorksheet.Selection = ActiveWorksheet.Range.FromLTRB(Math.Min(a.c, b.c), Math.Min(a.r, b.r), Math.Max(a.c, b.c), Math.Max(a.r, b.r));
        }
        /// <summary>
        /// This stub's context menu has only five row, column and clear items. The DevExpress cell
        /// menu also offers clipboard, formatting and other commands.
        /// </summary>
        void ShowMenu(Point p)
        {
            var menu = new SpreadsheetPopupMenu();
            var sheet = ActiveWorksheet; var sel = sheet.Selection;
            menu.Items.Add(new SpreadsheetMenuItem("Insert Rows", (s, e) => sheet.Rows.Insert(sel.TopRowIndex, sel.RowCount)));
            menu.Items.Add(new SpreadsheetMenuItem("Delete Rows", (s, e) => sheet.Rows.Remove(sel.TopRowIndex, sel.RowCount)));
            menu.Items.Add(new SpreadsheetMenuItem("Insert Columns", (s, e) => sheet.Columns.Insert(sel.LeftColumnIndex, sel.ColumnCount)) { BeginGroup = true });
            menu.Items.Add(new SpreadsheetMenuItem("Delete Columns", (s, e) => sheet.Columns.Remove(sel.LeftColumnIndex, sel.ColumnCount)));
            menu.Items.Add(new SpreadsheetMenuItem("Clear Contents", (s, e) => sel.ClearContents()) { BeginGroup = true });
            // Only the Cell menu type is ever raised here. Right-clicks on headers or sheet tabs
            // fall outside the grid area, so no menu appears. DevExpress shows separate heading
            // and sheet tab menus with their own menu types.
            var args = new PopupMenuShowingEventArgs(menu, SpreadsheetMenuType.Cell);
            PopupMenuShowing?.Invoke(this, args);
            args.Menu?.Show(this, p);
        }
        protected override bool IsInputKey(Keys keyData) => (keyData & Keys.KeyCode) is Keys k && (k == Keys.Up || k == Keys.Down || k == Keys.Left || k == Keys.Right || k == Keys.Tab || k == Keys.Enter) || base.IsInputKey(keyData);
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            // The control's own file shortcuts run their commands through the command factory service, as the ribbon's items do.
            var command = e.KeyData == (Keys.Control | Keys.N) ? SpreadsheetCommandId.FileNew : e.KeyData == (Keys.Control | Keys.O) ? SpreadsheetCommandId.FileOpen
                : e.KeyData == (Keys.Control | Keys.S) ? SpreadsheetCommandId.FileSave : e.KeyData == Keys.F12 ? SpreadsheetCommandId.FileSaveAs : SpreadsheetCommandId.None;
            if (command != SpreadsheetCommandId.None) { GetService<ISpreadsheetCommandFactoryService>()?.CreateCommand(command)?.Execute(); e.Handled = true; return; }
            var sel = ActiveWorksheet.Selection;
            int r = sel.TopRowIndex, c = sel.LeftColumnIndex;
            switch (e.KeyCode)
            {
                case Keys.Up: Move(r - 1, c); break;
                case Keys.Down: case Keys.Enter: Move(r + 1, c); break;
                case Keys.Left: Move(r, c - 1); break;
                case Keys.Right: case Keys.Tab: Move(r, c + 1); break;
                case Keys.F2: StartEdit(null); break;
                case Keys.Delete: if (!ReadOnly) sel.ClearContents(); break;
                default: return;
            }
            e.Handled = true;
        }
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (!e.Handled && !char.IsControl(e.KeyChar)) { StartEdit(e.KeyChar.ToString()); e.Handled = true; }
        }
        void Move(int r, int c)
        {
            r = Math.Max(0, r); c = Math.Max(0, c);
            anchor = (r, c); Select((r, c), (r, c));
            if (r < firstRow) vscroll.Value = r;
            else if (RowY(r + 1) > GridArea.Bottom) vscroll.Value = Math.Min(vscroll.Maximum, firstRow + 1);
            if (c < firstColumn) hscroll.Value = c;
            else if (ColumnX(c + 1) > GridArea.Right) hscroll.Value = Math.Min(hscroll.Maximum, firstColumn + 1);
        }
        void StartEdit(string initial)
        {
            if (ReadOnly) return;
            var cell = ActiveCell;
            if (cell.RowIndex < firstRow || cell.ColumnIndex < firstColumn) return;
            editor.Bounds = new Rectangle(ColumnX(cell.ColumnIndex), RowY(cell.RowIndex), Math.Max(40, ColumnWidth(cell.ColumnIndex)), Math.Max(18, RowHeight(cell.RowIndex)));
            editor.Text = initial ?? (cell.HasFormula ? cell.Formula : cell.Value.ToString());
            editor.Visible = true; editor.Focus(); editor.SelectionStart = editor.Text.Length;
        }
        void OnEditorKey(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) { editor.Visible = false; Focus(); e.Handled = true; }
            else if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) { CommitEdit(); Focus(); var a = ActiveCell; Move(e.KeyCode == Keys.Enter ? a.RowIndex + 1 : a.RowIndex, e.KeyCode == Keys.Tab ? a.ColumnIndex + 1 : a.ColumnIndex); e.Handled = e.SuppressKeyPress = true; }
        }
        /// <summary>Writes the editor's text: a formula when it starts with "=", else a number, boolean or text.</summary>
        void CommitEdit()
        {
            if (!editor.Visible) return;
            editor.Visible = false;
            var cell = ActiveCell; var old = cell.Value; var text = editor.Text;
            if (text.StartsWith("=")) cell.Formula = text;
            else if (double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out var d)) cell.Value = d;
            else if (bool.TryParse(text, out var b)) cell.Value = b;
            else cell.Value = text;
            workbook.History.Add("Edit " + cell.GetReferenceA1());
            CellValueChanged?.Invoke(this, new SpreadsheetCellEventArgs(cell, old));
        }
    }

    public class SpreadsheetFormulaBarControl : Panel
    {
        readonly TextBox box = new TextBox { Dock = DockStyle.Fill };
        SpreadsheetControl control;
        public SpreadsheetFormulaBarControl() { Height = 22; Controls.Add(box); box.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && control != null) { var c = control.ActiveCell; if (box.Text.StartsWith("=")) c.Formula = box.Text; else c.SetValue(box.Text); } }; }
        public SpreadsheetControl SpreadsheetControl { get => control; set { control = value; if (value != null) value.SelectionChanged += (s, e) => { var c = value.ActiveCell; box.Text = c.HasFormula ? c.Formula : c.Value.ToString(); }; } }
    }
    public class SpreadsheetNameBoxControl : ComboBox
    {
        SpreadsheetControl control;
        public SpreadsheetControl SpreadsheetControl { get => control; set { control = value; if (value != null) value.SelectionChanged += (s, e) => Text = value.Selection.GetReferenceA1(); } }
        public DevExpress.XtraEditors.Repository.RepositoryItemComboBox Properties { get; } = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
        /// <summary>
        /// The name box only displays the current selection's reference. Unlike the DevExpress name
        /// box, typing a reference or name here does not move the selection.
        /// </summary>
        public object EditValue { get => Text; set => Text = Convert.ToString(value); }
    }
}

namespace DevExpress.XtraSpreadsheet.Commands
{
    public enum SpreadsheetCommandId { None = 0, FileNew, FileOpen, FileSave, FileSaveAs, FilePrint, InsertSheetRows, RemoveSheetRows, InsertSheetColumns, RemoveSheetColumns, InsertSheet, RemoveSheet, RenameSheet, EditingClearContents, Undo, Redo }

    /// <summary>A command on the control; Execute runs ExecuteCore.</summary>
    public abstract class SpreadsheetCommand
    {
        protected SpreadsheetCommand() { }
        protected SpreadsheetCommand(ISpreadsheetControl control) { Control = control; }
        public ISpreadsheetControl Control { get; set; }
        protected SpreadsheetControl SpreadsheetControl => Control as SpreadsheetControl;
        public virtual SpreadsheetCommandId Id => SpreadsheetCommandId.None;
        /// <summary>
        /// This stub uses the command class name as the caption. DevExpress commands supply
        /// localized captions such as "New" or "Save".
        /// </summary>
        public virtual string MenuCaption => GetType().Name;
        public virtual string Description => MenuCaption;
        public virtual bool CanExecute() => Control != null;
        public virtual void Execute() { if (CanExecute()) ExecuteCore(); }
        protected virtual void ExecuteCore() { }
    }
    public class CreateEmptyDocumentCommand : SpreadsheetCommand
    {
        public CreateEmptyDocumentCommand() { }
        public CreateEmptyDocumentCommand(ISpreadsheetControl control) : base(control) { }
        public override SpreadsheetCommandId Id => SpreadsheetCommandId.FileNew;
        protected override void ExecuteCore() { if (SpreadsheetControl != null) SpreadsheetControl.CreateNewDocument(); else Control.Document.CreateNewDocument(); }
    }
    public class OpenDocumentCommand : SpreadsheetCommand
    {
        public OpenDocumentCommand() { }
        public OpenDocumentCommand(ISpreadsheetControl control) : base(control) { }
        public override SpreadsheetCommandId Id => SpreadsheetCommandId.FileOpen;
        protected override void ExecuteCore()
        {
            // The dialog offers only Xlsx and all files, and the chosen file is always loaded as
            // Xlsx. The DevExpress open command accepts the other spreadsheet formats it supports.
            using (var d = new OpenFileDialog { Filter = "Excel Workbook (*.xlsx)|*.xlsx|All files (*.*)|*.*" })
                if (d.ShowDialog() == DialogResult.OK) { if (SpreadsheetControl != null) SpreadsheetControl.LoadDocument(d.FileName); else Control.Document.LoadDocument(d.FileName); }
        }
    }
    public class SaveDocumentAsCommand : SpreadsheetCommand
    {
        public SaveDocumentAsCommand() { }
        public SaveDocumentAsCommand(ISpreadsheetControl control) : base(control) { }
        public override SpreadsheetCommandId Id => SpreadsheetCommandId.FileSaveAs;
        protected override void ExecuteCore()
        {
            // Only the Xlsx format is offered and written here. The DevExpress save-as dialog
            // lists the other formats it can export.
            using (var d = new SaveFileDialog { Filter = "Excel Workbook (*.xlsx)|*.xlsx", FileName = System.IO.Path.GetFileName(Control.Document.Path) })
                if (d.ShowDialog() == DialogResult.OK) Control.Document.SaveDocument(d.FileName, DevExpress.Spreadsheet.DocumentFormat.Xlsx);
        }
    }
    public class SaveDocumentCommand : SpreadsheetCommand
    {
        public SaveDocumentCommand() { }
        public SaveDocumentCommand(ISpreadsheetControl control) : base(control) { }
        public override SpreadsheetCommandId Id => SpreadsheetCommandId.FileSave;
        protected override void ExecuteCore()
        {
            if (string.IsNullOrEmpty(Control.Document.Path)) new SaveDocumentAsCommand(Control).Execute();
            else Control.Document.SaveDocument(Control.Document.Path, DevExpress.Spreadsheet.DocumentFormat.Xlsx);
        }
    }
    /// <summary>A command running a delegate on the control's active sheet.</summary>
    internal class SheetCommand : SpreadsheetCommand
    {
        readonly SpreadsheetCommandId id; readonly Action<Worksheet> action;
        public SheetCommand(ISpreadsheetControl c, SpreadsheetCommandId id, Action<Worksheet> action) : base(c) { this.id = id; this.action = action; }
        public override SpreadsheetCommandId Id => id;
        protected override void ExecuteCore() => action(Control.Document.Worksheets.ActiveWorksheet);
    }
}

namespace DevExpress.XtraSpreadsheet.Services
{
    public interface ISpreadsheetCommandFactoryService
    {
        SpreadsheetCommand CreateCommand(SpreadsheetCommandId id);
    }
    /// <summary>Makes the control's built-in commands.</summary>
    public class SpreadsheetCommandFactoryService : ISpreadsheetCommandFactoryService
    {
        readonly ISpreadsheetControl control;
        public SpreadsheetCommandFactoryService(ISpreadsheetControl control) { this.control = control; }
        public virtual SpreadsheetCommand CreateCommand(SpreadsheetCommandId id)
        {
            switch (id)
            {
                case SpreadsheetCommandId.FileNew: return new CreateEmptyDocumentCommand(control);
                case SpreadsheetCommandId.FileOpen: return new OpenDocumentCommand(control);
                case SpreadsheetCommandId.FileSave: return new SaveDocumentCommand(control);
                case SpreadsheetCommandId.FileSaveAs: return new SaveDocumentAsCommand(control);
                case SpreadsheetCommandId.InsertSheetRows: return new SheetCommand(control, id, s => s.Rows.Insert(s.Selection.TopRowIndex, s.Selection.RowCount));
                case SpreadsheetCommandId.RemoveSheetRows: return new SheetCommand(control, id, s => s.Rows.Remove(s.Selection.TopRowIndex, s.Selection.RowCount));
                case SpreadsheetCommandId.InsertSheetColumns: return new SheetCommand(control, id, s => s.Columns.Insert(s.Selection.LeftColumnIndex, s.Selection.ColumnCount));
                case SpreadsheetCommandId.RemoveSheetColumns: return new SheetCommand(control, id, s => s.Columns.Remove(s.Selection.LeftColumnIndex, s.Selection.ColumnCount));
                case SpreadsheetCommandId.InsertSheet: return new SheetCommand(control, id, s => s.Book.Worksheets.ActiveWorksheet = s.Book.Worksheets.Insert(s.Index + 1));
                case SpreadsheetCommandId.RemoveSheet: return new SheetCommand(control, id, s => s.Book.Worksheets.Remove(s));
                case SpreadsheetCommandId.EditingClearContents: return new SheetCommand(control, id, s => s.Selection.ClearContents());
                // FilePrint, RenameSheet, Undo and Redo fall through to null here, so keys or bar
                // items bound to them do nothing. The DevExpress factory returns working commands
                // for these ids.
                default: return null;
            }
        }
    }
    /// <summary>Hands every call on to the wrapped factory; subclasses replace single commands.</summary>
    public class SpreadsheetCommandFactoryServiceWrapper : ISpreadsheetCommandFactoryService
    {
        public SpreadsheetCommandFactoryServiceWrapper(ISpreadsheetCommandFactoryService service) { Service = service; }
        public ISpreadsheetCommandFactoryService Service { get; }
        public virtual SpreadsheetCommand CreateCommand(SpreadsheetCommandId id) => Service?.CreateCommand(id);
    }
}

namespace DevExpress.XtraSpreadsheet.Menu
{
    public enum SpreadsheetMenuType { None = 0, ColumnHeading = 1, RowHeading = 2, SheetTab = 3, Picture = 4, Chart = 5, Comment = 6, Cell = 7 }
    public class SpreadsheetMenuItem : DXMenuItem
    {
        public SpreadsheetMenuItem() { }
        public SpreadsheetMenuItem(string caption, EventHandler click) : base(caption, click) { }
        public SpreadsheetMenuItem(string caption, EventHandler click, Image image) : base(caption, click, image) { }
    }
    public class SpreadsheetPopupMenu : DXPopupMenu { }
}

namespace DevExpress.XtraSpreadsheet.Design
{
    public class RepositoryItemSpreadsheetFontSizeEdit : DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    {
        public RepositoryItemSpreadsheetFontSizeEdit() { foreach (var s in new[] { 8, 9, 10, 11, 12, 14, 16, 18, 20, 24, 28, 36, 48, 72 }) Items.Add(s); }
        public SpreadsheetControl Control { get; set; }
    }
}

namespace DevExpress.XtraSpreadsheet.UI
{
    using DevExpress.XtraBars;
    using DevExpress.XtraBars.Ribbon;
    /// <summary>Ties the spreadsheet bar items to a control: a click runs the item's command through the control's command factory.</summary>
    public class SpreadsheetBarController : Component, ISupportInitialize
    {
        public SpreadsheetBarController() { }
        public SpreadsheetBarController(IContainer c) { c?.Add(this); }
        public SpreadsheetControl Control { get; set; }
        public List<BarItem> BarItems { get; } = new List<BarItem>();
        public void BeginInit() { }
        public void EndInit() { foreach (var i in BarItems.OfType<ISpreadsheetCommandItem>()) i.Controller = this; }
        internal void Run(string commandName)
        {
            if (Control == null || !Enum.TryParse<SpreadsheetCommandId>(commandName, out var id)) return;
            var factory = Control.GetService<ISpreadsheetCommandFactoryService>();
            factory?.CreateCommand(id)?.Execute();
        }
    }
    internal interface ISpreadsheetCommandItem { SpreadsheetBarController Controller { get; set; } }
    public class SpreadsheetCommandBarButtonItem : BarButtonItem, ISpreadsheetCommandItem
    {
        public string CommandName { get; set; }
        public SpreadsheetBarController Controller { get; set; }
        protected internal override void OnClick(BarItemLink link) { base.OnClick(link); Controller?.Run(CommandName); }
    }
    public class SpreadsheetCommandBarCheckItem : BarCheckItem, ISpreadsheetCommandItem
    {
        public string CommandName { get; set; }
        public SpreadsheetBarController Controller { get; set; }
        protected internal override void OnClick(BarItemLink link) { base.OnClick(link); Controller?.Run(CommandName); }
    }
    public class SpreadsheetCommandBarSubItem : BarSubItem { public string CommandName { get; set; } }
    public class SpreadsheetCommandBarButtonGalleryDropDownItem : SpreadsheetCommandBarButtonItem { }
    public class SpreadsheetCommandGalleryBarItem : RibbonGalleryBarItem { public string CommandName { get; set; } }
    public class SpreadsheetEditItem : BarEditItem { }
    public class ChangeBorderLineColorItem : SpreadsheetEditItem { }
    public class ChangeBorderLineStyleItem : SpreadsheetCommandBarSubItem { }
    public class ChangeCellFillColorItem : SpreadsheetEditItem { }
    public class ChangeFontColorItem : SpreadsheetEditItem { }
    public class ChangeFontNameItem : SpreadsheetEditItem { }
    public class ChangeFontSizeItem : SpreadsheetEditItem { }
    public class ChangeNumberFormatItem : SpreadsheetEditItem { }
    public class ChangeSheetTabColorItem : SpreadsheetEditItem { }
    public class DefinedNameListItem : SpreadsheetCommandBarSubItem { }
    public class RenameTableItem : SpreadsheetEditItem { }
    public class PageSetupPaperKindItem : SpreadsheetCommandBarSubItem { }
    /// <summary>Spreadsheet ribbon pages, groups and categories: captions taken from their class names.</summary>
    public class SpreadsheetRibbonPage : RibbonPage { public SpreadsheetRibbonPage() { Text = SpreadsheetUI.Caption(GetType().Name, "RibbonPage"); } }
    public class SpreadsheetRibbonPageGroup : RibbonPageGroup { public SpreadsheetRibbonPageGroup() { Text = SpreadsheetUI.Caption(GetType().Name, "RibbonPageGroup"); } }
    public class SpreadsheetRibbonPageCategory : RibbonPageCategory { public SpreadsheetRibbonPageCategory() { Text = SpreadsheetUI.Caption(GetType().Name, "RibbonPageCategory"); } }
    internal static class SpreadsheetUI
    {
        internal static string Caption(string typeName, string suffix) => System.Text.RegularExpressions.Regex.Replace(typeName.EndsWith(suffix) ? typeName.Substring(0, typeName.Length - suffix.Length) : typeName, "(?<=[a-z])(?=[A-Z])", " ");
    }
    public class AlignmentRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ArrangeRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class CellsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChangesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartToolsRibbonPageCategory : SpreadsheetRibbonPageCategory { }
    public class ChartsDesignDataRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsDesignLayoutsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsDesignRibbonPage : SpreadsheetRibbonPage { }
    public class ChartsDesignStylesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsDesignTypeRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsFormatArrangeRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsFormatRibbonPage : SpreadsheetRibbonPage { }
    public class ChartsLayoutAnalysisRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsLayoutAxesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsLayoutLabelsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ChartsLayoutRibbonPage : SpreadsheetRibbonPage { }
    public class ChartsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ClipboardRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class CommentsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class CommonRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class DataRibbonPage : SpreadsheetRibbonPage { }
    public class DataToolsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class DrawingFormatArrangeRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class DrawingFormatRibbonPage : SpreadsheetRibbonPage { }
    public class DrawingToolsRibbonPageCategory : SpreadsheetRibbonPageCategory { }
    public class EditingRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FontRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FormulaAuditingRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FormulaCalculationRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FormulaDefinedNamesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FormulasRibbonPage : SpreadsheetRibbonPage { }
    public class FunctionLibraryRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class FunctionsCompatibilityItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsDateAndTimeItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsEngineeringItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsFinancialItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsInformationItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsLogicalItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsLookupAndReferenceItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsMathAndTrigonometryItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsStatisticalItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsTextItem : SpreadsheetCommandBarSubItem { }
    public class FunctionsWebItem : SpreadsheetCommandBarSubItem { }
    public class GalleryChangeStyleItem : SpreadsheetCommandGalleryBarItem { }
    public class GalleryChartLayoutItem : SpreadsheetCommandGalleryBarItem { }
    public class GalleryChartStyleItem : SpreadsheetCommandGalleryBarItem { }
    public class GalleryFormatAsTableItem : SpreadsheetCommandGalleryBarItem { }
    public class GalleryPivotStylesItem : SpreadsheetCommandGalleryBarItem { }
    public class GalleryTableStylesItem : SpreadsheetCommandGalleryBarItem { }
    public class HomeRibbonPage : SpreadsheetRibbonPage { }
    public class IllustrationsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class InsertRibbonPage : SpreadsheetRibbonPage { }
    public class LinksRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class NumberRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class OutlineRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PageLayoutRibbonPage : SpreadsheetRibbonPage { }
    public class PageSetupPrintRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PageSetupRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PageSetupShowRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PictureFormatArrangeRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PictureFormatRibbonPage : SpreadsheetRibbonPage { }
    public class PictureToolsRibbonPageCategory : SpreadsheetRibbonPageCategory { }
    public class PivotTableAnalyzeActionsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzeActiveFieldRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzeCalculationsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzeDataRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzeGroupRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzePivotTableRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableAnalyzeRibbonPage : SpreadsheetRibbonPage { }
    public class PivotTableAnalyzeShowRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableDesignLayoutRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableDesignPivotTableStyleOptionsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableDesignPivotTableStylesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class PivotTableDesignRibbonPage : SpreadsheetRibbonPage { }
    public class PivotTableToolsRibbonPageCategory : SpreadsheetRibbonPageCategory { }
    public class ReviewRibbonPage : SpreadsheetRibbonPage { }
    public class ShowRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class SortAndFilterRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class StylesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class SymbolsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class TablePropertiesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class TableStyleOptionsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class TableStylesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class TableToolsDesignRibbonPage : SpreadsheetRibbonPage { }
    public class TableToolsRibbonPageCategory : SpreadsheetRibbonPageCategory { }
    public class TableToolsRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class TablesRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ViewRibbonPage : SpreadsheetRibbonPage { }
    public class WindowRibbonPageGroup : SpreadsheetRibbonPageGroup { }
    public class ZoomRibbonPageGroup : SpreadsheetRibbonPageGroup { }
}
