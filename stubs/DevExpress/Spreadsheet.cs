// Stand-in for DevExpress's Spreadsheet document model: an in-memory workbook of worksheets, cells, formats, styles, names, custom XML, comments, pictures and charts.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using DevExpress.Spreadsheet.Charts;

namespace DevExpress.Spreadsheet
{
    /// <summary>
    /// Keeps a workbook in memory. Each worksheet stores its cells in a dictionary keyed by row
    /// times 16384 plus column. Format accessors write through IFormatHost into each cell's own
    /// FormatData copy. Inserting or deleting rows and columns moves cells, sizes, defined names
    /// and comments. Formulas are calculated, and files read and written, through XlsxFile.
    /// </summary>
    public enum DocumentFormat { Undefined, Xlsx, Xlsm, Xls, Csv, Text }
    public enum CellValueType { None, Boolean, Error, Numeric, DateTime, Text, Unknown }
    public enum SpreadsheetHorizontalAlignment { General, Left, Center, Right, Fill, Justify, CenterContinuous, Distributed }
    public enum SpreadsheetVerticalAlignment { Top, Center, Bottom, Justify, Distributed }
    public enum BorderLineStyle { None, Thin, Medium, Dashed, Dotted, Thick, Double, Hair, MediumDashed, DashDot, MediumDashDot, DashDotDot, MediumDashDotDot, SlantDashDot }
    public enum DiagonalBorderType { None, Up, Down, UpAndDown }
    public enum FillType { Pattern, Gradient }
    public enum PatternType { None, Solid, MediumGray, DarkGray, LightGray, DarkHorizontal, DarkVertical, DarkDown, DarkUp, DarkGrid, DarkTrellis, LightHorizontal, LightVertical, LightDown, LightUp, LightGrid, LightTrellis, Gray125, Gray0625 }
    public enum SpreadsheetFontStyle { Regular, Bold, Italic, BoldItalic }
    public enum ScriptType { None, Superscript, Subscript }
    public enum UnderlineType { None, Single, Double, SingleAccounting, DoubleAccounting }
    [Flags] public enum ReferenceElement { None = 0, ColumnAbsolute = 1, RowAbsolute = 2, IncludeSheetName = 4, ThisSheet = 8 }
    public enum DeleteMode { ShiftCellsUp, ShiftCellsLeft, EntireRow, EntireColumn }
    public enum InsertCellsMode { ShiftCellsDown, ShiftCellsRight, EntireRow, EntireColumn }
    public enum WorksheetVisibilityType { Visible, Hidden, VeryHidden }
    public enum BuiltInStyleId { Normal, Comma, Currency, Percent, Comma0, Currency0, Note, WarningText, Title, Heading1, Heading2, Heading3, Heading4, Input, Output, Calculation, CheckCell, LinkedCell, Total, Good, Bad, Neutral, Hyperlink, FollowedHyperlink, Explanatory }

    /// <summary>A cell's value: empty, number, text, boolean, date or error.</summary>
    public class CellValue : IEquatable<CellValue>
    {
        readonly object value;
        public CellValueType Type { get; }
        CellValue(object v, CellValueType t) { value = v; Type = t; }
        public static readonly CellValue Empty = new CellValue(null, CellValueType.None);
        public bool IsEmpty => Type == CellValueType.None;
        public bool IsText => Type == CellValueType.Text;
        public bool IsNumeric => Type == CellValueType.Numeric;
        public bool IsBoolean => Type == CellValueType.Boolean;
        public bool IsDateTime => Type == CellValueType.DateTime;
        public string TextValue => Type == CellValueType.Text ? (string)value : null;
        public double NumericValue => Type == CellValueType.Numeric ? (double)value : Type == CellValueType.DateTime ? ((DateTime)value).ToOADate() : Type == CellValueType.Boolean ? ((bool)value ? 1 : 0) : 0;
        public bool BooleanValue => Type == CellValueType.Boolean && (bool)value;
        public DateTime DateTimeValue => Type == CellValueType.DateTime ? (DateTime)value : Type == CellValueType.Numeric ? DateTime.FromOADate((double)value) : DateTime.MinValue;
        public static CellValue FromObject(object o)
        {
            switch (o)
            {
                case null: return Empty;
                case DBNull _: return Empty;
                case CellValue cv: return cv;
                case string s: return s.Length == 0 ? Empty : new CellValue(s, CellValueType.Text);
                case bool b: return new CellValue(b, CellValueType.Boolean);
                case DateTime d: return new CellValue(d, CellValueType.DateTime);
                case char c: return new CellValue(c.ToString(), CellValueType.Text);
                case Enum e: return new CellValue(e.ToString(), CellValueType.Text);
                case IConvertible ic when IsNumber(o): return new CellValue(ic.ToDouble(CultureInfo.InvariantCulture), CellValueType.Numeric);
                default: return new CellValue(o.ToString(), CellValueType.Text);
            }
        }
        internal static CellValue Error(string code) => new CellValue(code, CellValueType.Error);
        static bool IsNumber(object o) => o is double || o is float || o is decimal || o is int || o is long || o is short || o is byte || o is uint || o is ulong || o is ushort || o is sbyte;
        public object ToObject() => value;
        public override string ToString() => Type == CellValueType.Numeric ? ((double)value).ToString(CultureInfo.CurrentCulture) : Type == CellValueType.Boolean ? ((bool)value ? "TRUE" : "FALSE") : Type == CellValueType.DateTime ? ((DateTime)value).ToString(CultureInfo.CurrentCulture) : (string)value ?? "";
        public bool Equals(CellValue o) => o is object && o.Type == Type && Equals(o.value, value);
        public override bool Equals(object obj) => Equals(obj as CellValue);
        public override int GetHashCode() => value?.GetHashCode() ?? 0;
        public static bool operator ==(CellValue a, CellValue b) => ReferenceEquals(a, b) || (a is object && a.Equals(b));
        public static bool operator !=(CellValue a, CellValue b) => !(a == b);
        public static implicit operator CellValue(string v) => FromObject(v);
        public static implicit operator CellValue(double v) => FromObject(v);
        public static implicit operator CellValue(int v) => FromObject(v);
        public static implicit operator CellValue(long v) => FromObject(v);
        public static implicit operator CellValue(decimal v) => FromObject(v);
        public static implicit operator CellValue(float v) => FromObject(v);
        public static implicit operator CellValue(bool v) => FromObject(v);
        public static implicit operator CellValue(DateTime v) => FromObject(v);
        public static implicit operator CellValue(char v) => FromObject(v);
    }
    public class ErrorValueInfo { internal ErrorValueInfo(string name) { Name = name; } public string Name { get; } public override string ToString() => Name; }

    // ---- stored formats ----
    internal class FontData { public string Name = "Calibri"; public double Size = 11; public Color Color = Color.Black; public bool Bold, Italic, Strike; public ScriptType Script; public UnderlineType Underline; public FontData Clone() => (FontData)MemberwiseClone(); }
    internal class FillData { public Color Back = Color.Empty, Pattern = Color.Empty; public PatternType PatternType; public FillType FillType; public FillData Clone() => (FillData)MemberwiseClone(); }
    internal class AlignData { public SpreadsheetHorizontalAlignment H; public SpreadsheetVerticalAlignment V = SpreadsheetVerticalAlignment.Bottom; public bool Wrap, Shrink; public int Indent, Rotation; public AlignData Clone() => (AlignData)MemberwiseClone(); }
    internal class BorderData { public BorderLineStyle Style; public Color Color = Color.Black; public BorderData Clone() => (BorderData)MemberwiseClone(); }
    internal class FormatData
    {
        public FontData Font = new FontData(); public FillData Fill = new FillData(); public AlignData Align = new AlignData();
        public BorderData Left = new BorderData(), Top = new BorderData(), Right = new BorderData(), Bottom = new BorderData(), Diagonal = new BorderData();
        public DiagonalBorderType DiagonalType;
        public string NumberFormat = "General";
        public bool Locked = true, Hidden;
        public Style Style;
        public FormatData Clone()
        {
            var f = (FormatData)MemberwiseClone();
            f.Font = Font.Clone(); f.Fill = Fill.Clone(); f.Align = Align.Clone();
            f.Left = Left.Clone(); f.Top = Top.Clone(); f.Right = Right.Clone(); f.Bottom = Bottom.Clone(); f.Diagonal = Diagonal.Clone();
            return f;
        }
    }
    internal class CellData { public CellValue Value = CellValue.Empty; public string Formula; public FormatData Format; public object Tag; }

    /// <summary>What a set of format accessors works on: cells at positions inside a bounding box.</summary>
    internal interface IFormatHost
    {
        IEnumerable<(int r, int c, FormatData f)> Formats(bool create);
        int Top { get; }
        int Left { get; }
        int Bottom { get; }
        int Right { get; }
        void Changed();
    }

    public class Alignment
    {
        readonly IFormatHost h;
        internal Alignment(IFormatHost h) { this.h = h; }
        AlignData First => h.Formats(false).Select(x => x.f.Align).FirstOrDefault() ?? new AlignData();
        void Set(Action<AlignData> a) { foreach (var x in h.Formats(true)) a(x.f.Align); h.Changed(); }
        public SpreadsheetHorizontalAlignment Horizontal { get => First.H; set => Set(a => a.H = value); }
        public SpreadsheetVerticalAlignment Vertical { get => First.V; set => Set(a => a.V = value); }
        public bool WrapText { get => First.Wrap; set => Set(a => a.Wrap = value); }
        public bool ShrinkToFit { get => First.Shrink; set => Set(a => a.Shrink = value); }
        public int Indent { get => First.Indent; set => Set(a => a.Indent = value); }
        public int RotationAngle { get => First.Rotation; set => Set(a => a.Rotation = value); }
    }
    public class Fill
    {
        readonly IFormatHost h;
        internal Fill(IFormatHost h) { this.h = h; }
        FillData First => h.Formats(false).Select(x => x.f.Fill).FirstOrDefault() ?? new FillData();
        void Set(Action<FillData> a) { foreach (var x in h.Formats(true)) a(x.f.Fill); h.Changed(); }
        public Color BackgroundColor { get => First.Back; set => Set(f => { f.Back = value; if (f.PatternType == PatternType.None && !value.IsEmpty) f.PatternType = PatternType.Solid; if (value.IsEmpty) f.PatternType = PatternType.None; }); }
        public Color PatternColor { get => First.Pattern; set => Set(f => f.Pattern = value); }
        public PatternType PatternType { get => First.PatternType; set => Set(f => f.PatternType = value); }
        public FillType FillType { get => First.FillType; set => Set(f => f.FillType = value); }
    }
    public class SpreadsheetFont
    {
        readonly IFormatHost h;
        internal SpreadsheetFont(IFormatHost h) { this.h = h; }
        FontData First => h.Formats(false).Select(x => x.f.Font).FirstOrDefault() ?? new FontData();
        void Set(Action<FontData> a) { foreach (var x in h.Formats(true)) a(x.f.Font); h.Changed(); }
        public string Name { get => First.Name; set => Set(f => f.Name = value); }
        public double Size { get => First.Size; set => Set(f => f.Size = value); }
        public Color Color { get => First.Color; set => Set(f => f.Color = value); }
        public bool Bold { get => First.Bold; set => Set(f => f.Bold = value); }
        public bool Italic { get => First.Italic; set => Set(f => f.Italic = value); }
        public bool Strikethrough { get => First.Strike; set => Set(f => f.Strike = value); }
        public ScriptType Script { get => First.Script; set => Set(f => f.Script = value); }
        public UnderlineType UnderlineType { get => First.Underline; set => Set(f => f.Underline = value); }
        public SpreadsheetFontStyle FontStyle
        {
            get { var f = First; return f.Bold && f.Italic ? SpreadsheetFontStyle.BoldItalic : f.Bold ? SpreadsheetFontStyle.Bold : f.Italic ? SpreadsheetFontStyle.Italic : SpreadsheetFontStyle.Regular; }
            set => Set(f => { f.Bold = value == SpreadsheetFontStyle.Bold || value == SpreadsheetFontStyle.BoldItalic; f.Italic = value == SpreadsheetFontStyle.Italic || value == SpreadsheetFontStyle.BoldItalic; });
        }
    }
    public class Protection
    {
        readonly IFormatHost h;
        internal Protection(IFormatHost h) { this.h = h; }
        FormatData First => h.Formats(false).Select(x => x.f).FirstOrDefault() ?? new FormatData();
        void Set(Action<FormatData> a) { foreach (var x in h.Formats(true)) a(x.f); h.Changed(); }
        public bool Locked { get => First.Locked; set => Set(f => f.Locked = value); }
        public bool Hidden { get => First.Hidden; set => Set(f => f.Hidden = value); }
    }
    public enum BorderEdge { Left, Top, Right, Bottom, InsideHorizontal, InsideVertical }
    /// <summary>One edge of the borders of a range (outer edges, or the lines inside it).</summary>
    public class Border
    {
        readonly IFormatHost h; readonly BorderEdge edge;
        internal Border(IFormatHost h, BorderEdge edge) { this.h = h; this.edge = edge; }
        IEnumerable<BorderData> Targets(bool create)
        {
            foreach (var x in h.Formats(create))
                switch (edge)
                {
                    case BorderEdge.Left: if (x.c == h.Left) yield return x.f.Left; break;
                    case BorderEdge.Right: if (x.c == h.Right) yield return x.f.Right; break;
                    case BorderEdge.Top: if (x.r == h.Top) yield return x.f.Top; break;
                    case BorderEdge.Bottom: if (x.r == h.Bottom) yield return x.f.Bottom; break;
                    case BorderEdge.InsideHorizontal: if (x.r < h.Bottom) yield return x.f.Bottom; if (x.r > h.Top) yield return x.f.Top; break;
                    case BorderEdge.InsideVertical: if (x.c < h.Right) yield return x.f.Right; if (x.c > h.Left) yield return x.f.Left; break;
                }
        }
        BorderData First => Targets(false).FirstOrDefault() ?? new BorderData();
        public BorderLineStyle LineStyle { get => First.Style; set { foreach (var b in Targets(true).ToList()) b.Style = value; h.Changed(); } }
        public Color Color { get => First.Color; set { foreach (var b in Targets(true).ToList()) b.Color = value; h.Changed(); } }
    }
    public class Borders
    {
        readonly IFormatHost h;
        internal Borders(IFormatHost h) { this.h = h; }
        public Border LeftBorder => new Border(h, BorderEdge.Left);
        public Border TopBorder => new Border(h, BorderEdge.Top);
        public Border RightBorder => new Border(h, BorderEdge.Right);
        public Border BottomBorder => new Border(h, BorderEdge.Bottom);
        public Border InsideHorizontalBorders => new Border(h, BorderEdge.InsideHorizontal);
        public Border InsideVerticalBorders => new Border(h, BorderEdge.InsideVertical);
        FormatData First => h.Formats(false).Select(x => x.f).FirstOrDefault() ?? new FormatData();
        void Set(Action<FormatData> a) { foreach (var x in h.Formats(true)) a(x.f); h.Changed(); }
        public Color DiagonalBorderColor { get => First.Diagonal.Color; set => Set(f => f.Diagonal.Color = value); }
        public BorderLineStyle DiagonalBorderLineStyle { get => First.Diagonal.Style; set => Set(f => f.Diagonal.Style = value); }
        public DiagonalBorderType DiagonalBorderType { get => First.DiagonalType; set => Set(f => f.DiagonalType = value); }
        public void SetOutsideBorders(Color color, BorderLineStyle style)
        {
            foreach (var b in new[] { LeftBorder, TopBorder, RightBorder, BottomBorder }) { b.LineStyle = style; b.Color = color; }
        }
        public void SetAllBorders(Color color, BorderLineStyle style)
        {
            SetOutsideBorders(color, style);
            foreach (var b in new[] { InsideHorizontalBorders, InsideVerticalBorders }) { b.LineStyle = style; b.Color = color; }
        }
    }

    /// <summary>Format properties shared by ranges and styles.</summary>
    public abstract class Formatting
    {
        internal abstract IFormatHost Host { get; }
        public Alignment Alignment => new Alignment(Host);
        public Borders Borders => new Borders(Host);
        public Fill Fill => new Fill(Host);
        public SpreadsheetFont Font => new SpreadsheetFont(Host);
        public Protection Protection => new Protection(Host);
        public virtual string NumberFormat
        {
            get => Host.Formats(false).Select(x => x.f.NumberFormat).FirstOrDefault() ?? "General";
            set { foreach (var x in Host.Formats(true)) x.f.NumberFormat = value ?? "General"; Host.Changed(); }
        }
        public Color FillColor { get => Fill.BackgroundColor; set => Fill.BackgroundColor = value; }
    }

    /// <summary>A named cell style of the workbook; its format is copied into the cells it is applied to.</summary>
    public class Style : Formatting, IFormatHost
    {
        internal readonly FormatData Data = new FormatData();
        internal Style(Workbook wb, string name, bool builtIn) { workbook = wb; Name = name; BuiltIn = builtIn; Data.Style = this; }
        readonly Workbook workbook;
        internal override IFormatHost Host => this;
        public string Name { get; set; }
        public bool BuiltIn { get; }
        public bool IsDeleted { get; internal set; }
        public void BeginUpdate() { }
        public void EndUpdate() { }
        /// <summary>The style's font as a drawing font.</summary>
        public System.Drawing.Font ToFont()
        {
            var f = Data.Font;
            var st = (f.Bold ? FontStyle.Bold : 0) | (f.Italic ? FontStyle.Italic : 0) | (f.Underline != UnderlineType.None ? FontStyle.Underline : 0) | (f.Strike ? FontStyle.Strikeout : 0);
            return new System.Drawing.Font(f.Name, (float)f.Size, st, GraphicsUnit.Point);
        }
        public void CopyFrom(Style source) { var d = source.Data.Clone(); CopyData(d); }
        public void CopyFrom(BuiltInStyleId id) => CopyFrom(workbook.Styles[id]);
        internal void CopyData(FormatData d) { Data.Font = d.Font; Data.Fill = d.Fill; Data.Align = d.Align; Data.Left = d.Left; Data.Top = d.Top; Data.Right = d.Right; Data.Bottom = d.Bottom; Data.NumberFormat = d.NumberFormat; Data.Locked = d.Locked; Data.Hidden = d.Hidden; }
        public override string ToString() => Name;
        IEnumerable<(int r, int c, FormatData f)> IFormatHost.Formats(bool create) { yield return (0, 0, Data); }
        int IFormatHost.Top => 0; int IFormatHost.Left => 0; int IFormatHost.Bottom => 0; int IFormatHost.Right => 0;
        void IFormatHost.Changed() { if (workbook != null) workbook.Modified = true; }
    }
    public class StyleCollection : IEnumerable<Style>
    {
        readonly List<Style> styles = new List<Style>();
        readonly Workbook wb;
        internal StyleCollection(Workbook wb)
        {
            this.wb = wb;
            foreach (BuiltInStyleId id in Enum.GetValues(typeof(BuiltInStyleId))) styles.Add(new Style(wb, id.ToString(), true));
            this[BuiltInStyleId.Title].Font.Size = 18; this[BuiltInStyleId.Heading1].Font.Bold = true; this[BuiltInStyleId.Heading1].Font.Size = 15;
            this[BuiltInStyleId.Total].Font.Bold = true; this[BuiltInStyleId.Percent].NumberFormat = "0%"; this[BuiltInStyleId.Comma].NumberFormat = "#,##0.00";
        }
        public int Count => styles.Count;
        public Style this[int index] => styles[index];
        public Style this[string name] => styles.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public Style this[BuiltInStyleId id] => this[id.ToString()];
        public bool Contains(string name) => this[name] != null;
        public Style Add(string name)
        {
            if (Contains(name)) throw new ArgumentException("A style with this name already exists: " + name);
            var s = new Style(wb, name, false);
            s.CopyFrom(this[BuiltInStyleId.Normal]);
            styles.Add(s); wb.Modified = true;
            return s;
        }
        public void Remove(Style style) { if (style != null && !style.BuiltIn) { styles.Remove(style); style.IsDeleted = true; } }
        public void Remove(string name) => Remove(this[name]);
        public IEnumerator<Style> GetEnumerator() => styles.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A1 references: parsing and writing.</summary>
    internal static class A1
    {
        public static string ColumnName(int col) { var sb = new StringBuilder(); col++; while (col > 0) { int m = (col - 1) % 26; sb.Insert(0, (char)('A' + m)); col = (col - 1) / 26; } return sb.ToString(); }
        public static int ColumnIndex(string letters) { int n = 0; foreach (var ch in letters.ToUpperInvariant()) n = n * 26 + (ch - 'A' + 1); return n - 1; }
        static readonly Regex Part = new Regex(@"^\$?(?<c>[A-Za-z]{1,3})?\$?(?<r>\d+)?$");
        public static string QuoteSheet(string name) => Regex.IsMatch(name, @"^[A-Za-z_][A-Za-z0-9_.]*$") ? name : "'" + name.Replace("'", "''") + "'";
        /// <summary>Splits "Sheet!A1:B2" into sheet name (or null) and box; false when the text is no reference.</summary>
        public static bool TryParse(string text, out string sheet, out int top, out int left, out int bottom, out int right)
        {
            sheet = null; top = left = bottom = right = -1;
            if (string.IsNullOrWhiteSpace(text)) return false;
            var t = text.Trim().TrimStart('=');
            int bang = t.LastIndexOf('!');
            if (bang >= 0)
            {
                sheet = t.Substring(0, bang);
                if (sheet.StartsWith("'") && sheet.EndsWith("'")) sheet = sheet.Substring(1, sheet.Length - 2).Replace("''", "'");
                t = t.Substring(bang + 1);
            }
            var parts = t.Split(':');
            if (parts.Length > 2) return false;
            var a = Part.Match(parts[0]); var b = Part.Match(parts[parts.Length - 1]);
            if (!a.Success || !b.Success || parts[0].Length == 0) return false;
            bool aCol = a.Groups["c"].Success, aRow = a.Groups["r"].Success, bCol = b.Groups["c"].Success, bRow = b.Groups["r"].Success;
            if (!aCol && !aRow) return false;
            left = aCol ? ColumnIndex(a.Groups["c"].Value) : 0;
            right = bCol ? ColumnIndex(b.Groups["c"].Value) : (aCol && !aRow ? left : Worksheet.MaxColumns - 1);
            top = aRow ? int.Parse(a.Groups["r"].Value) - 1 : 0;
            bottom = bRow ? int.Parse(b.Groups["r"].Value) - 1 : (aRow && !aCol ? top : Worksheet.MaxRows - 1);
            if (!aCol) { left = 0; right = Worksheet.MaxColumns - 1; }
            if (!aRow) { top = 0; bottom = Worksheet.MaxRows - 1; }
            if (top > bottom) { var x = top; top = bottom; bottom = x; }
            if (left > right) { var x = left; left = right; right = x; }
            return top >= 0 && left >= 0;
        }
        public static string Cell(int r, int c, bool absCol, bool absRow) => (absCol ? "$" : "") + ColumnName(c) + (absRow ? "$" : "") + (r + 1);
        public static string Box(int top, int left, int bottom, int right, bool absCol, bool absRow)
        {
            if (left == 0 && right == Worksheet.MaxColumns - 1) return (absRow ? "$" : "") + (top + 1) + ":" + (absRow ? "$" : "") + (bottom + 1);
            if (top == 0 && bottom == Worksheet.MaxRows - 1) return (absCol ? "$" : "") + ColumnName(left) + ":" + (absCol ? "$" : "") + ColumnName(right);
            var s = Cell(top, left, absCol, absRow);
            return top == bottom && left == right ? s : s + ":" + Cell(bottom, right, absCol, absRow);
        }
    }

    /// <summary>A rectangle of cells on a worksheet (or the union of several).</summary>
    public class Range : Formatting, IEnumerable<Cell>, IFormatHost
    {
        internal readonly List<Range> areas;
        internal Range(Worksheet sheet, int top, int left, int bottom, int right)
        {
            Worksheet = sheet; TopRowIndex = Math.Max(0, top); LeftColumnIndex = Math.Max(0, left);
            BottomRowIndex = Math.Max(TopRowIndex, bottom); RightColumnIndex = Math.Max(LeftColumnIndex, right);
        }
        internal Range(List<Range> areas) : this(areas[0].Worksheet, areas.Min(a => a.TopRowIndex), areas.Min(a => a.LeftColumnIndex), areas.Max(a => a.BottomRowIndex), areas.Max(a => a.RightColumnIndex)) { this.areas = areas; }
        public Worksheet Worksheet { get; }
        public int TopRowIndex { get; }
        public int LeftColumnIndex { get; }
        public int BottomRowIndex { get; }
        public int RightColumnIndex { get; }
        public int RowIndex => TopRowIndex;
        public int ColumnIndex => LeftColumnIndex;
        public int RowCount => BottomRowIndex - TopRowIndex + 1;
        public int ColumnCount => RightColumnIndex - LeftColumnIndex + 1;
        public int Count => Areas.Sum(a => a.RowCount * a.ColumnCount);
        public IList<Range> Areas => areas ?? (IList<Range>)new List<Range> { this };
        /// <summary>The cell at an index counted row by row.</summary>
        public Cell this[int index] => Worksheet.Cells[TopRowIndex + index / ColumnCount, LeftColumnIndex + index % ColumnCount];
        public Cell this[int rowOffset, int columnOffset] => Worksheet.Cells[TopRowIndex + rowOffset, LeftColumnIndex + columnOffset];
        internal override IFormatHost Host => this;
        int IFormatHost.Top => TopRowIndex; int IFormatHost.Left => LeftColumnIndex; int IFormatHost.Bottom => BottomRowIndex; int IFormatHost.Right => RightColumnIndex;
        void IFormatHost.Changed() => Worksheet.Touch();
        /// <summary>Positions covered; a whole-row or whole-column box is limited to the cells in use.</summary>
        internal IEnumerable<(int r, int c)> Positions()
        {
            foreach (var a in Areas)
            {
                int bottom = a.BottomRowIndex, right = a.RightColumnIndex;
                if ((long)a.RowCount * a.ColumnCount > 200000)
                {
                    var used = Worksheet.UsedBox();
                    bottom = Math.Min(bottom, Math.Max(a.TopRowIndex, used.bottom)); right = Math.Min(right, Math.Max(a.LeftColumnIndex, used.right));
                }
                for (int r = a.TopRowIndex; r <= bottom; r++) for (int c = a.LeftColumnIndex; c <= right; c++) yield return (r, c);
            }
        }
        IEnumerable<(int r, int c, FormatData f)> IFormatHost.Formats(bool create)
        {
            foreach (var (r, c) in Positions())
            {
                var d = create ? Worksheet.Data(r, c, true) : Worksheet.Data(r, c, false);
                yield return (r, c, d?.Format ?? (create ? null : Worksheet.DefaultFormat(r, c)));
            }
        }
        public CellValue Value
        {
            get { var d = Worksheet.Data(TopRowIndex, LeftColumnIndex, false); if (d?.Formula != null) Worksheet.Book.CalculatePending(); return d?.Value ?? CellValue.Empty; }
            set { foreach (var (r, c) in Positions()) { var d = Worksheet.Data(r, c, true); d.Value = value ?? CellValue.Empty; d.Formula = null; } Worksheet.Touch(); }
        }
        public void SetValue(object value) => Value = CellValue.FromObject(value);
        public string Formula
        {
            get { var d = Worksheet.Data(TopRowIndex, LeftColumnIndex, false); return d?.Formula ?? (d == null || d.Value.IsEmpty ? "" : d.Value.ToString()); }
            set
            {
                foreach (var (r, c) in Positions())
                {
                    var d = Worksheet.Data(r, c, true);
                    if (!string.IsNullOrEmpty(value) && value.StartsWith("=")) { d.Formula = value; d.Value = CellValue.Empty; }
                    else { d.Formula = null; d.Value = CellValue.FromObject(value); }
                }
                Worksheet.Touch();
            }
        }
        public bool HasFormula => !string.IsNullOrEmpty(Worksheet.Data(TopRowIndex, LeftColumnIndex, false)?.Formula);
        /// <summary>
        /// Gives the value's plain ToString text and ignores the cell's NumberFormat, unlike
        /// DevExpress, where the display text follows the number format.
        /// </summary>
        public string DisplayText => Value.ToString();
        public Style Style
        {
            get => (Worksheet.Data(TopRowIndex, LeftColumnIndex, false)?.Format ?? Worksheet.DefaultFormat(TopRowIndex, LeftColumnIndex)).Style;
            set
            {
                if (value == null) return;
                foreach (var (r, c) in Positions()) { var d = Worksheet.Data(r, c, true); d.Format = value.Data.Clone(); d.Format.Style = value; }
                Worksheet.Touch();
            }
        }
        public double RowHeight { get => Worksheet.Rows[TopRowIndex].Height; set { for (int r = TopRowIndex; r <= Math.Min(BottomRowIndex, TopRowIndex + 100000); r++) Worksheet.Rows[r].Height = value; } }
        public double ColumnWidth { get => Worksheet.Columns[LeftColumnIndex].Width; set { for (int c = LeftColumnIndex; c <= RightColumnIndex; c++) Worksheet.Columns[c].Width = value; } }
        public object Tag { get => Worksheet.Data(TopRowIndex, LeftColumnIndex, false)?.Tag; set => Worksheet.Data(TopRowIndex, LeftColumnIndex, true).Tag = value; }
        public string GetReferenceA1() => GetReferenceA1(ReferenceElement.None);
        public string GetReferenceA1(ReferenceElement options)
        {
            bool ac = options.HasFlag(ReferenceElement.ColumnAbsolute), ar = options.HasFlag(ReferenceElement.RowAbsolute);
            var s = string.Join(",", Areas.Select(a => A1.Box(a.TopRowIndex, a.LeftColumnIndex, a.BottomRowIndex, a.RightColumnIndex, ac, ar)));
            return options.HasFlag(ReferenceElement.IncludeSheetName) ? A1.QuoteSheet(Worksheet.Name) + "!" + s : s;
        }
        public Formatting BeginUpdateFormatting() => this;
        public void EndUpdateFormatting(Formatting formatting) => Worksheet.Touch();
        public void Clear() { foreach (var (r, c) in Positions().ToList()) Worksheet.Remove(r, c); Worksheet.Touch(); }
        public void ClearContents() { foreach (var (r, c) in Positions().ToList()) { var d = Worksheet.Data(r, c, false); if (d != null) { d.Value = CellValue.Empty; d.Formula = null; } } Worksheet.Touch(); }
        public Range Offset(int rows, int columns) => new Range(Worksheet, TopRowIndex + rows, LeftColumnIndex + columns, BottomRowIndex + rows, RightColumnIndex + columns);
        public Range Resize(int rows, int columns) => new Range(Worksheet, TopRowIndex, LeftColumnIndex, TopRowIndex + rows - 1, LeftColumnIndex + columns - 1);
        public Range Union(Range other) => new Range(Areas.Concat(other.Areas).ToList());
        public Range Intersect(Range other)
        {
            int t = Math.Max(TopRowIndex, other.TopRowIndex), l = Math.Max(LeftColumnIndex, other.LeftColumnIndex), b = Math.Min(BottomRowIndex, other.BottomRowIndex), r = Math.Min(RightColumnIndex, other.RightColumnIndex);
            return t <= b && l <= r ? new Range(Worksheet, t, l, b, r) : null;
        }
        public bool IsIntersecting(Range other) => Intersect(other) != null;
        /// <summary>Copies values, formulas and formats from another range.</summary>
        public void CopyFrom(Range source)
        {
            var cells = source.Positions().Select(p => (p.r - source.TopRowIndex, p.c - source.LeftColumnIndex, source.Worksheet.Data(p.r, p.c, false))).ToList();
            foreach (var (dr, dc, d) in cells)
            {
                if (d == null) { Worksheet.Remove(TopRowIndex + dr, LeftColumnIndex + dc); continue; }
                var t = Worksheet.Data(TopRowIndex + dr, LeftColumnIndex + dc, true);
                t.Value = d.Value; t.Formula = d.Formula; t.Format = d.Format?.Clone();
            }
            Worksheet.Touch();
        }
        /// <summary>Moves the cells' content and formats to the range starting at the target's top-left cell, as cut and paste does; a defined name within the moved cells moves with them.</summary>
        public void MoveTo(Range target)
        {
            var cells = Positions().Select(p => (p.r - TopRowIndex, p.c - LeftColumnIndex, Worksheet.Data(p.r, p.c, false))).ToList();
            foreach (var (r, c) in Positions().ToList()) Worksheet.Remove(r, c);
            foreach (var (dr, dc, d) in cells) if (d != null) target.Worksheet.Put(target.TopRowIndex + dr, target.LeftColumnIndex + dc, d);
            int rows = target.TopRowIndex - TopRowIndex, columns = target.LeftColumnIndex - LeftColumnIndex;
            foreach (var n in Worksheet.Book.AllDefinedNames())
                if (n.Range is Range named && named.Worksheet == Worksheet && Intersect(named)?.Equals(named) == true)
                    n.Range = new Range(target.Worksheet, named.TopRowIndex + rows, named.LeftColumnIndex + columns, named.BottomRowIndex + rows, named.RightColumnIndex + columns);
            Worksheet.Touch(); target.Worksheet.Touch();
        }
        public IEnumerator<Cell> GetEnumerator() { foreach (var (r, c) in Positions()) yield return Worksheet.Cells[r, c]; }
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public override string ToString() => GetReferenceA1(ReferenceElement.IncludeSheetName | ReferenceElement.ColumnAbsolute | ReferenceElement.RowAbsolute);
        public override bool Equals(object obj) => obj is Range o && o.Worksheet == Worksheet && o.TopRowIndex == TopRowIndex && o.LeftColumnIndex == LeftColumnIndex && o.BottomRowIndex == BottomRowIndex && o.RightColumnIndex == RightColumnIndex;
        public override int GetHashCode() => TopRowIndex * 31 + LeftColumnIndex;
    }
    public class Cell : Range
    {
        internal Cell(Worksheet sheet, int row, int col) : base(sheet, row, col, row, col) { }
        public new int RowIndex => TopRowIndex;
        public new int ColumnIndex => LeftColumnIndex;
    }
    public class Row : Range
    {
        internal Row(Worksheet s, int index) : base(s, index, 0, index, Worksheet.MaxColumns - 1) { }
        public int Index => TopRowIndex;
        public double Height { get => Worksheet.rowHeights.TryGetValue(Index, out var h) ? h : Worksheet.DefaultRowHeight; set { Worksheet.rowHeights[Index] = value; Worksheet.Touch(); } }
        public bool Visible { get => !Worksheet.hiddenRows.Contains(Index); set { if (value) Worksheet.hiddenRows.Remove(Index); else Worksheet.hiddenRows.Add(Index); Worksheet.Touch(); } }
        public void Insert() => Worksheet.Rows.Insert(Index);
        public void Delete() => Worksheet.Rows.Remove(Index);
        /// <summary>
        /// Only drops the custom height so the row falls back to DefaultRowHeight, unlike
        /// DevExpress, which fits the height to the row's content.
        /// </summary>
        public void AutoFit() { Worksheet.rowHeights.Remove(Index); Worksheet.Touch(); }
        public void Group() { }
        /// <summary>True when the sheet's selection covers this row.</summary>
        public bool Selected => Worksheet.Selection.Areas.Any(a => Index >= a.TopRowIndex && Index <= a.BottomRowIndex);
    }
    public class Column : Range
    {
        internal Column(Worksheet s, int index) : base(s, 0, index, Worksheet.MaxRows - 1, index) { }
        public int Index => LeftColumnIndex;
        public string Heading => A1.ColumnName(Index);
        /// <summary>Width in points.</summary>
        public double Width { get => Worksheet.columnWidths.TryGetValue(Index, out var w) ? w : Worksheet.DefaultColumnWidth; set { Worksheet.columnWidths[Index] = value; Worksheet.Touch(); } }
        public double WidthInCharacters { get => Width / 7.0 * 96 / 72; set => Width = value * 7.0 * 72 / 96; }
        public int WidthInPixels { get => (int)Math.Round(Width * 96 / 72); set => Width = value * 72.0 / 96; }
        public bool Visible { get => !Worksheet.hiddenColumns.Contains(Index); set { if (value) Worksheet.hiddenColumns.Remove(Index); else Worksheet.hiddenColumns.Add(Index); Worksheet.Touch(); } }
        public void Insert() => Worksheet.Columns.Insert(Index);
        public void Delete() => Worksheet.Columns.Remove(Index);
        /// <summary>Sets the width to fit the longest text in the column.</summary>
        public void AutoFit()
        {
            // Estimates the width from character count rather than measuring the text in its font,
            // unlike DevExpress: each character counts 5.5 points plus 6, with at least 12, so a
            // longest text of 10 characters gives 61.
            var cells = Worksheet.cells.Where(k => (int)(k.Key % Worksheet.MaxColumns) == Index).Select(k => k.Value).ToList();
            if (cells.Any(d => d.Formula != null)) Worksheet.Book.CalculatePending();
            var texts = cells.Select(d => d.Value.ToString()).ToList();
            Width = texts.Count == 0 ? Worksheet.DefaultColumnWidth : Math.Max(12, texts.Max(t => t.Length) * 5.5 + 6);
        }
        public void Group() { }
    }
    public class RowCollection : IEnumerable<Row>
    {
        readonly Worksheet s;
        internal RowCollection(Worksheet s) { this.s = s; }
        public Row this[int index] => new Row(s, index);
        public Row this[string heading] => new Row(s, int.Parse(heading) - 1);
        public int LastUsedIndex => s.UsedBox().bottom;
        public void Insert(int index) => Insert(index, 1);
        public void Insert(int index, int count) => s.Shift(true, index, count);
        public void Remove(int index) => Remove(index, 1);
        public void Remove(int index, int count) => s.Shift(true, index + count, -count);
        public void Hide(int first, int last) { for (int i = first; i <= last; i++) this[i].Visible = false; }
        public void Unhide(int first, int last) { for (int i = first; i <= last; i++) this[i].Visible = true; }
        public void AutoFit(int first, int last) { for (int i = first; i <= last; i++) this[i].AutoFit(); }
        public IEnumerator<Row> GetEnumerator() { for (int i = 0; i <= s.UsedBox().bottom; i++) yield return this[i]; }
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    public class ColumnCollection : IEnumerable<Column>
    {
        readonly Worksheet s;
        internal ColumnCollection(Worksheet s) { this.s = s; }
        public Column this[int index] => new Column(s, index);
        public Column this[string heading] => new Column(s, A1.ColumnIndex(heading));
        public int LastUsedIndex => s.UsedBox().right;
        public void Insert(int index) => Insert(index, 1);
        public void Insert(int index, int count) => s.Shift(false, index, count);
        public void Remove(int index) => Remove(index, 1);
        public void Remove(int index, int count) => s.Shift(false, index + count, -count);
        public void AutoFit(int first, int last) { for (int i = first; i <= last; i++) this[i].AutoFit(); }
        public void Hide(int first, int last) { for (int i = first; i <= last; i++) this[i].Visible = false; }
        public void Unhide(int first, int last) { for (int i = first; i <= last; i++) this[i].Visible = true; }
        public IEnumerator<Column> GetEnumerator() { for (int i = 0; i <= s.UsedBox().right; i++) yield return this[i]; }
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    public class CellCollection : IEnumerable<Cell>
    {
        readonly Worksheet s;
        internal CellCollection(Worksheet s) { this.s = s; }
        public Cell this[int row, int column] => new Cell(s, row, column);
        public Cell this[string reference] { get { var r = s.Range[reference]; return new Cell(s, r.TopRowIndex, r.LeftColumnIndex); } }
        public IEnumerator<Cell> GetEnumerator() => s.cells.Keys.OrderBy(k => k).Select(k => new Cell(s, (int)(k / Worksheet.MaxColumns), (int)(k % Worksheet.MaxColumns))).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    public interface IRangeProvider
    {
        Range this[string reference] { get; }
        Range FromLTRB(int leftColumnIndex, int topRowIndex, int rightColumnIndex, int bottomRowIndex);
        Range Parse(string reference);
    }
    internal class RangeProvider : IRangeProvider
    {
        readonly Worksheet s;
        internal RangeProvider(Worksheet s) { this.s = s; }
        public Range this[string reference] => Parse(reference);
        public Range FromLTRB(int l, int t, int r, int b) => new Range(s, t, l, b, r);
        public Range Parse(string reference)
        {
            var parts = reference.Split(',').Select(p => p.Trim()).ToList();
            var areas = new List<Range>();
            foreach (var p in parts)
            {
                var dn = s.DefinedNames.GetDefinedName(p) ?? s.Workbook.DefinedNames.GetDefinedName(p);
                if (dn?.Range != null) { areas.Add(dn.Range); continue; }
                if (!A1.TryParse(p, out var sheetName, out var t, out var l, out var b, out var r)) throw new ArgumentException("Invalid reference: " + reference);
                var sheet = sheetName == null ? s : s.Workbook.Worksheets[sheetName] ?? throw new ArgumentException("Unknown worksheet: " + sheetName);
                areas.Add(new Range(sheet, t, l, b, r));
            }
            return areas.Count == 1 ? areas[0] : new Range(areas);
        }
    }

    public class WorksheetView
    {
        internal WorksheetView(Worksheet s) { sheet = s; }
        readonly Worksheet sheet;
        bool grid = true, headings = true;
        public bool ShowGridlines { get => grid; set { grid = value; sheet.Touch(); } }
        public bool ShowHeadings { get => headings; set { headings = value; sheet.Touch(); } }
        public int Zoom { get; set; } = 100;
        public int FrozenRows { get; internal set; }
        public int FrozenColumns { get; internal set; }
    }

    public class Comment
    {
        internal Comment(Worksheet s, Cell cell, string author, string text) { Worksheet = s; Reference = cell; Author = author; Text = text; }
        public Worksheet Worksheet { get; }
        public Cell Reference { get; internal set; }
        public string Author { get; set; }
        /// <summary>The comment's whole text; setting it leaves one run.</summary>
        public string Text { get => string.Concat(Runs.Select(r => r.Text)); set { Runs.Clear(); Runs.Add(value ?? ""); } }
        public bool Visible { get; set; }
        public CommentRunCollection Runs { get; } = new CommentRunCollection();
    }
    /// <summary>A piece of comment text with its own font.</summary>
    public class CommentRun : IFormatHost
    {
        readonly FormatData format = new FormatData();
        internal CommentRun(string text) { Text = text; }
        public string Text { get; set; }
        public SpreadsheetFont Font => new SpreadsheetFont(this);
        IEnumerable<(int r, int c, FormatData f)> IFormatHost.Formats(bool create) { yield return (0, 0, format); }
        int IFormatHost.Top => 0; int IFormatHost.Left => 0; int IFormatHost.Bottom => 0; int IFormatHost.Right => 0;
        void IFormatHost.Changed() { }
    }
    public class CommentRunCollection : IEnumerable<CommentRun>
    {
        readonly List<CommentRun> runs = new List<CommentRun>();
        public int Count => runs.Count;
        public CommentRun this[int i] => runs[i];
        public CommentRun Add(string text) { var r = new CommentRun(text); runs.Add(r); return r; }
        public CommentRun Insert(int index, string text) { var r = new CommentRun(text); runs.Insert(index, r); return r; }
        public void RemoveAt(int index) => runs.RemoveAt(index);
        public void Clear() => runs.Clear();
        public IEnumerator<CommentRun> GetEnumerator() => runs.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    public class CommentCollection : IEnumerable<Comment>
    {
        readonly Worksheet s; internal readonly List<Comment> list = new List<Comment>();
        internal CommentCollection(Worksheet s) { this.s = s; }
        public int Count => list.Count;
        public Comment this[int i] => list[i];
        public Comment Add(Cell cell, string author, string text) { list.RemoveAll(x => x.Reference.Equals(cell)); var c = new Comment(s, cell, author, text); list.Add(c); s.Touch(); return c; }
        public Comment Add(Range range, string author, string text) => Add(s.Cells[range.TopRowIndex, range.LeftColumnIndex], author, text);
        public void Remove(Comment c) { list.Remove(c); s.Touch(); }
        public void Clear() => list.Clear();
        public IEnumerator<Comment> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A drawing placed over cells (picture or chart).</summary>
    public abstract class Shape
    {
        protected Shape(Worksheet s) { Worksheet = s; }
        public Worksheet Worksheet { get; }
        public string Name { get; set; }
        public int Id { get; internal set; }
        public Cell TopLeftCell { get; set; }
        public Cell BottomRightCell { get; set; }
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public bool Visible { get; set; } = true;
        public void Move(float dy, float dx) { Top += dy; Left += dx; }
        public void SetSize(float width, float height) { Width = width; Height = height; }
        public abstract void Delete();
    }
    public class Picture : Shape
    {
        internal Picture(Worksheet s, Image image) : base(s) { Image = image; }
        public Image Image { get; }
        public override void Delete() { Worksheet.Pictures.list.Remove(this); Worksheet.Touch(); }
    }
    public class PictureCollection : IEnumerable<Picture>
    {
        readonly Worksheet s; internal readonly List<Picture> list = new List<Picture>();
        internal PictureCollection(Worksheet s) { this.s = s; }
        public int Count => list.Count;
        public Picture this[int i] => list[i];
        public Picture AddPicture(Image image, Cell topLeft) { var p = new Picture(s, image) { Name = "Picture " + (list.Count + 1), TopLeftCell = topLeft, Width = image?.Width ?? 0, Height = image?.Height ?? 0, Id = s.Book.NextShapeId() }; list.Add(p); s.Touch(); return p; }
        public Picture AddPicture(Image image, Range range) { var p = AddPicture(image, s.Cells[range.TopRowIndex, range.LeftColumnIndex]); p.BottomRightCell = s.Cells[range.BottomRowIndex, range.RightColumnIndex]; return p; }
        public Picture AddPicture(string fileName, Cell topLeft) => AddPicture(Image.FromFile(fileName), topLeft);
        public Picture AddPicture(Image image, float left, float top) { var p = AddPicture(image, s.Cells[0, 0]); p.Left = left; p.Top = top; return p; }
        public IList<Picture> GetPicturesByName(string name) => list.Where(p => p.Name == name).ToList();
        public IEnumerator<Picture> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A name for a range or a formula; scoped to the workbook or to one sheet.</summary>
    public class DefinedName
    {
        internal DefinedName(Workbook wb, Worksheet scope, string name, string refersTo) { workbook = wb; Scope = scope; Name = name; RefersTo = refersTo; }
        readonly Workbook workbook;
        string refersTo = "";
        public string Name { get; set; }
        public string Comment { get; set; } = "";
        public bool Hidden { get; set; }
        public Worksheet Scope { get; }
        public string RefersTo { get => refersTo; set => refersTo = string.IsNullOrEmpty(value) ? "" : value.StartsWith("=") ? value : "=" + value; }
        /// <summary>The range the name refers to, or Nothing when it refers to no valid range.</summary>
        public Range Range
        {
            get
            {
                if (refersTo.Contains("#REF!")) return null;
                if (!A1.TryParse(refersTo, out var sheetName, out var t, out var l, out var b, out var r)) return null;
                var sheet = sheetName == null ? (Scope ?? workbook.Worksheets.ActiveWorksheet) : workbook.Worksheets[sheetName];
                return sheet == null ? null : new Range(sheet, t, l, b, r);
            }
            set => RefersTo = value == null ? "#REF!" : value.GetReferenceA1(ReferenceElement.IncludeSheetName | ReferenceElement.ColumnAbsolute | ReferenceElement.RowAbsolute);
        }
        public override string ToString() => Name;
    }
    public class DefinedNameCollection : IEnumerable<DefinedName>
    {
        readonly Workbook wb; readonly Worksheet scope;
        internal readonly List<DefinedName> list = new List<DefinedName>();
        internal DefinedNameCollection(Workbook wb, Worksheet scope) { this.wb = wb; this.scope = scope; }
        public int Count => list.Count;
        public DefinedName this[int i] => list[i];
        public DefinedName Add(string name, string refersTo)
        {
            if (string.IsNullOrWhiteSpace(name) || !Regex.IsMatch(name, @"^[\p{L}_\\][\p{L}\p{N}_.\\]*$")) throw new ArgumentException("Invalid defined name: " + name);
            if (Contains(name)) throw new ArgumentException("The defined name already exists: " + name);
            var d = new DefinedName(wb, scope, name, refersTo); list.Add(d); wb.Modified = true; return d;
        }
        public DefinedName GetDefinedName(string name) => list.FirstOrDefault(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => GetDefinedName(name) != null;
        public bool Remove(string name) { var d = GetDefinedName(name); return d != null && Remove(d); }
        public bool Remove(DefinedName name) { var ok = list.Remove(name); if (ok) wb.Modified = true; return ok; }
        public void RemoveAt(int index) => list.RemoveAt(index);
        public void Clear() => list.Clear();
        public IEnumerator<DefinedName> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class CustomXmlPart
    {
        internal CustomXmlPart(XmlDocument doc) { CustomXmlPartDocument = doc; }
        public XmlDocument CustomXmlPartDocument { get; }
    }
    public class CustomXmlPartCollection : IEnumerable<CustomXmlPart>
    {
        readonly List<CustomXmlPart> list = new List<CustomXmlPart>();
        readonly Workbook wb;
        internal CustomXmlPartCollection(Workbook wb) { this.wb = wb; }
        public int Count => list.Count;
        public CustomXmlPart this[int index] => list[index];
        public CustomXmlPart Add() => Add(new XmlDocument());
        public CustomXmlPart Add(string xml) { var d = new XmlDocument(); d.LoadXml(xml); return Add(d); }
        public CustomXmlPart Add(XmlDocument doc) { var p = new CustomXmlPart(doc); list.Add(p); wb.Modified = true; return p; }
        public void RemoveAt(int index) { list.RemoveAt(index); wb.Modified = true; }
        public void Clear() { list.Clear(); wb.Modified = true; }
        public IEnumerator<CustomXmlPart> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>One worksheet: a sparse map of cells with their values, formulas and formats.</summary>
    public class Worksheet : IFormatHost
    {
        public const int MaxRows = 1048576, MaxColumns = 16384;
        internal readonly Dictionary<long, CellData> cells = new Dictionary<long, CellData>();
        internal readonly Dictionary<int, double> rowHeights = new Dictionary<int, double>(), columnWidths = new Dictionary<int, double>();
        internal readonly HashSet<int> hiddenRows = new HashSet<int>(), hiddenColumns = new HashSet<int>();
        string name;
        internal Worksheet(Workbook wb, string name)
        {
            Workbook = wb; this.name = name;
            Cells = new CellCollection(this); Rows = new RowCollection(this); Columns = new ColumnCollection(this);
            Range = new RangeProvider(this); DefinedNames = new DefinedNameCollection(wb, this);
            Comments = new CommentCollection(this); Pictures = new PictureCollection(this); Charts = new ChartCollection(this);
            ActiveView = new WorksheetView(this);
            selection = new Range(this, 0, 0, 0, 0);
        }
        public IWorkbook Workbook { get; }
        internal Workbook Book => (Workbook)Workbook;
        public string Name
        {
            get => name;
            set
            {
                if (string.IsNullOrWhiteSpace(value) || value.Length > 31 || value.IndexOfAny(new[] { ':', '\\', '/', '?', '*', '[', ']' }) >= 0) throw new ArgumentException("Invalid worksheet name: " + value);
                if (Book.Worksheets.Any(w => w != this && string.Equals(w.Name, value, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("A worksheet with this name already exists: " + value);
                var old = name; name = value; Book.OnSheetRenamed(old, value); Touch();
            }
        }
        public int Index => Book.Worksheets.IndexOf(this);
        public WorksheetVisibilityType VisibilityType { get; set; }
        public bool Visible { get => VisibilityType == WorksheetVisibilityType.Visible; set { VisibilityType = value ? WorksheetVisibilityType.Visible : WorksheetVisibilityType.Hidden; Touch(); } }
        public CellCollection Cells { get; }
        public RowCollection Rows { get; }
        public ColumnCollection Columns { get; }
        public IRangeProvider Range { get; }
        public DefinedNameCollection DefinedNames { get; }
        public CommentCollection Comments { get; }
        public PictureCollection Pictures { get; }
        public ChartCollection Charts { get; }
        public WorksheetView ActiveView { get; }
        public double DefaultRowHeight { get; set; } = 15;
        public double DefaultColumnWidth { get; set; } = 48;
        public bool IsProtected { get; private set; }
        public object Tag { get; set; }
        public Cell this[int row, int column] => Cells[row, column];
        public Range this[string reference] => Range[reference];
        Range selection;
        public Range Selection { get => selection; set { if (value != null && value.Worksheet == this) { selection = value; Book.RaiseSelectionChanged(this); } } }
        public Range SelectedCell { get => new Cell(this, selection.TopRowIndex, selection.LeftColumnIndex); set { if (value != null) Selection = value; } }
        public Cell ActiveCell => new Cell(this, selection.TopRowIndex, selection.LeftColumnIndex);
        public Range GetSelectedRanges() => selection;
        /// <summary>Freezes the rows above and the columns left of the given offsets (-1: none).</summary>
        public void FreezePanes(int rowOffset, int columnOffset) { ActiveView.FrozenRows = Math.Max(0, rowOffset + 1); ActiveView.FrozenColumns = Math.Max(0, columnOffset + 1); Touch(); }
        public void UnfreezePanes() { ActiveView.FrozenRows = ActiveView.FrozenColumns = 0; Touch(); }
        public void Calculate() => Book.Calculate();
        public void Clear(Range range) => range.Clear();
        public Range GetUsedRange() { var b = UsedBox(); return new Range(this, b.top, b.left, b.bottom, b.right); }
        public void InsertCells(Range range) => InsertCells(range, InsertCellsMode.ShiftCellsDown);
        public void InsertCells(Range range, InsertCellsMode mode)
        {
            if (mode == InsertCellsMode.EntireRow || (range.LeftColumnIndex == 0 && range.RightColumnIndex == MaxColumns - 1)) Rows.Insert(range.TopRowIndex, range.RowCount);
            else if (mode == InsertCellsMode.EntireColumn) Columns.Insert(range.LeftColumnIndex, range.ColumnCount);
            else Shift(mode == InsertCellsMode.ShiftCellsDown, mode == InsertCellsMode.ShiftCellsDown ? range.TopRowIndex : range.LeftColumnIndex, mode == InsertCellsMode.ShiftCellsDown ? range.RowCount : range.ColumnCount, range);
        }
        public void DeleteCells(Range range) => DeleteCells(range, DeleteMode.ShiftCellsUp);
        public void Delete(Range range, DeleteMode mode) => DeleteCells(range, mode);
        public void Insert(Range range, InsertCellsMode mode) => InsertCells(range, mode);
        /// <summary>Every cell in use, each as a range of its own.</summary>
        public IEnumerable<Range> AllRanges => Cells.Cast<Range>().ToList();
        public void DeleteCells(Range range, DeleteMode mode)
        {
            if (mode == DeleteMode.EntireRow || (range.LeftColumnIndex == 0 && range.RightColumnIndex == MaxColumns - 1)) Rows.Remove(range.TopRowIndex, range.RowCount);
            else if (mode == DeleteMode.EntireColumn || (range.TopRowIndex == 0 && range.BottomRowIndex == MaxRows - 1)) Columns.Remove(range.LeftColumnIndex, range.ColumnCount);
            else if (mode == DeleteMode.ShiftCellsUp) Shift(true, range.BottomRowIndex + 1, -range.RowCount, range);
            else Shift(false, range.RightColumnIndex + 1, -range.ColumnCount, range);
        }
        /// <summary>Writes rows of values (a DataTable, arrays or objects' properties) from a cell on.</summary>
        public void Import(object source, int firstRowIndex, int firstColumnIndex) => Import(source, firstRowIndex, firstColumnIndex, false);
        public void Import(object source, int firstRowIndex, int firstColumnIndex, bool isVertical)
        {
            int r = firstRowIndex;
            if (source is System.Data.DataTable dt)
            {
                foreach (System.Data.DataRow row in dt.Rows) { for (int c = 0; c < dt.Columns.Count; c++) Put(r, firstColumnIndex + c, row[c]); r++; }
            }
            else if (source is Array arr && arr.Rank == 2)
            {
                for (int i = 0; i < arr.GetLength(0); i++) for (int j = 0; j < arr.GetLength(1); j++) Put(firstRowIndex + i, firstColumnIndex + j, arr.GetValue(i, j));
            }
            else if (source is IEnumerable en && !(source is string))
            {
                int i = 0;
                foreach (var item in en)
                {
                    if (item is IEnumerable inner && !(item is string)) { int j = 0; foreach (var v in inner) Put(firstRowIndex + i, firstColumnIndex + j++, v); }
                    else if (isVertical) Put(firstRowIndex + i, firstColumnIndex, item);
                    else Put(firstRowIndex, firstColumnIndex + i, item);
                    i++;
                }
            }
            Touch();
        }
        void Put(int r, int c, object v) { var d = Data(r, c, true); d.Value = CellValue.FromObject(v); d.Formula = null; }
        /// <summary>Sorts the rows of a range by one of its columns (values, formulas and formats move with the rows).</summary>
        public void Sort(Range range, int columnOffset, bool ascending)
        {
            var rows = Enumerable.Range(range.TopRowIndex, range.RowCount).Select(r => Enumerable.Range(range.LeftColumnIndex, range.ColumnCount).Select(c => Data(r, c, false)).ToList()).ToList();
            var key = rows.Select(cells => cells[columnOffset]?.Value ?? CellValue.Empty).ToList();
            var order = Enumerable.Range(0, rows.Count).OrderBy(i => key[i], Comparer<CellValue>.Create(Compare)).ToList();
            if (!ascending) order.Reverse();
            for (int i = 0; i < order.Count; i++) for (int c = 0; c < range.ColumnCount; c++) { var d = rows[order[i]][c]; if (d == null) Remove(range.TopRowIndex + i, range.LeftColumnIndex + c); else Put(range.TopRowIndex + i, range.LeftColumnIndex + c, d); }
            Touch();
        }
        static int Compare(CellValue a, CellValue b)
        {
            if (a.IsEmpty || b.IsEmpty) return a.IsEmpty.CompareTo(b.IsEmpty);
            if ((a.IsNumeric || a.IsDateTime) && (b.IsNumeric || b.IsDateTime)) return a.NumericValue.CompareTo(b.NumericValue);
            if (a.IsNumeric != b.IsNumeric) return a.IsNumeric ? -1 : 1;
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }

        // ---- storage ----
        static long Key(int r, int c) => (long)r * MaxColumns + c;
        internal CellData Data(int r, int c, bool create)
        {
            if (cells.TryGetValue(Key(r, c), out var d)) return d;
            if (!create) return null;
            d = new CellData { Format = DefaultFormat(r, c).Clone() };
            cells[Key(r, c)] = d;
            return d;
        }
        internal FormatData DefaultFormat(int r, int c) { var f = Book.Styles[BuiltInStyleId.Normal].Data; return f; }
        internal void Put(int r, int c, CellData d) => cells[Key(r, c)] = new CellData { Value = d.Value, Formula = d.Formula, Format = d.Format?.Clone(), Tag = d.Tag };
        internal void Remove(int r, int c) => cells.Remove(Key(r, c));
        internal (int top, int left, int bottom, int right) UsedBox()
        {
            if (cells.Count == 0) return (0, 0, 0, 0);
            int t = int.MaxValue, l = int.MaxValue, b = 0, r = 0;
            foreach (var k in cells.Keys) { int row = (int)(k / MaxColumns), col = (int)(k % MaxColumns); t = Math.Min(t, row); b = Math.Max(b, row); l = Math.Min(l, col); r = Math.Max(r, col); }
            return (t, l, b, r);
        }
        internal void Touch() { Book.Modified = true; Book.Changed(); Book.RaiseContentChanged(this); }
        IEnumerable<(int r, int c, FormatData f)> IFormatHost.Formats(bool create) => ((IFormatHost)GetUsedRange()).Formats(create);
        int IFormatHost.Top => 0; int IFormatHost.Left => 0; int IFormatHost.Bottom => UsedBox().bottom; int IFormatHost.Right => UsedBox().right;
        void IFormatHost.Changed() => Touch();

        /// <summary>Inserts (count &gt; 0) or deletes (count &lt; 0) rows or columns at index, moving cells, sizes, names, comments and drawings; a name whose range is deleted becomes #REF!.</summary>
        internal void Shift(bool rows, int index, int count, Range within = null)
        {
            if (count == 0) return;
            int lo = within == null ? 0 : rows ? within.LeftColumnIndex : within.TopRowIndex;
            int hi = within == null ? int.MaxValue : rows ? within.RightColumnIndex : within.BottomRowIndex;
            bool Inside(int other) => other >= lo && other <= hi;
            var moved = new Dictionary<long, CellData>();
            foreach (var kv in cells.ToList())
            {
                int r = (int)(kv.Key / MaxColumns), c = (int)(kv.Key % MaxColumns);
                int pos = rows ? r : c, other = rows ? c : r;
                if (!Inside(other) || pos < index + Math.Min(count, 0)) continue;
                cells.Remove(kv.Key);
                if (count < 0 && pos < index) continue;
                int np = pos + count;
                if (np < 0 || np >= (rows ? MaxRows : MaxColumns)) continue;
                moved[rows ? Key(np, c) : Key(r, np)] = kv.Value;
            }
            foreach (var kv in moved) cells[kv.Key] = kv.Value;
            if (within == null)
            {
                ShiftMap(rows ? rowHeights : columnWidths, index, count);
                ShiftSet(rows ? hiddenRows : hiddenColumns, index, count);
            }
            foreach (var n in Book.AllDefinedNames()) n.RefersTo = ShiftReference(n.RefersTo, n.Scope, rows, index, count, lo, hi);
            foreach (var cm in Comments.list.ToList())
            {
                int p = rows ? cm.Reference.RowIndex : cm.Reference.ColumnIndex;
                if (!Inside(rows ? cm.Reference.ColumnIndex : cm.Reference.RowIndex)) continue;
                if (count < 0 && p >= index + count && p < index) Comments.list.Remove(cm);
                else if (p >= index + Math.Min(count, 0)) cm.Reference = rows ? Cells[p + count, cm.Reference.ColumnIndex] : Cells[cm.Reference.RowIndex, p + count];
            }
            Touch();
        }
        static void ShiftMap(Dictionary<int, double> map, int index, int count)
        {
            var items = map.ToList(); map.Clear();
            foreach (var kv in items) { if (count < 0 && kv.Key >= index + count && kv.Key < index) continue; map[kv.Key >= index + Math.Min(count, 0) && !(count < 0 && kv.Key < index) ? kv.Key + count : kv.Key] = kv.Value; }
        }
        static void ShiftSet(HashSet<int> set, int index, int count)
        {
            var items = set.ToList(); set.Clear();
            foreach (var k in items) { if (count < 0 && k >= index + count && k < index) continue; set.Add(k >= index ? k + count : k); }
        }
        /// <summary>The reference moved as the cells it names move; one without a sheet name refers to the name's own sheet.</summary>
        string ShiftReference(string refersTo, Worksheet scope, bool rows, int index, int count, int lo, int hi)
        {
            if (!A1.TryParse(refersTo, out var sheetName, out var t, out var l, out var b, out var r)) return refersTo;
            if (!string.Equals(sheetName ?? scope?.Name, name, StringComparison.OrdinalIgnoreCase)) return refersTo;
            string prefix = sheetName == null ? "=" : "=" + A1.QuoteSheet(name) + "!";
            int a = rows ? t : l, z = rows ? b : r;
            int oLo = rows ? l : t, oHi = rows ? r : b;
            if (oLo < lo || oHi > hi) return refersTo;
            int max = (rows ? MaxRows : MaxColumns) - 1;
            if (a == 0 && z == max) return refersTo;
            if (count > 0) { if (a >= index) a += count; if (z >= index) z += count; }
            else
            {
                int delFrom = index + count, delTo = index - 1;
                if (a >= delFrom && z <= delTo) return prefix + "#REF!";
                a = a > delTo ? a + count : a >= delFrom ? delFrom : a;
                z = z > delTo ? z + count : z >= delFrom ? delFrom - 1 : z;
            }
            if (rows) { t = a; b = z; } else { l = a; r = z; }
            return prefix + A1.Box(t, l, b, r, true, true);
        }
        public override string ToString() => name;
    }

    public class WorksheetCollection : IEnumerable<Worksheet>
    {
        readonly Workbook wb; internal readonly List<Worksheet> list = new List<Worksheet>();
        int active;
        internal WorksheetCollection(Workbook wb) { this.wb = wb; }
        public int Count => list.Count;
        public Worksheet this[int index] => list[index];
        public Worksheet this[string name] => list.FirstOrDefault(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => this[name] != null;
        public bool Contains(Worksheet sheet) => list.Contains(sheet);
        public int IndexOf(Worksheet sheet) => list.IndexOf(sheet);
        public Worksheet Add() => Insert(list.Count);
        public Worksheet Add(string name) => Insert(list.Count, name);
        public Worksheet Insert(int index) { int n = list.Count + 1; while (Contains("Sheet" + n)) n++; return Insert(index, "Sheet" + n); }
        public Worksheet Insert(int index, string name)
        {
            if (Contains(name)) throw new ArgumentException("A worksheet with this name already exists: " + name);
            var w = new Worksheet(wb, name);
            list.Insert(Math.Max(0, Math.Min(index, list.Count)), w);
            wb.Modified = true; wb.RaiseSheetInserted(name);
            return w;
        }
        public void Remove(Worksheet sheet)
        {
            if (list.Count <= 1) throw new InvalidOperationException("A workbook must contain at least one visible worksheet.");
            var name = sheet.Name;
            foreach (var n in wb.AllDefinedNames().ToList()) if (A1.TryParse(n.RefersTo, out var s, out _, out _, out _, out _) && string.Equals(s, name, StringComparison.OrdinalIgnoreCase)) n.RefersTo = "=#REF!";
            list.Remove(sheet);
            if (active >= list.Count) active = list.Count - 1;
            wb.Modified = true; wb.RaiseSheetRemoved(name);
        }
        public void RemoveAt(int index) => Remove(list[index]);
        public Worksheet ActiveWorksheet
        {
            get => list.Count == 0 ? null : list[Math.Min(active, list.Count - 1)];
            set { int i = list.IndexOf(value); if (i >= 0 && i != active) { active = i; wb.RaiseActiveSheetChanged(); } }
        }
        public IEnumerator<Worksheet> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class SheetInsertedEventArgs : EventArgs { public SheetInsertedEventArgs(string name) { SheetName = name; } public string SheetName { get; } }
    public delegate void SheetInsertedEventHandler(object sender, SheetInsertedEventArgs e);
    public class SheetRemovedEventArgs : EventArgs { public SheetRemovedEventArgs(string name) { SheetName = name; } public string SheetName { get; } }
    public delegate void SheetRemovedEventHandler(object sender, SheetRemovedEventArgs e);
    public class SheetRenamedEventArgs : EventArgs { public SheetRenamedEventArgs(string oldName, string newName) { OldName = oldName; NewName = newName; } public string OldName { get; } public string NewName { get; } }
    public delegate void SheetRenamedEventHandler(object sender, SheetRenamedEventArgs e);
    public class SpreadsheetBeforeExportEventArgs : EventArgs
    {
        public SpreadsheetBeforeExportEventArgs(DocumentFormat format, string path) { DocumentFormat = format; Path = path; }
        public DocumentFormat DocumentFormat { get; }
        public string Path { get; }
        /// <summary>
        /// Always null in this stub, whereas DevExpress passes the export options here.
        /// </summary>
        public object Options => null;
    }
    public delegate void SpreadsheetBeforeExportEventHandler(object sender, SpreadsheetBeforeExportEventArgs e);

    public class DocumentHistory
    {
        internal readonly List<string> steps = new List<string>();
        public int Count => steps.Count;
        public void Clear() => steps.Clear();
        /// <summary>While false, edits are not recorded.</summary>
        public bool IsEnabled { get; set; } = true;
        internal void Add(string step) { if (IsEnabled) steps.Add(step); }
    }

    public interface IWorkbook
    {
        WorksheetCollection Worksheets { get; }
        StyleCollection Styles { get; }
        DefinedNameCollection DefinedNames { get; }
        CustomXmlPartCollection CustomXmlParts { get; }
        DocumentHistory History { get; }
        string Path { get; }
        bool Modified { get; set; }
        void BeginUpdate();
        void EndUpdate();
        void Calculate();
        bool CreateNewDocument();
        bool LoadDocument(string fileName);
        bool LoadDocument(string fileName, DocumentFormat format);
        void SaveDocument(string fileName);
        void SaveDocument(string fileName, DocumentFormat format);
        void SaveDocument(System.IO.Stream stream, DocumentFormat format);
        bool LoadDocument(System.IO.Stream stream, DocumentFormat format);
        event SheetInsertedEventHandler SheetInserted;
        event SpreadsheetBeforeExportEventHandler BeforeExport;
        event EventHandler ContentChanged;
        event EventHandler ModifiedChanged;
    }

    /// <summary>The workbook: sheets, styles, names and custom XML parts; reads and writes .xlsx through ClosedXML.</summary>
    public class Workbook : IWorkbook, IDisposable
    {
        int updates; bool modified;
        public Workbook() { Reset(); }
        internal void Reset(bool withSheet = true)
        {
            Worksheets = new WorksheetCollection(this);
            Styles = new StyleCollection(this);
            DefinedNames = new DefinedNameCollection(this, null);
            CustomXmlParts = new CustomXmlPartCollection(this);
            History = new DocumentHistory();
            if (withSheet) Worksheets.Add("Sheet1");
            shapeId = 0;
            modified = false;
        }
        public WorksheetCollection Worksheets { get; private set; }
        public StyleCollection Styles { get; private set; }
        public DefinedNameCollection DefinedNames { get; private set; }
        public CustomXmlPartCollection CustomXmlParts { get; private set; }
        public DocumentHistory History { get; private set; }
        public string Path { get; internal set; } = "";
        public bool Modified { get => modified; set { if (modified == value) return; modified = value; ModifiedChanged?.Invoke(this, EventArgs.Empty); } }
        public bool IsUpdateLocked => updates > 0;
        public event SheetInsertedEventHandler SheetInserted;
        public event SheetRemovedEventHandler SheetRemoved;
        public event SheetRenamedEventHandler SheetRenamed;
        public event SpreadsheetBeforeExportEventHandler BeforeExport;
        public event EventHandler ContentChanged;
        public event EventHandler ModifiedChanged;
        public event EventHandler SelectionChanged;
        public event EventHandler ActiveSheetChanged;
        public event EventHandler DocumentLoaded;
        internal void RaiseSheetInserted(string name) => SheetInserted?.Invoke(this, new SheetInsertedEventArgs(name));
        internal void RaiseSheetRemoved(string name) => SheetRemoved?.Invoke(this, new SheetRemovedEventArgs(name));
        internal void OnSheetRenamed(string oldName, string newName)
        {
            if (oldName == null) return;
            foreach (var n in AllDefinedNames())
                if (A1.TryParse(n.RefersTo, out var s, out _, out _, out _, out _) && string.Equals(s, oldName, StringComparison.OrdinalIgnoreCase))
                    n.RefersTo = "=" + A1.QuoteSheet(newName) + n.RefersTo.Substring(n.RefersTo.LastIndexOf('!'));
            SheetRenamed?.Invoke(this, new SheetRenamedEventArgs(oldName, newName));
        }
        internal void RaiseContentChanged(Worksheet s) { if (updates == 0) ContentChanged?.Invoke(this, EventArgs.Empty); }
        internal void RaiseSelectionChanged(Worksheet s) => SelectionChanged?.Invoke(this, EventArgs.Empty);
        internal void RaiseActiveSheetChanged() => ActiveSheetChanged?.Invoke(this, EventArgs.Empty);
        internal IEnumerable<DefinedName> AllDefinedNames() => DefinedNames.list.Concat(Worksheets.list.SelectMany(w => w.DefinedNames.list)).ToList();
        int shapeId;
        internal int NextShapeId() => ++shapeId;
        public void BeginUpdate() { updates++; }
        public void EndUpdate() { if (updates > 0 && --updates == 0) ContentChanged?.Invoke(this, EventArgs.Empty); }
        bool calculationPending;
        /// <summary>After a change, formulas wait until a formula's value is read, drawn or saved, and are then calculated by ClosedXML's engine.</summary>
        public void Calculate()
        {
            calculationPending = false;
            if (Worksheets.list.Any(s => s.cells.Values.Any(d => d.Formula != null))) XlsxFile.Calculate(this);
        }
        internal void CalculatePending() { if (calculationPending) Calculate(); }
        internal void Changed() => calculationPending = true;
        public bool CreateNewDocument() { Reset(); Path = ""; return true; }
        public bool LoadDocument(string fileName) => LoadDocument(fileName, DocumentFormat.Xlsx);
        public bool LoadDocument(string fileName, DocumentFormat format)
        {
            using (var fs = System.IO.File.OpenRead(fileName)) LoadDocument(fs, format);
            Path = fileName;
            return true;
        }
        public bool LoadDocument(System.IO.Stream stream, DocumentFormat format)
        {
            // The format argument is not used: the stream is always read as .xlsx, unlike
            // DevExpress, which reads the format it is given.
            XlsxFile.Load(this, stream);
            modified = false;
            DocumentLoaded?.Invoke(this, EventArgs.Empty);
            return true;
        }
        public void SaveDocument(string fileName) => SaveDocument(fileName, DocumentFormat.Xlsx);
        public void SaveDocument(string fileName, DocumentFormat format)
        {
            BeforeExport?.Invoke(this, new SpreadsheetBeforeExportEventArgs(format, fileName));
            // The format argument is not used: the file is always written as .xlsx even when Csv
            // or Xls is asked for, unlike DevExpress.
            using (var ms = new System.IO.MemoryStream()) { XlsxFile.Save(this, ms); System.IO.File.WriteAllBytes(fileName, ms.ToArray()); }
            Path = fileName;
            Modified = false;
        }
        public void SaveDocument(System.IO.Stream stream, DocumentFormat format)
        {
            BeforeExport?.Invoke(this, new SpreadsheetBeforeExportEventArgs(format, null));
            // As with the file overload, the stream is always written as .xlsx whatever format is
            // passed.
            XlsxFile.Save(this, stream);
        }
        public byte[] SaveDocument(DocumentFormat format) { using (var ms = new System.IO.MemoryStream()) { SaveDocument(ms, format); return ms.ToArray(); } }
        public void Dispose() { }
    }
}

namespace DevExpress.Spreadsheet.Charts
{
    public enum ChartType { ColumnClustered, ColumnStacked, ColumnFullStacked, Line, LineMarker, Pie, Pie3D, Doughnut, BarClustered, BarStacked, Area, ScatterMarkers, Radar }
    public enum ChartStyle { Default = 0, Gray = 1, Color = 2, Accent1 = 3, Accent2 = 4 }
    public class ShapeFormat
    {
        public bool NoFill { get; private set; }
        public Color Color { get; private set; }
        public void SetNoFill() { NoFill = true; }
    }
    /// <summary>A data series: category and value ranges.</summary>
    public class Series
    {
        internal Series(Range arguments, Range values, ChartType type) { Arguments = arguments; Values = values; ChartType = type; }
        public ChartType ChartType { get; set; }
        public Range Arguments { get; set; }
        public Range Values { get; set; }
        public string Name { get; set; }
    }
    public class SeriesCollection : IEnumerable<Series>
    {
        readonly List<Series> list = new List<Series>();
        readonly Chart chart;
        internal SeriesCollection(Chart chart) { this.chart = chart; }
        public int Count => list.Count;
        public Series this[int i] => list[i];
        public Series Add(Range arguments, Range values) { var s = new Series(arguments, values, chart.ChartType); list.Add(s); return s; }
        public Series Add(Range values) => Add(null, values);
        public void Remove(Series s) => list.Remove(s);
        public void RemoveAt(int i) => list.RemoveAt(i);
        public void Clear() => list.Clear();
        public IEnumerator<Series> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    /// <summary>A chart kept as data (type, style, series ranges and placement); it is not drawn.</summary>
    public class Chart : Shape
    {
        internal Chart(Worksheet s, ChartType type) : base(s) { ChartType = type; Series = new SeriesCollection(this); }
        public ChartType ChartType { get; set; }
        public ChartStyle Style { get; set; }
        public SeriesCollection Series { get; }
        public ShapeFormat Fill { get; } = new ShapeFormat();
        public ShapeFormat Outline { get; } = new ShapeFormat();
        public string Title { get; set; }
        /// <summary>One series per column of the range: first column the arguments, the others values.</summary>
        public void SelectData(Range range)
        {
            Series.Clear();
            if (range == null) return;
            if (range.ColumnCount == 1) { Series.Add(range); return; }
            var args = new Range(range.Worksheet, range.TopRowIndex, range.LeftColumnIndex, range.BottomRowIndex, range.LeftColumnIndex);
            for (int c = range.LeftColumnIndex + 1; c <= range.RightColumnIndex; c++) Series.Add(args, new Range(range.Worksheet, range.TopRowIndex, c, range.BottomRowIndex, c));
        }
        public override void Delete() => Worksheet.Charts.Remove(this);
    }
    public class ChartCollection : IEnumerable<Chart>
    {
        readonly Worksheet s; readonly List<Chart> list = new List<Chart>();
        internal ChartCollection(Worksheet s) { this.s = s; }
        public int Count => list.Count;
        public Chart this[int i] => list[i];
        public Chart Add(ChartType type) { var c = new Chart(s, type) { Id = s.Book.NextShapeId() }; c.Name = "Chart " + c.Id; c.TopLeftCell = s.Cells[0, 0]; list.Add(c); s.Touch(); return c; }
        public Chart Add(ChartType type, Range range) { var c = Add(type); c.SelectData(range); return c; }
        public Chart GetChartById(int id) => list.FirstOrDefault(c => c.Id == id);
        public void Remove(Chart chart) { list.Remove(chart); s.Touch(); }
        public void RemoveAt(int i) => Remove(list[i]);
        public void Clear() => list.Clear();
        public IEnumerator<Chart> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
