// Stand-in for the Revit API's element collector and filters (Autodesk.Revit.DB): FilteredElementCollector, class/category/type/workset/parameter filters and filter rules.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Keeps each added filter as a predicate and runs all of them over the document's elements, in
    /// ascending id order, whenever results are asked for. Unlike Revit, which throws when a
    /// collector with no filter applied is iterated, a collector here with no filter yields every
    /// element of the document.
    /// </summary>
    public class FilteredElementCollector : IEnumerable<Element>, IDisposable
    {
        readonly Document doc;
        readonly List<Func<Element, bool>> tests = new List<Func<Element, bool>>();
        public FilteredElementCollector(Document d) { doc = d ?? throw new Autodesk.Revit.Exceptions.ArgumentNullException("document"); }
        public FilteredElementCollector(Document d, ElementId viewId) : this(d)
        {
            var v = d.GetElement(viewId) as View ?? throw new Autodesk.Revit.Exceptions.ArgumentException("viewId is no view.");
            tests.Add(v.Shows);
        }
        public FilteredElementCollector(Document d, ICollection<ElementId> ids) : this(d) { var s = new HashSet<int>(ids.Select(i => i.IntegerValue)); tests.Add(e => s.Contains(e.id)); }

        FilteredElementCollector Add(Func<Element, bool> t) { tests.Add(t); return this; }
        /// <summary>
        /// Any type is accepted and matched with IsInstanceOfType, so subclasses pass too; Revit
        /// instead throws for API-only classes such as Room, which must be collected as
        /// SpatialElement.
        /// </summary>
        public FilteredElementCollector OfClass(Type t) => Add(e => t.IsInstanceOfType(e));
        public FilteredElementCollector OfCategory(BuiltInCategory c) => Add(e => e.bic == c);
        public FilteredElementCollector OfCategoryId(ElementId c) => Add(e => (int)e.bic == c.IntegerValue);
        public FilteredElementCollector WhereElementIsElementType() => Add(e => e is ElementType);
        public FilteredElementCollector WhereElementIsNotElementType() => Add(e => !(e is ElementType));
        public FilteredElementCollector WhereElementIsViewIndependent() => Add(e => !e.ViewSpecific);
        public FilteredElementCollector WherePasses(ElementFilter f) => Add(f.PassesElement);
        public FilteredElementCollector Excluding(ICollection<ElementId> ids) { var s = new HashSet<int>(ids.Select(i => i.IntegerValue)); return Add(e => !s.Contains(e.id)); }
        public FilteredElementCollector UnionWith(FilteredElementCollector o) { var mine = ToList(); tests.Clear(); var s = new HashSet<int>(mine.Concat(o).Select(e => e.id)); return Add(e => s.Contains(e.id)); }
        public FilteredElementCollector IntersectWith(FilteredElementCollector o) { var s = new HashSet<int>(o.Select(e => e.id)); return Add(e => s.Contains(e.id)); }

        public IList<Element> ToElements() => ToList();
        public List<Element> ToList() => doc.elems.Values.Where(e => tests.All(t => t(e))).ToList();
        public ICollection<ElementId> ToElementIds() => ToList().Select(e => e.Id).ToList();
        public Element FirstElement() => ToList().FirstOrDefault();
        public ElementId FirstElementId() => FirstElement()?.Id ?? ElementId.InvalidElementId;
        public int GetElementCount() => ToList().Count;
        public FilteredElementIdIterator GetElementIdIterator() => new FilteredElementIdIterator(ToElementIds());
        public IEnumerator<Element> GetEnumerator() => ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public void Dispose() { }
    }
    public class FilteredElementIdIterator : IEnumerator<ElementId>
    {
        readonly IEnumerator<ElementId> e;
        internal FilteredElementIdIterator(IEnumerable<ElementId> ids) { e = ids.GetEnumerator(); }
        public ElementId Current => e.Current;
        object IEnumerator.Current => Current;
        public bool MoveNext() => e.MoveNext();
        public void Reset() => e.Reset();
        public void Dispose() { }
    }

    public abstract class ElementFilter : IDisposable
    {
        protected ElementFilter(bool inverted) { Inverted = inverted; }
        public bool Inverted { get; }
        protected abstract bool Test(Element e);
        public bool PassesElement(Element e) => Test(e) != Inverted;
        public bool PassesElement(Document d, ElementId id) => PassesElement(d.GetElement(id));
        public void Dispose() { }
    }
    public abstract class ElementQuickFilter : ElementFilter { protected ElementQuickFilter(bool i) : base(i) { } }
    public abstract class ElementSlowFilter : ElementFilter { protected ElementSlowFilter(bool i) : base(i) { } }

    public class ElementClassFilter : ElementQuickFilter
    {
        readonly Type t;
        public ElementClassFilter(Type t, bool inverted = false) : base(inverted) { this.t = t; }
        /// <summary>
        /// Like OfClass, this filter accepts any type, whereas Revit throws for classes that exist
        /// only in its API, such as Room.
        /// </summary>
        protected override bool Test(Element e) => t.IsInstanceOfType(e);
    }
    public class ElementCategoryFilter : ElementQuickFilter
    {
        readonly int c;
        public ElementCategoryFilter(BuiltInCategory c, bool inverted = false) : base(inverted) { this.c = (int)c; }
        public ElementCategoryFilter(ElementId c, bool inverted = false) : base(inverted) { this.c = c.IntegerValue; }
        protected override bool Test(Element e) => (int)e.bic == c;
    }
    public class ElementMulticategoryFilter : ElementQuickFilter
    {
        readonly HashSet<int> c;
        public ElementMulticategoryFilter(ICollection<BuiltInCategory> c, bool inverted = false) : base(inverted) { this.c = new HashSet<int>(c.Select(x => (int)x)); }
        public ElementMulticategoryFilter(ICollection<ElementId> c, bool inverted = false) : base(inverted) { this.c = new HashSet<int>(c.Select(x => x.IntegerValue)); }
        protected override bool Test(Element e) => c.Contains((int)e.bic);
    }
    public class ElementMulticlassFilter : ElementQuickFilter
    {
        readonly IList<Type> t;
        public ElementMulticlassFilter(IList<Type> t, bool inverted = false) : base(inverted) { this.t = t; }
        protected override bool Test(Element e) => t.Any(x => x.IsInstanceOfType(e));
    }
    /// <summary>Passes element types; inverted, passes instances.</summary>
    public class ElementIsElementTypeFilter : ElementQuickFilter
    {
        public ElementIsElementTypeFilter() : base(false) { }
        public ElementIsElementTypeFilter(bool inverted) : base(inverted) { }
        protected override bool Test(Element e) => e is ElementType;
    }
    public class ElementWorksetFilter : ElementQuickFilter
    {
        readonly int w;
        public ElementWorksetFilter(WorksetId w, bool inverted = false) : base(inverted) { this.w = w.IntegerValue; }
        protected override bool Test(Element e) => e.worksetId == w;
    }
    public class ElementLevelFilter : ElementQuickFilter
    {
        readonly int l;
        public ElementLevelFilter(ElementId l, bool inverted = false) : base(inverted) { this.l = l.IntegerValue; }
        protected override bool Test(Element e) => e.levelId == l;
    }
    public class ElementOwnerViewFilter : ElementQuickFilter
    {
        readonly int v;
        public ElementOwnerViewFilter(ElementId v, bool inverted = false) : base(inverted) { this.v = v.IntegerValue; }
        protected override bool Test(Element e) => e.ownerViewId == v;
    }
    public class ElementPhaseStatusFilter : ElementQuickFilter
    {
        readonly ElementId p; readonly ICollection<ElementOnPhaseStatus> s;
        public ElementPhaseStatusFilter(ElementId phase, ElementOnPhaseStatus s, bool inverted = false) : this(phase, new[] { s }, inverted) { }
        public ElementPhaseStatusFilter(ElementId phase, ICollection<ElementOnPhaseStatus> s, bool inverted = false) : base(inverted) { p = phase; this.s = s; }
        protected override bool Test(Element e) => s.Contains(e.GetPhaseStatus(p));
    }
    public class ExclusionFilter : ElementQuickFilter
    {
        readonly HashSet<int> ids;
        public ExclusionFilter(ICollection<ElementId> ids) : base(false) { this.ids = new HashSet<int>(ids.Select(i => i.IntegerValue)); }
        protected override bool Test(Element e) => !ids.Contains(e.id);
    }
    public class LogicalOrFilter : ElementLogicalFilter
    {
        public LogicalOrFilter(ElementFilter a, ElementFilter b) : base(new[] { a, b }) { }
        public LogicalOrFilter(IList<ElementFilter> f) : base(f) { }
        protected override bool Test(Element e) => filters.Any(f => f.PassesElement(e));
    }
    public class LogicalAndFilter : ElementLogicalFilter
    {
        public LogicalAndFilter(ElementFilter a, ElementFilter b) : base(new[] { a, b }) { }
        public LogicalAndFilter(IList<ElementFilter> f) : base(f) { }
        protected override bool Test(Element e) => filters.All(f => f.PassesElement(e));
    }
    public abstract class ElementLogicalFilter : ElementFilter
    {
        internal readonly List<ElementFilter> filters;
        protected ElementLogicalFilter(IEnumerable<ElementFilter> f) : base(false) { filters = f.ToList(); }
        public IList<ElementFilter> GetFilters() => filters.ToList();
    }

    /// <summary>Passes elements whose parameter value fits all rules.</summary>
    public class ElementParameterFilter : ElementSlowFilter
    {
        readonly List<FilterRule> rules;
        public ElementParameterFilter(FilterRule r, bool inverted = false) : base(inverted) { rules = new List<FilterRule> { r }; }
        public ElementParameterFilter(IList<FilterRule> r, bool inverted = false) : base(inverted) { rules = r.ToList(); }
        protected override bool Test(Element e) => rules.All(r => r.Passes(e));
        public IList<FilterRule> GetRules() => rules.ToList();
    }

    public abstract class FilterableValueProvider { internal abstract Parameter Get(Element e); }
    public class ParameterValueProvider : FilterableValueProvider
    {
        public ParameterValueProvider(ElementId parameter) { Parameter = parameter; }
        public ElementId Parameter { get; }
        internal override Parameter Get(Element e)
        {
            if (Parameter.IntegerValue < 0) return e.get_Parameter((BuiltInParameter)Parameter.IntegerValue);
            var pe = e.doc.GetElement(Parameter) as ParameterElement;
            return pe == null ? null : e.get_Parameter(pe.GetDefinition());
        }
    }

    public abstract class FilterRule
    {
        internal abstract bool Passes(Element e);
    }
    public abstract class FilterValueRule : FilterRule
    {
        internal readonly FilterableValueProvider provider;
        protected FilterValueRule(FilterableValueProvider p) { provider = p; }
        internal override bool Passes(Element e) { var p = provider.Get(e); return p != null && p.HasValue && Test(p); }
        internal abstract bool Test(Parameter p);
    }
    public abstract class FilterNumericRuleEvaluator { internal abstract bool Eval(int c); }
    public class FilterNumericEquals : FilterNumericRuleEvaluator { internal override bool Eval(int c) => c == 0; }
    public class FilterNumericGreater : FilterNumericRuleEvaluator { internal override bool Eval(int c) => c > 0; }
    public class FilterNumericGreaterOrEqual : FilterNumericRuleEvaluator { internal override bool Eval(int c) => c >= 0; }
    public class FilterNumericLess : FilterNumericRuleEvaluator { internal override bool Eval(int c) => c < 0; }
    public class FilterNumericLessOrEqual : FilterNumericRuleEvaluator { internal override bool Eval(int c) => c <= 0; }

    public abstract class FilterStringRuleEvaluator { internal abstract bool Eval(string v, string rule, bool caseSensitive); }
    public class FilterStringEquals : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => string.Equals(v, r, cs ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase); }
    public class FilterStringBeginsWith : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => v.StartsWith(r, cs ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase); }
    public class FilterStringEndsWith : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => v.EndsWith(r, cs ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase); }
    public class FilterStringContains : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => v.IndexOf(r, cs ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase) >= 0; }
    public class FilterStringGreater : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => string.Compare(v, r, !cs) > 0; }
    public class FilterStringLess : FilterStringRuleEvaluator { internal override bool Eval(string v, string r, bool cs) => string.Compare(v, r, !cs) < 0; }

    public class FilterStringRule : FilterValueRule
    {
        readonly FilterStringRuleEvaluator ev; readonly string value; readonly bool cs;
        public FilterStringRule(FilterableValueProvider p, FilterStringRuleEvaluator e, string v) : this(p, e, v, false) { }
        public FilterStringRule(FilterableValueProvider p, FilterStringRuleEvaluator e, string v, bool caseSensitive) : base(p) { ev = e; value = v; cs = caseSensitive; }
        public string RuleString => value;
        internal override bool Test(Parameter p) => ev.Eval(p.StorageType == StorageType.String ? p.AsString() ?? "" : p.AsValueString() ?? "", value, cs);
    }
    public class FilterIntegerRule : FilterValueRule
    {
        readonly FilterNumericRuleEvaluator ev; readonly int value;
        public FilterIntegerRule(FilterableValueProvider p, FilterNumericRuleEvaluator e, int v) : base(p) { ev = e; value = v; }
        internal override bool Test(Parameter p) => p.StorageType == StorageType.Integer && ev.Eval(p.AsInteger().CompareTo(value));
    }
    public class FilterDoubleRule : FilterValueRule
    {
        readonly FilterNumericRuleEvaluator ev; readonly double value, eps;
        public FilterDoubleRule(FilterableValueProvider p, FilterNumericRuleEvaluator e, double v, double epsilon) : base(p) { ev = e; value = v; eps = epsilon; }
        internal override bool Test(Parameter p) => p.StorageType == StorageType.Double && ev.Eval(Math.Abs(p.AsDouble() - value) <= eps ? 0 : p.AsDouble().CompareTo(value));
    }
    public class FilterElementIdRule : FilterValueRule
    {
        readonly FilterNumericRuleEvaluator ev; readonly ElementId value;
        public FilterElementIdRule(FilterableValueProvider p, FilterNumericRuleEvaluator e, ElementId v) : base(p) { ev = e; value = v; }
        internal override bool Test(Parameter p) => p.StorageType == StorageType.ElementId && ev.Eval(p.AsElementId().IntegerValue.CompareTo(value.IntegerValue));
    }
    public class FilterInverseRule : FilterRule
    {
        readonly FilterRule r;
        public FilterInverseRule(FilterRule r) { this.r = r; }
        internal override bool Passes(Element e) => !r.Passes(e);
    }

    public static class ParameterFilterRuleFactory
    {
        static ParameterValueProvider P(ElementId id) => new ParameterValueProvider(id);
        public static FilterRule CreateEqualsRule(ElementId p, string v, bool cs) => new FilterStringRule(P(p), new FilterStringEquals(), v, cs);
        public static FilterRule CreateEqualsRule(ElementId p, int v) => new FilterIntegerRule(P(p), new FilterNumericEquals(), v);
        public static FilterRule CreateEqualsRule(ElementId p, double v, double eps) => new FilterDoubleRule(P(p), new FilterNumericEquals(), v, eps);
        public static FilterRule CreateEqualsRule(ElementId p, ElementId v) => new FilterElementIdRule(P(p), new FilterNumericEquals(), v);
        public static FilterRule CreateNotEqualsRule(ElementId p, string v, bool cs) => new FilterInverseRule(CreateEqualsRule(p, v, cs));
        public static FilterRule CreateContainsRule(ElementId p, string v, bool cs) => new FilterStringRule(P(p), new FilterStringContains(), v, cs);
        public static FilterRule CreateBeginsWithRule(ElementId p, string v, bool cs) => new FilterStringRule(P(p), new FilterStringBeginsWith(), v, cs);
        public static FilterRule CreateEndsWithRule(ElementId p, string v, bool cs) => new FilterStringRule(P(p), new FilterStringEndsWith(), v, cs);
        public static FilterRule CreateGreaterRule(ElementId p, double v, double eps) => new FilterDoubleRule(P(p), new FilterNumericGreater(), v, eps);
        public static FilterRule CreateLessRule(ElementId p, double v, double eps) => new FilterDoubleRule(P(p), new FilterNumericLess(), v, eps);
    }
}
