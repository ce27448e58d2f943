// Stand-in for the Revit API's document model (Autodesk.Revit.DB): element ids, elements, parameters, categories, the document with its undo snapshots and its plain XML model file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Autodesk.Revit.DB
{
    public class ElementId : IComparable<ElementId>, IEquatable<ElementId>
    {
        public static readonly ElementId InvalidElementId = new ElementId(-1);
        public ElementId(int id) { IntegerValue = id; }
        /// <summary>
        /// A long id is cast to int here, so a value outside the int range wraps, and Value returns
        /// the wrapped number. Revit's 64-bit ElementId keeps the full long value.
        /// </summary>
        public ElementId(long id) { IntegerValue = (int)id; }
        public ElementId(BuiltInParameter p) { IntegerValue = (int)p; }
        public ElementId(BuiltInCategory c) { IntegerValue = (int)c; }
        public int IntegerValue { get; }
        public long Value => IntegerValue;
        public int CompareTo(ElementId o) => IntegerValue.CompareTo(o?.IntegerValue ?? int.MinValue);
        public bool Equals(ElementId o) => !(o is null) && o.IntegerValue == IntegerValue;
        public override bool Equals(object o) => Equals(o as ElementId);
        public override int GetHashCode() => IntegerValue;
        public override string ToString() => IntegerValue.ToString(CultureInfo.InvariantCulture);
        public static bool operator ==(ElementId a, ElementId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ElementId a, ElementId b) => !(a == b);
        internal static ElementId Of(Element e) => e?.Id ?? InvalidElementId;
    }

    public abstract class APIObject : IDisposable
    {
        /// <summary>
        /// In this stub this is always true. Revit reports false once the native object behind the
        /// wrapper is gone, for example after the element it wraps has been deleted.
        /// </summary>
        public virtual bool IsValidObject => true;
        public bool IsReadOnly { get; protected set; }
        public void Dispose() { }
    }

    public class Element : IDisposable
    {
        internal Document doc;
        internal int id;
        internal string name = "";
        internal string uid;
        internal BuiltInCategory bic = BuiltInCategory.INVALID;
        internal int typeId = -1, levelId = -1, worksetId = 0, ownerViewId = -1, hostId = -1;
        internal readonly List<Parameter> parms = new List<Parameter>();
        internal readonly Dictionary<Guid, Entity> entities = new Dictionary<Guid, Entity>();
        internal Location location;
        internal XYZ boxMin, boxMax;
        internal bool deleted;

        public Document Document => doc;
        public ElementId Id => new ElementId(id);
        public ElementId ElementId => Id;
        public string UniqueId => uid;
        public bool IsValidObject => !deleted;
        public void Dispose() { }
        /// <summary>
        /// This is a plain property in the stub: setting it needs no open transaction and works on
        /// any element. Revit requires a modifiable document and throws for elements that cannot be
        /// pinned.
        /// </summary>
        public bool Pinned { get; set; }
        /// <summary>The categories a parameter element is bound to (read by the add-in as a feature column); null for other elements.</summary>
        public string ParameterBinding => this is ParameterElement p && p.bound ? string.Join("; ", p.cats.Select(c => doc.Settings.Categories.get_Item(c)?.Name ?? c.ToString())) : null;
        public bool ViewSpecific => ownerViewId >= 0;
        public ElementId OwnerViewId => new ElementId(ownerViewId);
        public ElementId LevelId => new ElementId(levelId);
        public WorksetId WorksetId => new WorksetId(worksetId);
        public ElementId CreatedPhaseId { get => PhaseParam(BuiltInParameter.PHASE_CREATED); set => SetPhase(BuiltInParameter.PHASE_CREATED, value); }
        public ElementId DemolishedPhaseId { get => PhaseParam(BuiltInParameter.PHASE_DEMOLISHED); set => SetPhase(BuiltInParameter.PHASE_DEMOLISHED, value); }
        ElementId PhaseParam(BuiltInParameter p) => get_Parameter(p)?.AsElementId() ?? ElementId.InvalidElementId;
        void SetPhase(BuiltInParameter p, ElementId v) => Param(p, StorageType.ElementId, ParameterType.Invalid).Set(v);

        /// <summary>Built-in parameter that holds the name of elements of this class (INVALID: the name is a field).</summary>
        internal virtual BuiltInParameter NameParam => BuiltInParameter.INVALID;
        /// <summary>True where Revit keeps names of this kind unique and another element has the name n.</summary>
        internal virtual bool NameTaken(string n) => false;
        internal bool NameTakenBy<T>(string n, Func<T, bool> sameKind) where T : Element => doc != null && doc.elems.Values.OfType<T>().Any(x => x != this && x.Name == n && sameKind(x));
        public virtual string Name
        {
            get { var p = NameParam == BuiltInParameter.INVALID ? null : Stored(NameParam); return p != null ? p.AsString() ?? "" : name; }
            set
            {
                if (string.IsNullOrWhiteSpace(value)) throw new Autodesk.Revit.Exceptions.ArgumentException("name", "The name is empty.");
                if (NameTaken(value)) throw new Autodesk.Revit.Exceptions.ArgumentException("name", "The name \"" + value + "\" is already in use.");
                if (NameParam != BuiltInParameter.INVALID) { Param(NameParam, StorageType.String, ParameterType.Text).Set(value); return; }
                doc?.CheckModifiable(); name = value;
            }
        }

        public Category Category => bic == BuiltInCategory.INVALID || doc == null ? null : doc.Settings.Categories.get_Item(bic);
        public ElementId GetTypeId() => new ElementId(typeId);
        /// <summary>
        /// Any id is stored without a check here, while Revit throws when the new type is not valid
        /// for the element. In this stub, only a change made through the element's type parameter
        /// is validated, in Parameter.Store.
        /// </summary>
        public virtual void ChangeTypeId(ElementId t) { doc.CheckModifiable(); typeId = t.IntegerValue; }
        /// <summary>
        /// Revit offers this as a static method that takes the document and returns a map of old to
        /// new type ids. Here it is an instance method that changes each listed element in turn and
        /// returns the type id it was given.
        /// </summary>
        public ElementId ChangeTypeId(ICollection<ElementId> ids, ElementId t) { foreach (var i in ids) doc.GetElement(i).ChangeTypeId(t); return t; }
        public Location Location => location;
        public Element Host => doc.GetElement(new ElementId(hostId));

        public ParameterSet Parameters { get { var s = new ParameterSet(); foreach (var p in parms) s.Insert(p); return s; } }
        public IList<Parameter> GetOrderedParameters() => parms.ToList();
        public Parameter get_Parameter(BuiltInParameter p) => Stored(p) ?? Derived(p);
        internal Parameter Stored(BuiltInParameter p) => parms.FirstOrDefault(x => x.Definition is InternalDefinition d && d.BuiltInParameter == p);
        public Parameter get_Parameter(Guid g) => parms.FirstOrDefault(x => x.IsShared && x.GUID == g);
        public Parameter get_Parameter(Definition d) => d == null ? null : parms.FirstOrDefault(x => x.Definition.Key == d.Key);
        public Parameter Parameter(BuiltInParameter p) => get_Parameter(p);
        public Parameter Parameter(Guid g) => get_Parameter(g);
        public Parameter Parameter(Definition d) => get_Parameter(d);
        public Parameter LookupParameter(string n) => parms.FirstOrDefault(x => x.Definition.Name == n);
        public IList<Parameter> GetParameters(string n) => parms.Where(x => x.Definition.Name == n).ToList();

        /// <summary>Parameters the host computes from the element (type, family, category, id); read-only but for an instance's type.</summary>
        internal virtual Parameter Derived(BuiltInParameter p)
        {
            var t = doc?.GetElement(GetTypeId()) as ElementType;
            switch (p)
            {
                case BuiltInParameter.ELEM_TYPE_PARAM: if (typeId < 0) return null; var tp = Computed(p, GetTypeId()); tp.IsReadOnly = this is ElementType; return tp;
                case BuiltInParameter.SYMBOL_ID_PARAM: return typeId < 0 ? null : Computed(p, GetTypeId());
                case BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM: return typeId < 0 ? null : Computed(p, GetTypeId());
                case BuiltInParameter.ELEM_FAMILY_PARAM: return t == null ? null : Computed(p, t.Id);
                case BuiltInParameter.ALL_MODEL_FAMILY_NAME: return this is ElementType et ? Computed(p, et.FamilyName) : null;
                case BuiltInParameter.ALL_MODEL_TYPE_NAME: return this is ElementType ? Computed(p, Name) : null;
                case BuiltInParameter.ELEM_CATEGORY_PARAM_MT: case BuiltInParameter.ALL_MODEL_FAMILY_CATEGORY: case BuiltInParameter.PARAM_1140362: return bic == BuiltInCategory.INVALID ? null : Computed(p, new ElementId(bic));
                case BuiltInParameter.ID_PARAM: return Computed(p, Id);
                case BuiltInParameter.PARAM_1012109: return this is View && typeId >= 0 ? Computed(p, GetTypeId()) : null;
                case BuiltInParameter.ELEM_PARTITION_PARAM: return doc != null && doc.IsWorkshared ? Computed(p, worksetId) : null;
                case BuiltInParameter.ELEM_LEVEL_PARAM: return levelId < 0 ? null : Computed(p, LevelId);
            }
            return null;
        }
        internal Parameter Computed(BuiltInParameter p, object v) => new Parameter(this, new InternalDefinition(p, ParameterType.Invalid, DB.Parameter.StorageOf(v)), v is ElementId i ? i.IntegerValue : v) { IsReadOnly = true };

        /// <summary>Finds or adds the built-in parameter p (used by creation calls and derived classes).</summary>
        internal Parameter Param(BuiltInParameter p, StorageType st, ParameterType pt)
        {
            var x = Stored(p);
            if (x == null) { x = new Parameter(this, new InternalDefinition(p, pt, st), null); parms.Add(x); }
            return x;
        }
        internal Parameter AddParameter(Definition d)
        {
            var x = get_Parameter(d);
            if (x == null) { x = new Parameter(this, d, null); parms.Add(x); }
            return x;
        }

        /// <summary>
        /// The view argument is ignored here, and only the first solid's box is used. An element
        /// made of several solids can therefore get a smaller box than Revit's, which spans all the
        /// element's geometry and, when given a view, reflects that view.
        /// </summary>
        public BoundingBoxXYZ get_BoundingBox(View v)
        {
            var s = GeometrySolids();
            if (s.Count == 0) return null;
            var b = s[0].GetBoundingBox();
            return new BoundingBoxXYZ { Min = b.Min, Max = b.Max };
        }
        public BoundingBoxXYZ BoundingBox(View v) => get_BoundingBox(v);
        public GeometryElement get_Geometry(Options o) { var s = GeometrySolids(); return s.Count == 0 ? null : new GeometryElement(s.Cast<GeometryObject>()); }
        public GeometryElement Geometry(Options o) => get_Geometry(o);
        /// <summary>The solids this element's stand-in geometry is made of: a box, or a wall's body around its location line.</summary>
        internal virtual List<Solid> GeometrySolids()
        {
            var r = new List<Solid>();
            if (boxMin != null) r.Add(Solid.Box(boxMin, boxMax));
            return r;
        }

        public Entity GetEntity(Schema s) => entities.TryGetValue(s.GUID, out var e) ? new Entity(e) : new Entity();
        public void SetEntity(Entity e) { doc.CheckModifiable(); entities[e.Schema.GUID] = new Entity(e); }
        public bool DeleteEntity(Schema s) { doc.CheckModifiable(); return entities.Remove(s.GUID); }
        public IList<Guid> GetEntitySchemaGuids() => entities.Keys.ToList();

        public ElementOnPhaseStatus GetPhaseStatus(ElementId phaseId)
        {
            var phases = doc.Phases.Cast<Phase>().Select(p => p.id).ToList();
            int at = phases.IndexOf(phaseId.IntegerValue), c = phases.IndexOf(CreatedPhaseId.IntegerValue), d = phases.IndexOf(DemolishedPhaseId.IntegerValue);
            if (at < 0 || c < 0) return ElementOnPhaseStatus.None;
            if (at < c) return ElementOnPhaseStatus.Future;
            if (d >= 0 && at > d) return ElementOnPhaseStatus.Past;
            if (d >= 0 && at == d) return at == c ? ElementOnPhaseStatus.Temporary : ElementOnPhaseStatus.Demolished;
            return at == c ? ElementOnPhaseStatus.New : ElementOnPhaseStatus.Existing;
        }

        public bool HasPhases() => Stored(BuiltInParameter.PHASE_CREATED) != null;
        public bool IsHidden(View v) => v != null && v.hidden.Contains(id);
        public Structure.AnalyticalModel GetAnalyticalModel() => doc.elems.Values.OfType<Structure.AnalyticalModel>().FirstOrDefault(a => a.hostId == id);
        /// <summary>Types this element may take: the element types of its type's class and category.</summary>
        public ICollection<ElementId> GetValidTypes()
        {
            var t = doc.GetElement(GetTypeId());
            return t == null ? new List<ElementId>() : doc.elems.Values.Where(e => e.GetType() == t.GetType() && e.bic == t.bic).Select(e => e.Id).ToList();
        }
        /// <summary>The types valid for every one of the elements (none if one of them takes no type).</summary>
        public static ICollection<ElementId> GetValidTypes(Document d, ICollection<ElementId> elementIds) =>
            elementIds.Select(i => d.GetElement(i).GetValidTypes().AsEnumerable()).Aggregate((a, b) => a.Intersect(b)).ToList();

        public IList<ElementId> GetDependentElements(ElementFilter f) =>
            doc.Dependents(id).Where(i => f == null || f.PassesElement(doc.elems[i])).Select(i => new ElementId(i)).ToList();

        internal IEnumerable<int> References() => new[] { typeId, levelId, ownerViewId, hostId }.Concat(ExtraReferences());
        internal virtual IEnumerable<int> ExtraReferences() { yield break; }

        // ---- model file (also used for undo snapshots) ----
        internal virtual void Write(XElement x)
        {
            x.SetAttributeValue("id", id);
            x.SetAttributeValue("class", GetType().Name);
            if (bic != BuiltInCategory.INVALID) x.SetAttributeValue("category", bic);
            if (NameParam == BuiltInParameter.INVALID) x.SetAttributeValue("name", name);
            if (typeId >= 0) x.SetAttributeValue("type", typeId);
            if (levelId >= 0) x.SetAttributeValue("level", levelId);
            if (worksetId > 0) x.SetAttributeValue("workset", worksetId);
            if (ownerViewId >= 0) x.SetAttributeValue("view", ownerViewId);
            if (hostId >= 0) x.SetAttributeValue("host", hostId);
            x.SetAttributeValue("uid", uid);
            if (location is LocationCurve lc) x.Add(new XElement("curve", Xml.Pts(lc.Curve.GetEndPoint(0), lc.Curve.GetEndPoint(1))));
            if (location is LocationPoint lp) x.Add(new XElement("point", Xml.Pts(lp.Point)));
            if (boxMin != null) x.Add(new XElement("box", Xml.Pts(boxMin, boxMax)));
            foreach (var p in parms) x.Add(p.ToXml());
            foreach (var e in entities.Values) x.Add(e.ToXml());
        }

        internal virtual void Read(XElement x)
        {
            id = (int)x.Attribute("id");
            bic = Xml.Enum(x, "category", BuiltInCategory.INVALID);
            typeId = Xml.Int(x, "type"); levelId = Xml.Int(x, "level"); ownerViewId = Xml.Int(x, "view"); hostId = Xml.Int(x, "host");
            worksetId = Math.Max(0, Xml.Int(x, "workset"));
            uid = (string)x.Attribute("uid") ?? Guid.NewGuid().ToString();
            var c = Xml.Pts(x.Element("curve")); location = c == null ? null : new LocationCurve(this, Line.CreateBound(c[0], c[1]));
            var pt = Xml.Pts(x.Element("point")); if (pt != null) location = new LocationPoint(this, pt[0]);
            var b = Xml.Pts(x.Element("box")); boxMin = b?[0]; boxMax = b?[1];
            var read = x.Elements("p").Select(e => DB.Parameter.FromXml(this, e)).ToList();
            foreach (var p in read)
            {
                var old = parms.FirstOrDefault(q => q.Definition.Key == p.Definition.Key);
                if (old != null) { old.value = p.value; old.IsReadOnly = p.IsReadOnly; } else parms.Add(p);
            }
            parms.RemoveAll(q => !read.Any(p => p.Definition.Key == q.Definition.Key));
            entities.Clear();
            foreach (var e in x.Elements("entity")) { var en = Entity.FromXml(e); if (en != null) entities[en.Schema.GUID] = en; }
            if (NameParam == BuiltInParameter.INVALID) name = (string)x.Attribute("name") ?? "";
            else if (x.Attribute("name") != null && Stored(NameParam) == null) Param(NameParam, StorageType.String, ParameterType.Text).value = (string)x.Attribute("name");
        }

        public override string ToString() => $"{GetType().Name} {id} '{Name}'";
    }

    public class ParameterSet : IEnumerable
    {
        readonly List<Parameter> items = new List<Parameter>();
        /// <summary>
        /// This always adds the parameter and returns true, so the same parameter can appear twice.
        /// Revit's set returns false for a parameter it already holds.
        /// </summary>
        public bool Insert(Parameter p) { items.Add(p); return true; }
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
        public ParameterSetIterator ForwardIterator() => new ParameterSetIterator(items);
    }
    public class ParameterSetIterator : IEnumerator
    {
        readonly IEnumerator e;
        internal ParameterSetIterator(IEnumerable i) { e = i.GetEnumerator(); }
        public object Current => e.Current;
        public bool MoveNext() => e.MoveNext();
        public void Reset() => e.Reset();
    }

    public abstract class Definition
    {
        public string Name { get; internal set; }
        public ParameterType ParameterType { get; internal set; }
        internal StorageType storage;
        public UnitType UnitType => Units.UnitTypeOf(ParameterType);
        public ForgeTypeId GetDataType() => SpecTypeId.Of(ParameterType);
        public ForgeTypeId GetSpecTypeId() => GetDataType();
        public BuiltInParameterGroup ParameterGroup { get; set; }
        internal abstract string Key { get; }
    }
    public enum BuiltInParameterGroup { INVALID = -1, PG_DATA, PG_IDENTITY_DATA, PG_TEXT, PG_GEOMETRY, PG_CONSTRAINTS, PG_PHASING }

    public class InternalDefinition : Definition
    {
        internal InternalDefinition(BuiltInParameter p, ParameterType pt, StorageType st)
        {
            BuiltInParameter = p; Name = LabelUtils.GetLabelFor(p); ParameterType = pt; storage = st;
        }
        internal InternalDefinition(string name, ParameterType pt, StorageType st) { BuiltInParameter = BuiltInParameter.INVALID; Name = name; ParameterType = pt; storage = st; }
        public BuiltInParameter BuiltInParameter { get; }
        public ElementId Id => new ElementId(BuiltInParameter);
        public bool Visible => true;
        internal override string Key => BuiltInParameter != BuiltInParameter.INVALID ? "bip:" + BuiltInParameter : "name:" + Name;
    }

    public class ExternalDefinition : Definition
    {
        internal ExternalDefinition(string name, Guid g, ParameterType pt, StorageType st) { Name = name; GUID = g; ParameterType = pt; storage = st; }
        public Guid GUID { get; }
        public string Description { get; set; } = "";
        public bool Visible { get; set; } = true;
        internal override string Key => "guid:" + GUID;
    }

    public class Parameter
    {
        internal Element owner;
        internal object value;
        internal Parameter(Element e, Definition d, object v) { owner = e; Definition = d; value = v; }
        public Definition Definition { get; }
        public Element Element => owner;
        public bool IsReadOnly { get; internal set; }
        public bool UserModifiable => !IsReadOnly;
        public bool IsShared => Definition is ExternalDefinition;
        public Guid GUID => (Definition as ExternalDefinition)?.GUID ?? Guid.Empty;
        public ElementId Id => Definition is InternalDefinition d && d.BuiltInParameter != BuiltInParameter.INVALID ? d.Id
            : new ElementId(owner.doc?.ParameterElementIdOf(Definition) ?? -1);
        public StorageType StorageType => Definition.storage;
        public bool HasValue => value != null;
        public DisplayUnitType DisplayUnitType => owner.doc.GetUnits().GetFormatOptions(Definition.UnitType).DisplayUnits;
        public ForgeTypeId GetUnitTypeId() => UnitTypeId.Of(DisplayUnitType);

        public string AsString() => StorageType == StorageType.String ? value as string : null;
        public double AsDouble() => value is double d ? d : 0;
        public int AsInteger() => value is int i ? i : 0;
        public ElementId AsElementId() => StorageType == StorageType.ElementId ? new ElementId(value is int i ? i : -1) : null;
        public string AsValueString() => AsValueString(null);
        public string AsValueString(FormatOptions fo)
        {
            switch (StorageType)
            {
                case StorageType.String: return AsString();
                case StorageType.Integer:
                    if (!HasValue) return null;
                    return Definition.ParameterType == ParameterType.YesNo ? (AsInteger() != 0 ? "Yes" : "No") : AsInteger().ToString(CultureInfo.CurrentCulture);
                case StorageType.ElementId:
                    var e = owner.doc?.GetElement(AsElementId());
                    var cat = e == null ? owner.doc?.Settings.Categories.get_Item((BuiltInCategory)AsElementId().IntegerValue) : null;
                    return e == null ? (cat != null ? cat.Name : AsElementId().IntegerValue < 0 ? "<None>" : AsElementId().ToString()) : e.Name;
                case StorageType.Double:
                    if (!HasValue) return null;
                    fo = fo ?? owner.doc.GetUnits().GetFormatOptions(Definition.UnitType);
                    return UnitFormatUtils.Format(AsDouble(), fo);
            }
            return null;
        }

        public bool Set(string v) => Store(StorageType.String, v);
        public bool Set(int v) => Store(StorageType.Integer, v);
        public bool Set(double v) => StorageType == StorageType.Integer ? Store(StorageType.Integer, (int)v) : Store(StorageType.Double, v);
        public bool Set(ElementId v) => Store(StorageType.ElementId, v?.IntegerValue ?? -1);
        public bool SetValueString(string s)
        {
            if (StorageType != StorageType.Double) return false;
            var fo = owner.doc.GetUnits().GetFormatOptions(Definition.UnitType);
            if (!UnitFormatUtils.TryParse(s, fo, out var d)) return false;
            return Set(d);
        }
        bool Store(StorageType st, object v)
        {
            if (IsReadOnly) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is read-only.");
            if (st != StorageType) throw new Autodesk.Revit.Exceptions.ArgumentException("The value does not fit the parameter's storage type " + StorageType + ".");
            owner.doc?.CheckModifiable();
            if (Definition is InternalDefinition d && d.BuiltInParameter == BuiltInParameter.ELEM_TYPE_PARAM)
            {
                var type = new ElementId((int)v);
                if (!owner.GetValidTypes().Contains(type)) throw new Autodesk.Revit.Exceptions.ArgumentException("The type is not valid for this element.");
                owner.ChangeTypeId(type);
            }
            value = v;
            return true;
        }

        internal static StorageType StorageOf(object v) =>
            v is string ? StorageType.String : v is double ? StorageType.Double : v is int ? StorageType.Integer : v is ElementId ? StorageType.ElementId : StorageType.None;
        internal XElement ToXml()
        {
            var x = new XElement("p");
            if (Definition is InternalDefinition d && d.BuiltInParameter != BuiltInParameter.INVALID) x.SetAttributeValue("bip", d.BuiltInParameter);
            else x.SetAttributeValue("name", Definition.Name);
            if (Definition is ExternalDefinition ed) x.SetAttributeValue("guid", ed.GUID);
            x.SetAttributeValue("storage", StorageType);
            if (Definition.ParameterType != ParameterType.Invalid) x.SetAttributeValue("ptype", Definition.ParameterType);
            if (IsReadOnly) x.SetAttributeValue("readonly", "1");
            if (value != null) x.Value = Xml.Str(value);
            return x;
        }
        internal static Parameter FromXml(Element e, XElement x)
        {
            var st = Xml.Enum(x, "storage", StorageType.String);
            var pt = Xml.Enum(x, "ptype", ParameterType.Invalid);
            var name = (string)x.Attribute("name");
            Definition d = x.Attribute("bip") != null ? new InternalDefinition(Xml.Enum(x, "bip", BuiltInParameter.INVALID), pt, st)
                : x.Attribute("guid") != null ? (Definition)new ExternalDefinition(name, (Guid)x.Attribute("guid"), pt, st)
                : new InternalDefinition(name, pt, st);
            object v = x.IsEmpty ? null : Xml.Parse(st, x.Value);
            return new Parameter(e, d, v) { IsReadOnly = (string)x.Attribute("readonly") == "1" };
        }
    }

    public class Category
    {
        internal Document doc;
        internal BuiltInCategory bic;
        internal Category(Document d, BuiltInCategory b, string name, CategoryType t) { doc = d; bic = b; Name = name; CategoryType = t; }
        public string Name { get; }
        public ElementId Id => new ElementId(bic);
        public BuiltInCategory BuiltInCategory => bic;
        public CategoryType CategoryType { get; }
        public Category Parent => null;
        public CategoryNameMap SubCategories { get; } = new CategoryNameMap();
        public bool AllowsBoundParameters => CategoryType == CategoryType.Model;
        public bool CanAddSubcategory => CategoryType == CategoryType.Model;
        public bool HasMaterialQuantities => CategoryType == CategoryType.Model;
        public bool IsCuttable => CategoryType == CategoryType.Model;
        public Color LineColor { get; set; } = new Color(0, 0, 0);
        public Material Material { get; set; }
        internal readonly Dictionary<GraphicsStyleType, int> weights = new Dictionary<GraphicsStyleType, int>();
        public int? GetLineWeight(GraphicsStyleType t) => weights.TryGetValue(t, out var w) ? w : (int?)null;
        public void SetLineWeight(int w, GraphicsStyleType t)
        {
            if (w < 1 || w > 16) throw new Autodesk.Revit.Exceptions.ArgumentOutOfRangeException("lineWeight", "The line weight must be 1 to 16.");
            doc.CheckModifiable(); weights[t] = w;
        }
        public static Category GetCategory(Document d, BuiltInCategory b) => d.Settings.Categories.get_Item(b);
        public static Category GetCategory(Document d, ElementId id) => d.Settings.Categories.get_Item((BuiltInCategory)id.IntegerValue);
        public override string ToString() => Name;
    }

    public enum GraphicsStyleType { Projection = 1, Cut = 2 }

    public static class NamingUtils
    {
        const string Forbidden = "{}[]|;<>?`~\\:";
        public static bool IsValidName(string n) => !string.IsNullOrWhiteSpace(n) && n.IndexOfAny(Forbidden.ToCharArray()) < 0;
        public static int CompareNames(string a, string b) => string.Compare(a, b, StringComparison.CurrentCultureIgnoreCase);
    }

    public class CategoryNameMap : IEnumerable
    {
        internal readonly SortedDictionary<string, Category> map = new SortedDictionary<string, Category>();
        public virtual int Size => map.Count;
        public bool IsEmpty => Size == 0;
        public bool Contains(string n) => map.ContainsKey(n);
        public Category get_Item(string n) => map.TryGetValue(n, out var c) ? c : null;
        public Category Item(string n) => get_Item(n);
        public virtual IEnumerator GetEnumerator() => map.Values.ToList().GetEnumerator();
    }

    public class Categories : CategoryNameMap
    {
        internal Document doc;
        internal Categories(Document d) { doc = d; }
        /// <summary>The host's categories: one for each built-in category, named and typed as the model file declares or by default.</summary>
        public Category get_Item(BuiltInCategory b)
        {
            if (b == BuiltInCategory.INVALID || !Enum.IsDefined(typeof(BuiltInCategory), b)) return null;
            var c = map.Values.FirstOrDefault(x => x.bic == b);
            if (c == null) { c = new Category(doc, b, Xml.CategoryName(b), DefaultType(b)); map[c.Name] = c; }
            return c;
        }
        static CategoryType DefaultType(BuiltInCategory b)
        {
            switch (b)
            {
                case BuiltInCategory.OST_Dimensions: case BuiltInCategory.OST_TextNotes: case BuiltInCategory.OST_Levels: case BuiltInCategory.OST_Grids:
                case BuiltInCategory.OST_Viewports: case BuiltInCategory.OST_TitleBlocks: case BuiltInCategory.OST_Viewers: return CategoryType.Annotation;
                case BuiltInCategory.OST_Views: case BuiltInCategory.OST_Schedules: case BuiltInCategory.OST_Phases: case BuiltInCategory.OST_PhaseFilters:
                case BuiltInCategory.OST_Materials: case BuiltInCategory.OST_ProjectInformation: case BuiltInCategory.OST_LinePatterns: case BuiltInCategory.OST_FillPatterns:
                case BuiltInCategory.OST_RasterImages: case BuiltInCategory.OST_Families: return CategoryType.Internal;
                default: return CategoryType.Model;
            }
        }
        public override IEnumerator GetEnumerator() { foreach (BuiltInCategory b in Enum.GetValues(typeof(BuiltInCategory))) get_Item(b); return base.GetEnumerator(); }
        public override int Size { get { GetEnumerator(); return map.Count; } }
        public Category Item(BuiltInCategory b) => get_Item(b);
        internal Category Declare(BuiltInCategory b, string name, CategoryType t) { map.Remove(map.FirstOrDefault(x => x.Value.bic == b).Key ?? "\0"); return map[name] = new Category(doc, b, name, t); }
    }

    public class Settings
    {
        internal Settings(Document d) { Categories = new Categories(d); }
        public Categories Categories { get; }
    }

    /// <summary>Helpers to read and write the plain XML model file.</summary>
    internal static class Xml
    {
        static readonly CultureInfo I = CultureInfo.InvariantCulture;
        public static string Pts(params XYZ[] p) => string.Join(" ", p.SelectMany(q => new[] { q.X, q.Y, q.Z }).Select(d => d.ToString("R", I)));
        public static XYZ[] Pts(XElement x)
        {
            if (x == null) return null;
            var d = x.Value.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(s => double.Parse(s, I)).ToArray();
            return Enumerable.Range(0, d.Length / 3).Select(i => new XYZ(d[3 * i], d[3 * i + 1], d[3 * i + 2])).ToArray();
        }
        public static int Int(XElement x, string a, int def = -1) => x.Attribute(a) == null ? def : int.Parse((string)x.Attribute(a), I);
        public static double Dbl(XElement x, string a, double def = 0) => x.Attribute(a) == null ? def : double.Parse((string)x.Attribute(a), I);
        public static bool Bool(XElement x, string a) => (string)x.Attribute(a) == "1" || (string)x.Attribute(a) == "true";
        public static T Enum<T>(XElement x, string a, T def) where T : struct => x.Attribute(a) != null && System.Enum.TryParse((string)x.Attribute(a), out T v) ? v : def;
        public static string Str(object v) => v is double d ? d.ToString("R", I) : v is int i ? i.ToString(I) : v?.ToString();
        public static object Parse(StorageType st, string s)
        {
            switch (st)
            {
                case StorageType.Double: return double.Parse(s, I);
                case StorageType.Integer: case StorageType.ElementId: return int.Parse(s, I);
                default: return s;
            }
        }
        public static string CategoryName(BuiltInCategory b)
        {
            var s = b.ToString().Replace("OST_", "");
            return string.Concat(s.Select((ch, i) => i > 0 && char.IsUpper(ch) && !char.IsUpper(s[i - 1]) ? " " + ch : ch.ToString()));
        }
    }
}
