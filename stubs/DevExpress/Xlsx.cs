// Stand-in for DevExpress's Spreadsheet .xlsx import/export: hands the work on to ClosedXML (cells, formats, sizes, names, comments) and the Open XML SDK (custom XML parts).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Xml;
using ClosedXML.Excel;
using DocumentFormat.OpenXml.Packaging;

namespace DevExpress.Spreadsheet
{
    internal static class XlsxFile
    {
        static readonly (SpreadsheetHorizontalAlignment, XLAlignmentHorizontalValues)[] HMap =
        {
            (SpreadsheetHorizontalAlignment.General, XLAlignmentHorizontalValues.General), (SpreadsheetHorizontalAlignment.Left, XLAlignmentHorizontalValues.Left),
            (SpreadsheetHorizontalAlignment.Center, XLAlignmentHorizontalValues.Center), (SpreadsheetHorizontalAlignment.Right, XLAlignmentHorizontalValues.Right),
            (SpreadsheetHorizontalAlignment.Fill, XLAlignmentHorizontalValues.Fill), (SpreadsheetHorizontalAlignment.Justify, XLAlignmentHorizontalValues.Justify),
            (SpreadsheetHorizontalAlignment.CenterContinuous, XLAlignmentHorizontalValues.CenterContinuous), (SpreadsheetHorizontalAlignment.Distributed, XLAlignmentHorizontalValues.Distributed),
        };
        static readonly (SpreadsheetVerticalAlignment, XLAlignmentVerticalValues)[] VMap =
        {
            (SpreadsheetVerticalAlignment.Top, XLAlignmentVerticalValues.Top), (SpreadsheetVerticalAlignment.Center, XLAlignmentVerticalValues.Center),
            (SpreadsheetVerticalAlignment.Bottom, XLAlignmentVerticalValues.Bottom), (SpreadsheetVerticalAlignment.Justify, XLAlignmentVerticalValues.Justify),
            (SpreadsheetVerticalAlignment.Distributed, XLAlignmentVerticalValues.Distributed),
        };
        static readonly (BorderLineStyle, XLBorderStyleValues)[] BMap =
        {
            (BorderLineStyle.None, XLBorderStyleValues.None), (BorderLineStyle.Thin, XLBorderStyleValues.Thin), (BorderLineStyle.Medium, XLBorderStyleValues.Medium),
            (BorderLineStyle.Dashed, XLBorderStyleValues.Dashed), (BorderLineStyle.Dotted, XLBorderStyleValues.Dotted), (BorderLineStyle.Thick, XLBorderStyleValues.Thick),
            (BorderLineStyle.Double, XLBorderStyleValues.Double), (BorderLineStyle.Hair, XLBorderStyleValues.Hair), (BorderLineStyle.MediumDashed, XLBorderStyleValues.MediumDashed),
            (BorderLineStyle.DashDot, XLBorderStyleValues.DashDot), (BorderLineStyle.MediumDashDot, XLBorderStyleValues.MediumDashDot), (BorderLineStyle.DashDotDot, XLBorderStyleValues.DashDotDot),
            (BorderLineStyle.MediumDashDotDot, XLBorderStyleValues.MediumDashDotDot), (BorderLineStyle.SlantDashDot, XLBorderStyleValues.SlantDashDot),
        };
        static TB Map<TA, TB>((TA, TB)[] map, TA a) => map.FirstOrDefault(m => Equals(m.Item1, a)).Item2;
        static TA Back<TA, TB>((TA, TB)[] map, TB b) => map.FirstOrDefault(m => Equals(m.Item2, b)).Item1;
        static XLColor X(Color c) => c.IsEmpty ? XLColor.NoColor : XLColor.FromArgb(c.A, c.R, c.G, c.B);
        static Color C(XLColor c) { try { return c == null || !c.HasValue || c.ColorType != XLColorType.Color ? Color.Empty : c.Color; } catch { return Color.Empty; } }

        /// <summary>
        /// Only what Build carries over (cell values, formulas, formats, sizes, hidden rows and
        /// columns, names, comments, frozen panes, sheet visibility, gridlines and headings) and
        /// the custom XML parts go into the file; other content that DevExpress's own export
        /// writes, such as merged cells, pictures or charts, is not written here.
        /// </summary>
        public static void Save(Workbook wb, Stream target)
        {
            wb.CalculatePending();
            using (var xl = Build(wb))
            {
                using (var ms = new MemoryStream())
                {
                    xl.SaveAs(ms);
                    if (wb.CustomXmlParts.Count > 0)
                        using (var doc = SpreadsheetDocument.Open(ms, true))
                            foreach (var p in wb.CustomXmlParts)
                            {
                                var part = doc.WorkbookPart.AddCustomXmlPart(CustomXmlPartType.CustomXml);
                                using (var w = part.GetStream(FileMode.Create, FileAccess.Write)) p.CustomXmlPartDocument.Save(w);
                            }
                    ms.Position = 0;
                    ms.CopyTo(target);
                }
            }
        }
        /// <summary>The workbook as ClosedXML's; without its layout (formats, sizes, comments, frozen panes) when only its formulas are to be calculated.</summary>
        static XLWorkbook Build(Workbook wb, bool layout = true, ICollection<CellData> refused = null)
        {
            var xl = new XLWorkbook();
            foreach (var s in wb.Worksheets)
            {
                var ws = xl.Worksheets.Add(s.Name);
                if (!s.Visible) ws.Visibility = XLWorksheetVisibility.Hidden;
                ws.ShowGridLines = s.ActiveView.ShowGridlines;
                ws.ShowRowColHeaders = s.ActiveView.ShowHeadings;
                foreach (var kv in s.cells)
                {
                    var cell = CellAt(ws, kv.Key);
                    var d = kv.Value;
                    var v = d.Value;
                    if (v.IsNumeric) cell.Value = v.NumericValue;
                    else if (v.IsBoolean) cell.Value = v.BooleanValue;
                    else if (v.IsDateTime) cell.Value = v.DateTimeValue;
                    else if (v.IsText) cell.Value = v.TextValue;
                    if (!string.IsNullOrEmpty(d.Formula) && !(refused?.Contains(d) ?? false)) cell.FormulaA1 = d.Formula.TrimStart('=');
                    if (layout && d.Format != null) WriteFormat(cell.Style, d.Format);
                }
                foreach (var r in s.hiddenRows) ws.Row(r + 1).Hide();
                foreach (var n in s.DefinedNames) AddName(ws.DefinedNames, n);
                if (!layout) continue;
                foreach (var kv in s.columnWidths) ws.Column(kv.Key + 1).Width = kv.Value * 96 / 72 / 7.0;
                foreach (var kv in s.rowHeights) ws.Row(kv.Key + 1).Height = kv.Value;
                foreach (var c in s.hiddenColumns) ws.Column(c + 1).Hide();
                foreach (var cm in s.Comments) { var xc = ws.Cell(cm.Reference.RowIndex + 1, cm.Reference.ColumnIndex + 1).CreateComment(); xc.Author = cm.Author ?? ""; xc.AddText(cm.Text ?? ""); xc.Visible = cm.Visible; }
                if (s.ActiveView.FrozenRows > 0 || s.ActiveView.FrozenColumns > 0) ws.SheetView.Freeze(s.ActiveView.FrozenRows, s.ActiveView.FrozenColumns);
            }
            foreach (var n in wb.DefinedNames) AddName(xl.DefinedNames, n);
            var active = wb.Worksheets.ActiveWorksheet;
            if (active != null) xl.Worksheet(active.Name).SetTabActive();
            return xl;
        }
        /// <summary>Calculates the workbook's formulas with ClosedXML's formula engine and keeps their results as the cells' values. One formula the engine can't read stops its whole calculation, so those formulas are found, left out and shown as #NAME?.</summary>
        public static void Calculate(Workbook wb)
        {
            var refused = new HashSet<CellData>();
            // ClosedXML calculates the whole workbook in one call, so one formula it can't handle
            // stops every result. DevExpress's engine instead gives #NAME? only in the cell with
            // the unknown function. This loop makes at most two passes, and if the pass without
            // the refused formulas also throws, it returns with every cell's value left as it was
            // before.
            for (int attempt = 0; attempt < 2; attempt++)
                using (var xl = Build(wb, false, refused))
                {
                    try { xl.RecalculateAllFormulas(); }
                    catch (Exception)
                    {
                        if (attempt > 0) return;
                        using (var scratch = new XLWorkbook())
                        {
                            var sheet = scratch.AddWorksheet("Scratch");
                            foreach (var d in wb.Worksheets.SelectMany(w => w.cells.Values).Where(d => d.Formula != null))
                                try { sheet.Evaluate(d.Formula.TrimStart('=')); } catch (Exception) { refused.Add(d); }
                        }
                        continue;
                    }
                    foreach (var s in wb.Worksheets)
                    {
                        var ws = xl.Worksheet(s.Name);
                        foreach (var kv in s.cells)
                            if (kv.Value.Formula != null) kv.Value.Value = refused.Contains(kv.Value) ? CellValue.Error("#NAME?") : FromXL(CellAt(ws, kv.Key).CachedValue);
                    }
                    return;
                }
        }
        /// <summary>The ClosedXML cell of a worksheet's cell key (row * MaxColumns + column, zero-based).</summary>
        static IXLCell CellAt(IXLWorksheet ws, long key) => ws.Cell((int)(key / Worksheet.MaxColumns) + 1, (int)(key % Worksheet.MaxColumns) + 1);
        static CellValue FromXL(XLCellValue v) => v.IsNumber ? v.GetNumber() : v.IsBoolean ? v.GetBoolean() : v.IsDateTime ? v.GetDateTime() : v.IsText ? CellValue.FromObject(v.GetText()) : v.IsTimeSpan ? v.GetTimeSpan().TotalDays : v.IsError ? CellValue.Error(v.ToString()) : CellValue.Empty;
        static void AddName(IXLDefinedNames names, DefinedName n)
        {
            var x = names.Add(n.Name, n.RefersTo.TrimStart('='));
            x.Comment = n.Comment;
            if (n.Hidden) x.Visible = false;
        }
        static void WriteFormat(IXLStyle st, FormatData f)
        {
            st.Font.FontName = f.Font.Name; st.Font.FontSize = f.Font.Size; st.Font.Bold = f.Font.Bold; st.Font.Italic = f.Font.Italic; st.Font.Strikethrough = f.Font.Strike;
            if (!f.Font.Color.IsEmpty) st.Font.FontColor = X(f.Font.Color);
            st.Font.Underline = f.Font.Underline == UnderlineType.Single ? XLFontUnderlineValues.Single : f.Font.Underline == UnderlineType.Double ? XLFontUnderlineValues.Double : f.Font.Underline == UnderlineType.SingleAccounting ? XLFontUnderlineValues.SingleAccounting : f.Font.Underline == UnderlineType.DoubleAccounting ? XLFontUnderlineValues.DoubleAccounting : XLFontUnderlineValues.None;
            st.Font.VerticalAlignment = f.Font.Script == ScriptType.Superscript ? XLFontVerticalTextAlignmentValues.Superscript : f.Font.Script == ScriptType.Subscript ? XLFontVerticalTextAlignmentValues.Subscript : XLFontVerticalTextAlignmentValues.Baseline;
            if (f.Fill.PatternType != PatternType.None)
            {
                st.Fill.PatternType = f.Fill.PatternType == PatternType.Solid ? XLFillPatternValues.Solid : (XLFillPatternValues)Enum.Parse(typeof(XLFillPatternValues), f.Fill.PatternType.ToString());
                st.Fill.BackgroundColor = X(f.Fill.Back);
                if (!f.Fill.Pattern.IsEmpty) st.Fill.PatternColor = X(f.Fill.Pattern);
            }
            st.Alignment.Horizontal = Map(HMap, f.Align.H); st.Alignment.Vertical = Map(VMap, f.Align.V);
            st.Alignment.WrapText = f.Align.Wrap; st.Alignment.ShrinkToFit = f.Align.Shrink; st.Alignment.Indent = f.Align.Indent; st.Alignment.TextRotation = f.Align.Rotation;
            void B(BorderData b, Action<XLBorderStyleValues> style, Action<XLColor> color) { if (b.Style != BorderLineStyle.None) { style(Map(BMap, b.Style)); color(X(b.Color)); } }
            B(f.Left, v => st.Border.LeftBorder = v, c => st.Border.LeftBorderColor = c);
            B(f.Top, v => st.Border.TopBorder = v, c => st.Border.TopBorderColor = c);
            B(f.Right, v => st.Border.RightBorder = v, c => st.Border.RightBorderColor = c);
            B(f.Bottom, v => st.Border.BottomBorder = v, c => st.Border.BottomBorderColor = c);
            if (!string.IsNullOrEmpty(f.NumberFormat) && f.NumberFormat != "General") st.NumberFormat.Format = f.NumberFormat;
            st.Protection.Locked = f.Locked; st.Protection.Hidden = f.Hidden;
        }
        static void ReadFormat(IXLStyle st, FormatData f)
        {
            f.Font.Name = st.Font.FontName; f.Font.Size = st.Font.FontSize; f.Font.Bold = st.Font.Bold; f.Font.Italic = st.Font.Italic; f.Font.Strike = st.Font.Strikethrough;
            var fc = C(st.Font.FontColor); if (!fc.IsEmpty) f.Font.Color = fc;
            f.Font.Underline = st.Font.Underline == XLFontUnderlineValues.Single ? UnderlineType.Single : st.Font.Underline == XLFontUnderlineValues.Double ? UnderlineType.Double : st.Font.Underline == XLFontUnderlineValues.SingleAccounting ? UnderlineType.SingleAccounting : st.Font.Underline == XLFontUnderlineValues.DoubleAccounting ? UnderlineType.DoubleAccounting : UnderlineType.None;
            f.Font.Script = st.Font.VerticalAlignment == XLFontVerticalTextAlignmentValues.Superscript ? ScriptType.Superscript : st.Font.VerticalAlignment == XLFontVerticalTextAlignmentValues.Subscript ? ScriptType.Subscript : ScriptType.None;
            if (st.Fill.PatternType != XLFillPatternValues.None)
            {
                f.Fill.PatternType = st.Fill.PatternType == XLFillPatternValues.Solid ? PatternType.Solid : Enum.TryParse<PatternType>(st.Fill.PatternType.ToString(), out var pt) ? pt : PatternType.Solid;
                f.Fill.Back = C(st.Fill.BackgroundColor); f.Fill.Pattern = C(st.Fill.PatternColor);
            }
            f.Align.H = Back(HMap, st.Alignment.Horizontal); f.Align.V = Back(VMap, st.Alignment.Vertical);
            f.Align.Wrap = st.Alignment.WrapText; f.Align.Shrink = st.Alignment.ShrinkToFit; f.Align.Indent = st.Alignment.Indent; f.Align.Rotation = st.Alignment.TextRotation;
            void B(BorderData b, XLBorderStyleValues s, XLColor c) { b.Style = Back(BMap, s); var cc = C(c); if (!cc.IsEmpty) b.Color = cc; }
            B(f.Left, st.Border.LeftBorder, st.Border.LeftBorderColor); B(f.Top, st.Border.TopBorder, st.Border.TopBorderColor);
            B(f.Right, st.Border.RightBorder, st.Border.RightBorderColor); B(f.Bottom, st.Border.BottomBorder, st.Border.BottomBorderColor);
            f.NumberFormat = string.IsNullOrEmpty(st.NumberFormat.Format) ? "General" : st.NumberFormat.Format;
            f.Locked = st.Protection.Locked; f.Hidden = st.Protection.Hidden;
        }

        /// <summary>
        /// Only values, formulas, cell formats, comments, column widths, row heights, hidden rows
        /// and columns, frozen panes, sheet settings, defined names and custom XML parts are read;
        /// other content that DevExpress's own import keeps, such as merged cells, pictures or
        /// charts, is not read.
        /// </summary>
        public static void Load(Workbook wb, Stream source)
        {
            var ms = new MemoryStream(); source.CopyTo(ms); ms.Position = 0;
            var parts = new List<XmlDocument>();
            using (var doc = SpreadsheetDocument.Open(ms, false))
                foreach (var p in doc.WorkbookPart.CustomXmlParts)
                    using (var r = p.GetStream(FileMode.Open, FileAccess.Read)) { var x = new XmlDocument(); x.Load(r); parts.Add(x); }
            ms.Position = 0;
            using (var xl = new XLWorkbook(ms))
            {
                wb.Reset(false);
                foreach (var ws in xl.Worksheets)
                {
                    var s = wb.Worksheets.Add(ws.Name);
                    s.Visible = ws.Visibility == XLWorksheetVisibility.Visible;
                    s.ActiveView.ShowGridlines = ws.ShowGridLines; s.ActiveView.ShowHeadings = ws.ShowRowColHeaders;
                    s.ActiveView.FrozenRows = ws.SheetView.SplitRow; s.ActiveView.FrozenColumns = ws.SheetView.SplitColumn;
                    foreach (var cell in ws.CellsUsed(XLCellsUsedOptions.All))
                    {
                        var d = s.Data(cell.Address.RowNumber - 1, cell.Address.ColumnNumber - 1, true);
                        var v = cell.CachedValue;
                        if (cell.HasFormula) d.Formula = "=" + cell.FormulaA1;
                        d.Value = FromXL(v);
                        ReadFormat(cell.Style, d.Format);
                        if (cell.HasComment) s.Comments.Add(s.Cells[d == null ? 0 : cell.Address.RowNumber - 1, cell.Address.ColumnNumber - 1], cell.GetComment().Author, cell.GetComment().Text);
                    }
                    foreach (var c in ws.ColumnsUsed(XLCellsUsedOptions.All)) { if (c.Width > 0) s.columnWidths[c.ColumnNumber() - 1] = c.Width * 7.0 * 72 / 96; if (c.IsHidden) s.hiddenColumns.Add(c.ColumnNumber() - 1); }
                    foreach (var r in ws.RowsUsed(XLCellsUsedOptions.All)) { if (Math.Abs(r.Height - ws.RowHeight) > 0.01) s.rowHeights[r.RowNumber() - 1] = r.Height; if (r.IsHidden) s.hiddenRows.Add(r.RowNumber() - 1); }
                    foreach (var n in ws.DefinedNames) s.DefinedNames.Add(n.Name, "=" + n.RefersTo).Comment = n.Comment ?? "";
                    if (ws.TabActive) wb.Worksheets.ActiveWorksheet = s;
                }
                if (wb.Worksheets.Count == 0) wb.Worksheets.Add("Sheet1");
                foreach (var n in xl.DefinedNames) wb.DefinedNames.Add(n.Name, "=" + n.RefersTo).Comment = n.Comment ?? "";
            }
            foreach (var x in parts) wb.CustomXmlParts.Add(x);
            wb.Calculate();
            wb.History.Clear();
        }
    }
}
