// Stand-in for the Revit API's schedules (Autodesk.Revit.DB): ViewSchedule with its definition (fields, filters, sorting) and the body's cell text computed from the model.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public enum ScheduleFieldDisplayType { Standard, Totals, MinMax, Max, Min }

    public class ScheduleFieldId
    {
        public ScheduleFieldId(int i) { IntegerValue = i; }
        public int IntegerValue { get; }
        public override bool Equals(object o) => o is ScheduleFieldId f && f.IntegerValue == IntegerValue;
        public override int GetHashCode() => IntegerValue;
        public static bool operator ==(ScheduleFieldId a, ScheduleFieldId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ScheduleFieldId a, ScheduleFieldId b) => !(a == b);
    }

    public class SchedulableField
    {
        public SchedulableField(ScheduleFieldType t, ElementId p) { FieldType = t; ParameterId = p; }
        public ScheduleFieldType FieldType { get; }
        public ElementId ParameterId { get; }
        public string GetName(Document d) => FieldType == ScheduleFieldType.Count ? "Count" : LabelUtils.ParameterName(d, ParameterId);
    }

    public class ScheduleField
    {
        internal ScheduleDefinition def; internal int id;
        internal ScheduleField(ScheduleDefinition d, int i, ScheduleFieldType t, ElementId p) { def = d; id = i; FieldType = t; ParameterId = p; }
        public ScheduleFieldId FieldId => new ScheduleFieldId(id);
        public int FieldIndex => def.fields.IndexOf(this);
        public ScheduleFieldType FieldType { get; }
        public ElementId ParameterId { get; }
        public string ColumnHeading { get; set; }
        public bool IsHidden { get; set; }
        public ScheduleFieldDisplayType DisplayType { get; set; }
        public ScheduleHorizontalAlignment HorizontalAlignment { get; set; }
        public string GetName() => GetSchedulableField().GetName(def.owner.doc);
        public SchedulableField GetSchedulableField() => new SchedulableField(FieldType, ParameterId);
        /// <summary>The unit type of the field's values, from the parameter on the scheduled elements.</summary>
        public UnitType UnitType => def.owner.Rows().Select(e => Value(e)).FirstOrDefault(p => p != null)?.Definition.UnitType ?? UnitType.UT_Undefined;
        public ForgeTypeId GetSpecTypeId() => def.owner.Rows().Select(e => Value(e)).FirstOrDefault(p => p != null)?.Definition.GetDataType() ?? new ForgeTypeId();
        public FormatOptions GetFormatOptions() => new FormatOptions();
        internal Parameter Value(Element e)
        {
            var d = e.doc;
            Element src = FieldType == ScheduleFieldType.ElementType ? d.GetElement(e.GetTypeId()) : FieldType == ScheduleFieldType.ProjectInfo ? d.ProjectInformation : e;
            return src == null ? null : new ParameterValueProvider(ParameterId).Get(src);
        }
        internal string Text(Element e) => FieldType == ScheduleFieldType.Count ? "1" : Value(e)?.AsValueString() ?? "";
    }

    public class ScheduleFilter
    {
        internal object value;
        public ScheduleFilter(ScheduleFieldId f, ScheduleFilterType t) { FieldId = f; FilterType = t; }
        public ScheduleFilter(ScheduleFieldId f, ScheduleFilterType t, string v) : this(f, t) { value = v; }
        public ScheduleFilter(ScheduleFieldId f, ScheduleFilterType t, double v) : this(f, t) { value = v; }
        public ScheduleFilter(ScheduleFieldId f, ScheduleFilterType t, int v) : this(f, t) { value = v; }
        public ScheduleFilter(ScheduleFieldId f, ScheduleFilterType t, ElementId v) : this(f, t) { value = v; }
        public ScheduleFieldId FieldId { get; set; }
        public ScheduleFilterType FilterType { get; set; }
        public bool IsStringValue => value is string;
        public bool IsDoubleValue => value is double;
        public bool IsIntegerValue => value is int;
        public bool IsElementIdValue => value is ElementId;
        public string GetStringValue() => value as string;
        public double GetDoubleValue() => value is double d ? d : 0;
        public int GetIntegerValue() => value is int i ? i : 0;
        public ElementId GetElementIdValue() => value as ElementId ?? ElementId.InvalidElementId;
        internal bool Passes(Parameter p)
        {
            if (FilterType == ScheduleFilterType.HasParameter) return p != null;
            if (FilterType == ScheduleFilterType.HasValue) return p != null && p.HasValue;
            if (FilterType == ScheduleFilterType.HasNoValue) return p == null || !p.HasValue;
            if (p == null) return false;
            int c; string s = p.StorageType == StorageType.String ? p.AsString() ?? "" : p.AsValueString() ?? "", v = Convert.ToString(value, CultureInfo.InvariantCulture) ?? "";
            if (value is string) c = string.Compare(s, v, StringComparison.CurrentCultureIgnoreCase);
            else if (p.StorageType == StorageType.Double) c = Math.Abs(p.AsDouble() - Convert.ToDouble(value)) < 1e-9 ? 0 : p.AsDouble().CompareTo(Convert.ToDouble(value));
            else c = (p.StorageType == StorageType.ElementId ? p.AsElementId().IntegerValue : p.AsInteger()).CompareTo(value is ElementId id ? id.IntegerValue : Convert.ToInt32(value));
            switch (FilterType)
            {
                case ScheduleFilterType.Equal: return c == 0;
                case ScheduleFilterType.NotEqual: return c != 0;
                case ScheduleFilterType.GreaterThan: return c > 0;
                case ScheduleFilterType.GreaterThanOrEqual: return c >= 0;
                case ScheduleFilterType.LessThan: return c < 0;
                case ScheduleFilterType.LessThanOrEqual: return c <= 0;
                case ScheduleFilterType.Contains: return s.IndexOf(v, StringComparison.CurrentCultureIgnoreCase) >= 0;
                case ScheduleFilterType.NotContains: return s.IndexOf(v, StringComparison.CurrentCultureIgnoreCase) < 0;
                case ScheduleFilterType.BeginsWith: return s.StartsWith(v, StringComparison.CurrentCultureIgnoreCase);
                case ScheduleFilterType.NotBeginsWith: return !s.StartsWith(v, StringComparison.CurrentCultureIgnoreCase);
                case ScheduleFilterType.EndsWith: return s.EndsWith(v, StringComparison.CurrentCultureIgnoreCase);
                case ScheduleFilterType.NotEndsWith: return !s.EndsWith(v, StringComparison.CurrentCultureIgnoreCase);
            }
            return true;
        }
    }

    public class ScheduleSortGroupField
    {
        public ScheduleSortGroupField(ScheduleFieldId f) : this(f, ScheduleSortOrder.Ascending) { }
        public ScheduleSortGroupField(ScheduleFieldId f, ScheduleSortOrder o) { FieldId = f; SortOrder = o; }
        public ScheduleFieldId FieldId { get; set; }
        public ScheduleSortOrder SortOrder { get; set; }
        public bool ShowHeader { get; set; }
        public bool ShowFooter { get; set; }
        public bool ShowBlankLine { get; set; }
        public bool ShowFooterCount { get; set; }
        public bool ShowFooterTitle { get; set; }
    }

    public class ScheduleDefinition
    {
        internal readonly ViewSchedule owner;
        internal readonly List<ScheduleField> fields = new List<ScheduleField>();
        internal readonly List<ScheduleFilter> filters = new List<ScheduleFilter>();
        internal readonly List<ScheduleSortGroupField> sorts = new List<ScheduleSortGroupField>();
        internal ScheduleDefinition(ViewSchedule v) { owner = v; }
        public ElementId CategoryId { get; internal set; } = ElementId.InvalidElementId;
        public bool IsKeySchedule { get; internal set; }
        public bool IsItemized { get; set; } = true;
        public bool ShowGrandTotal { get; set; }
        public bool ShowGrandTotalCount { get; set; }
        public bool ShowGrandTotalTitle { get; set; }
        public bool ShowHeaders { get; set; } = true;
        public bool ShowTitle { get; set; } = true;
        public bool IncludeLinkedFiles { get; set; }
        public int GetFieldCount() => fields.Count;
        public ScheduleField GetField(int i) => fields[i];
        public ScheduleField GetField(ScheduleFieldId id) => fields.FirstOrDefault(f => f.id == id.IntegerValue) ?? throw new Autodesk.Revit.Exceptions.ArgumentException("No such field.");
        public ScheduleFieldId GetFieldId(int i) => fields[i].FieldId;
        public IList<ScheduleFieldId> GetFieldOrder() => fields.Select(f => f.FieldId).ToList();
        public ScheduleField AddField(SchedulableField s) => AddField(s.FieldType, s.ParameterId);
        public ScheduleField AddField(ScheduleFieldType t, ElementId p)
        {
            owner.doc.CheckModifiable();
            var f = new ScheduleField(this, fields.Count == 0 ? 0 : fields.Max(x => x.id) + 1, t, p); f.ColumnHeading = f.GetName(); fields.Add(f); return f;
        }
        public void RemoveField(ScheduleFieldId id) { owner.doc.CheckModifiable(); fields.Remove(GetField(id)); filters.RemoveAll(f => f.FieldId == id); sorts.RemoveAll(s => s.FieldId == id); }
        /// <summary>Instance and type parameters found on elements of the schedule's category, plus Count.</summary>
        public IList<SchedulableField> GetSchedulableFields()
        {
            var r = new List<SchedulableField> { new SchedulableField(ScheduleFieldType.Count, ElementId.InvalidElementId) };
            var d = owner.doc;
            // An empty category yields only Count here, and only parameters carried by elements
            // already in the model are listed, while Revit also offers the category's schedulable
            // parameters when no element of it is placed.
            foreach (var e in d.elems.Values.Where(x => (int)x.bic == CategoryId.IntegerValue))
                foreach (var p in e.parms)
                    if (!r.Any(s => s.ParameterId == p.Id)) r.Add(new SchedulableField(e is ElementType ? ScheduleFieldType.ElementType : ScheduleFieldType.Instance, p.Id));
            return r;
        }
        public IList<ScheduleFilter> GetFilters() => filters.ToList();
        public int GetFilterCount() => filters.Count;
        public ScheduleFilter GetFilter(int i) => filters[i];
        public void AddFilter(ScheduleFilter f) { owner.doc.CheckModifiable(); GetField(f.FieldId); filters.Add(f); }
        public void ClearFilters() { owner.doc.CheckModifiable(); filters.Clear(); }
        public IList<ScheduleSortGroupField> GetSortGroupFields() => sorts.ToList();
        public int GetSortGroupFieldCount() => sorts.Count;
        public ScheduleSortGroupField GetSortGroupField(int i) => sorts[i];
        public void AddSortGroupField(ScheduleSortGroupField s) { owner.doc.CheckModifiable(); GetField(s.FieldId); sorts.Add(s); }
        public void ClearSortGroupFields() { owner.doc.CheckModifiable(); sorts.Clear(); }
    }

    public class ViewSchedule : View
    {
        internal ScheduleDefinition def;
        internal string keyParam = "";
        public ViewSchedule() { def = new ScheduleDefinition(this); viewType = ViewType.Schedule; }
        public ScheduleDefinition Definition => def;
        public string KeyScheduleParameterName { get => keyParam; set { doc.CheckModifiable(); keyParam = value; } }
        /// <summary>
        /// Always false in this stub, whereas Revit gives true for a revision schedule placed on a
        /// title block.
        /// </summary>
        public bool IsTitleblockRevisionSchedule => false;
        /// <summary>
        /// Always false in this stub, whereas Revit gives true for a keynote legend.
        /// </summary>
        public bool IsInternalKeynoteSchedule => false;
        public static ViewSchedule CreateSchedule(Document d, ElementId categoryId)
        {
            var v = d.Add(new ViewSchedule(), BuiltInCategory.OST_Schedules, Category.GetCategory(d, categoryId)?.Name + " Schedule");
            v.def.CategoryId = categoryId; return v;
        }
        /// <summary>
        /// The area scheme id is ignored here, so no area scheme is bound to the schedule, unlike
        /// Revit, which makes an area schedule for that scheme.
        /// </summary>
        public static ViewSchedule CreateSchedule(Document d, ElementId categoryId, ElementId areaSchemeId) => CreateSchedule(d, categoryId);
        public static ViewSchedule CreateKeySchedule(Document d, ElementId categoryId)
        {
            var v = CreateSchedule(d, categoryId); v.def.IsKeySchedule = true; v.keyParam = "Key"; v.Name = v.Category?.Name + " Key Schedule"; return v;
        }
        /// <summary>The scheduled elements: keys of a key schedule, else instances of the category passing the filters, in sort order.</summary>
        internal List<Element> Rows()
        {
            // One row per element is always produced: IsItemized, grouping headers and footers and
            // grand totals are not applied, unlike Revit, where a non-itemized schedule merges the
            // rows that share their sorting values.
            IEnumerable<Element> rows = def.IsKeySchedule ? doc.elems.Values.Where(e => e.ownerViewId == id)
                : doc.elems.Values.Where(e => (int)e.bic == def.CategoryId.IntegerValue && !(e is ElementType) && e.ownerViewId < 0);
            rows = rows.Where(e => def.filters.All(f => f.Passes(def.GetField(f.FieldId).Value(e))));
            IOrderedEnumerable<Element> o = null;
            foreach (var s in def.sorts)
            {
                var f = def.GetField(s.FieldId);
                // Sorting compares the cells' display text with culture rules, so numeric fields
                // order as strings ("10" before "9"), unlike Revit, which orders numbers by value.
                Func<Element, string> key = e => f.Text(e);
                var cmp = StringComparer.CurrentCulture;
                o = o == null ? (s.SortOrder == ScheduleSortOrder.Ascending ? rows.OrderBy(key, cmp) : rows.OrderByDescending(key, cmp))
                    : (s.SortOrder == ScheduleSortOrder.Ascending ? o.ThenBy(key, cmp) : o.ThenByDescending(key, cmp));
            }
            return (o ?? rows).ToList();
        }
        internal override bool Shows(Element e) => Rows().Contains(e);
        public TableData GetTableData() => new TableData(this);
        public string GetCellText(SectionType s, int row, int col) => new TableSectionData(this, s).GetCellText(row, col);

        internal override void Write(XElement x)
        {
            base.Write(x);
            x.SetAttributeValue("scheduleCategory", def.CategoryId.IntegerValue);
            if (def.IsKeySchedule) { x.SetAttributeValue("key", "1"); x.SetAttributeValue("keyParam", keyParam); }
            x.SetAttributeValue("itemized", def.IsItemized ? "1" : "0");
            if (def.ShowGrandTotal) x.SetAttributeValue("grandTotal", "1");
            foreach (var f in def.fields)
                x.Add(new XElement("field", new XAttribute("id", f.id), new XAttribute("type", f.FieldType), new XAttribute("param", f.ParameterId.IntegerValue),
                    new XAttribute("heading", f.ColumnHeading ?? ""), new XAttribute("hidden", f.IsHidden ? "1" : "0"), new XAttribute("display", f.DisplayType)));
            foreach (var f in def.filters)
                x.Add(new XElement("filter", new XAttribute("field", f.FieldId.IntegerValue), new XAttribute("type", f.FilterType),
                    new XAttribute("kind", f.value?.GetType().Name ?? ""), new XAttribute("value", Xml.Str(f.value) ?? "")));
            foreach (var s in def.sorts) x.Add(new XElement("sort", new XAttribute("field", s.FieldId.IntegerValue), new XAttribute("order", s.SortOrder)));
        }
        internal override void Read(XElement x)
        {
            base.Read(x);
            def = new ScheduleDefinition(this)
            {
                CategoryId = new ElementId(int.TryParse((string)x.Attribute("scheduleCategory"), out var c) ? c : (int)Xml.Enum(x, "scheduleCategory", BuiltInCategory.INVALID)),
                IsKeySchedule = Xml.Bool(x, "key"), IsItemized = (string)x.Attribute("itemized") != "0", ShowGrandTotal = Xml.Bool(x, "grandTotal"),
            };
            keyParam = (string)x.Attribute("keyParam") ?? "";
            foreach (var f in x.Elements("field"))
            {
                var p = (string)f.Attribute("param");
                var pid = int.TryParse(p, out var n) ? n : (int)(BuiltInParameter)Enum.Parse(typeof(BuiltInParameter), p);
                var sf = new ScheduleField(def, Xml.Int(f, "id"), Xml.Enum(f, "type", ScheduleFieldType.Instance), new ElementId(pid))
                { IsHidden = Xml.Bool(f, "hidden"), DisplayType = Xml.Enum(f, "display", ScheduleFieldDisplayType.Standard) };
                sf.ColumnHeading = (string)f.Attribute("heading") ?? sf.GetName();
                def.fields.Add(sf);
            }
            foreach (var f in x.Elements("filter"))
            {
                var k = (string)f.Attribute("kind"); var v = (string)f.Attribute("value");
                def.filters.Add(new ScheduleFilter(new ScheduleFieldId(Xml.Int(f, "field")), Xml.Enum(f, "type", ScheduleFilterType.Equal))
                { value = k == "Double" ? double.Parse(v, CultureInfo.InvariantCulture) : k == "Int32" ? int.Parse(v) : k == "ElementId" ? new ElementId(int.Parse(v)) : k == "" ? null : (object)v });
            }
            foreach (var s in x.Elements("sort")) def.sorts.Add(new ScheduleSortGroupField(new ScheduleFieldId(Xml.Int(s, "field")), Xml.Enum(s, "order", ScheduleSortOrder.Ascending)));
        }
    }

    public class TableData
    {
        readonly ViewSchedule v;
        internal TableData(ViewSchedule v) { this.v = v; }
        public int NumberOfSections => 2;
        public TableSectionData GetSectionData(SectionType s) => new TableSectionData(v, s);
        public TableSectionData GetSectionData(int i) => new TableSectionData(v, (SectionType)i);
    }

    /// <summary>Header: the column headings; body: one row per scheduled element.</summary>
    public class TableSectionData
    {
        readonly ViewSchedule v; readonly SectionType s;
        internal TableSectionData(ViewSchedule v, SectionType s) { this.v = v; this.s = s; }
        List<ScheduleField> Cols => v.def.fields.Where(f => !f.IsHidden).ToList();
        public int NumberOfColumns => Cols.Count;
        public int NumberOfRows => s == SectionType.Body ? v.Rows().Count : s == SectionType.Header ? 1 : 0;
        public int FirstRowNumber => 0;
        public int LastRowNumber => NumberOfRows - 1;
        public int FirstColumnNumber => 0;
        public int LastColumnNumber => NumberOfColumns - 1;
        public string GetCellText(int row, int col) => s == SectionType.Header ? Cols[col].ColumnHeading : s == SectionType.Body ? Cols[col].Text(v.Rows()[row]) : "";
        public bool CanInsertRow(int row) => s == SectionType.Body && v.def.IsKeySchedule;
        /// <summary>In a key schedule, adds a new key (named with the next free number).</summary>
        public void InsertRow(int row)
        {
            if (!CanInsertRow(row)) throw new Autodesk.Revit.Exceptions.InvalidOperationException("Rows can only be inserted into key schedules.");
            var d = v.doc; var n = v.Rows().Count + 1;
            while (v.Rows().Any(e => e.Name == n.ToString())) n++;
            var k = d.Add(new Element(), (BuiltInCategory)v.def.CategoryId.IntegerValue, n.ToString());
            k.ownerViewId = v.id;
        }
        public void RemoveRow(int row) { var e = v.Rows()[row]; v.doc.Delete(e.Id); }
    }

    public static class LabelUtils
    {
        /// <summary>The label of a built-in parameter, made from its name ("ROOM_NUMBER" is "Room Number").</summary>
        public static string GetLabelFor(BuiltInParameter p)
        {
            // Revit gives the label shown in its user interface, which can differ from the words
            // of the enum name that this stub builds.
            var s = p.ToString().Replace("ALL_MODEL_", "");
            if (s.EndsWith("_PARAM")) s = s.Substring(0, s.Length - 6);
            return string.Join(" ", s.Split('_').Where(w => w.Length > 0).Select(w => char.ToUpper(w[0]) + w.Substring(1).ToLowerInvariant()));
        }
        public static string GetLabelFor(BuiltInCategory c) => Xml.CategoryName(c);
        /// <summary>
        /// Gives the bare enum name, while Revit gives the user-interface label of the parameter
        /// type.
        /// </summary>
        public static string GetLabelFor(ParameterType p) => p.ToString();
        /// <summary>
        /// Builds the text from the enum name, while Revit gives the unit's user-interface label.
        /// </summary>
        public static string GetLabelFor(DisplayUnitType d) => d.ToString().Replace("DUT_", "").Replace('_', ' ').ToLowerInvariant();
        public static string GetLabelFor(UnitType u) => u.ToString().Replace("UT_", "");
        public static string GetLabelFor(BuiltInParameterGroup g) => g.ToString().Replace("PG_", "");
        public static string GetLabelFor(ViewType v) => v.ToString();
        internal static string ParameterName(Document d, ElementId id)
        {
            if (id.IntegerValue < 0) return Enum.IsDefined(typeof(BuiltInParameter), id.IntegerValue) ? GetLabelFor((BuiltInParameter)id.IntegerValue) : id.ToString();
            return d.GetElement(id)?.Name ?? id.ToString();
        }
    }
}
