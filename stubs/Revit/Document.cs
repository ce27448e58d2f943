// Stand-in for the Revit API's Document (Autodesk.Revit.DB): the in-memory model, its model file, transactions with real roll-back, deletion with dependents, worksets and parameter bindings.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Keeps the model in memory as elements keyed by id and stores it as an XML model file in
    /// place of an RVT file. Starting a Transaction, SubTransaction or TransactionGroup pushes a
    /// snapshot of the whole model; commit drops that snapshot and roll-back reads it back, reusing
    /// the same element objects. Unlike Revit, commit runs no regeneration or failure processing.
    /// </summary>
    public class Document : IDisposable
    {
        internal readonly SortedDictionary<int, Element> elems = new SortedDictionary<int, Element>();
        internal readonly List<Workset> worksets = new List<Workset>();
        internal readonly Stack<Snapshot> marks = new Stack<Snapshot>();
        internal int openTransactions;
        internal int activeViewId = -1, activeWorksetId = 0;
        internal Units units = new Units();
        internal string title = "Project";

        internal Document(Application app)
        {
            Application = app;
            Settings = new Settings(this);
            Create = new Creation.Document(this);
            ParameterBindings = new BindingMap(this);
        }

        public Application Application { get; }
        public Settings Settings { get; }
        public Creation.Document Create { get; }
        public BindingMap ParameterBindings { get; }
        public string Title => title;
        public string PathName { get; internal set; } = "";
        public bool IsWorkshared { get; internal set; }
        public bool IsModified { get; internal set; }
        /// <summary>
        /// These three are fixed values: a document here is never a family, linked or read-only
        /// document, whatever Revit would report for the same file.
        /// </summary>
        public bool IsFamilyDocument => false;
        public bool IsLinked => false;
        public bool IsReadOnly => false;
        public bool IsModifiable => openTransactions > 0;
        public bool IsValidObject => Application.Documents.Contains(this);
        public void Dispose() { }

        public ProjectInfo ProjectInformation => elems.Values.OfType<ProjectInfo>().FirstOrDefault();
        public PhaseArray Phases { get { var a = new PhaseArray(); foreach (var p in elems.Values.OfType<Phase>()) a.Append(p); return a; } }
        public View ActiveView { get => GetElement(new ElementId(activeViewId)) as View; internal set => activeViewId = value?.id ?? -1; }

        public Element GetElement(ElementId id) => id != null && elems.TryGetValue(id.IntegerValue, out var e) ? e : null;
        public Element GetElement(string uniqueId) => elems.Values.FirstOrDefault(e => e.uid == uniqueId);
        public Element GetElement(Reference r) => GetElement(r?.ElementId);
        public Units GetUnits() => units;
        public void SetUnits(Units u) { CheckModifiable(); units = u; }
        public WorksetTable GetWorksetTable() => new WorksetTable(this);
        /// <summary>
        /// Returns the document's own path as the central path, since there is no separate central
        /// model here; Revit returns the central file's location for a local copy.
        /// </summary>
        public ModelPath GetWorksharingCentralModelPath() => IsWorkshared ? new ModelPath(PathName) : null;
        /// <summary>
        /// Does nothing here; Revit updates geometry and dependent values when this is called.
        /// </summary>
        public void Regenerate() { }
        public bool Close() => Close(false);
        public bool Close(bool save) { if (save) Save(); Application.docs.Remove(this); return true; }

        /// <summary>Deletes the element and every element that depends on it (instances of a deleted type, elements on a deleted level or in a deleted view, hosted elements); returns all deleted ids.</summary>
        public ICollection<ElementId> Delete(ElementId id) => Delete(new[] { id });
        public ICollection<ElementId> Delete(ICollection<ElementId> ids)
        {
            CheckModifiable();
            var all = new List<int>();
            foreach (var i in ids)
            {
                if (!elems.ContainsKey(i.IntegerValue)) throw new Autodesk.Revit.Exceptions.ArgumentException("The element " + i + " is not in the document.");
                if (elems[i.IntegerValue] is ProjectInfo) throw new Autodesk.Revit.Exceptions.ArgumentException("The project information can't be deleted.");
                foreach (var d in new[] { i.IntegerValue }.Concat(Dependents(i.IntegerValue))) if (!all.Contains(d)) all.Add(d);
            }
            foreach (var d in all) { elems[d].deleted = true; elems.Remove(d); }
            if (all.Contains(activeViewId)) activeViewId = elems.Values.OfType<View>().FirstOrDefault(v => !v.IsTemplate)?.id ?? -1;
            return all.Select(d => new ElementId(d)).ToList();
        }
        internal List<int> Dependents(int id)
        {
            var r = new List<int>();
            var todo = new Queue<int>(new[] { id });
            while (todo.Count > 0)
            {
                var x = todo.Dequeue();
                foreach (var e in elems.Values)
                    if (e.id != id && !r.Contains(e.id) && e.References().Contains(x)) { r.Add(e.id); todo.Enqueue(e.id); }
            }
            return r;
        }

        internal void CheckModifiable()
        {
            if (openTransactions == 0) throw new Autodesk.Revit.Exceptions.ModificationOutsideTransactionException("Attempt to modify the model outside of transaction.");
            IsModified = true;
        }

        internal T Add<T>(T e, BuiltInCategory bic, string name = null) where T : Element
        {
            CheckModifiable();
            e.doc = this; e.id = elems.Count == 0 ? 1 : Math.Max(elems.Keys.Max(), marks.Count == 0 ? 0 : marks.Max(m => m.maxId)) + 1;
            e.bic = bic; e.uid = Guid.NewGuid().ToString(); e.worksetId = activeWorksetId;
            elems[e.id] = e;
            if (name != null) e.Name = name;
            return e;
        }
        internal int ParameterElementIdOf(Definition d) => elems.Values.OfType<ParameterElement>().FirstOrDefault(p => p.GetDefinition().Key == d.Key)?.id ?? -1;

        // ---- model file ----
        internal XElement ToXml()
        {
            var x = new XElement("model", new XAttribute("title", title));
            if (IsWorkshared) x.SetAttributeValue("workshared", "1");
            if (activeViewId >= 0) x.SetAttributeValue("activeView", activeViewId);
            if (activeWorksetId > 0) x.SetAttributeValue("activeWorkset", activeWorksetId);
            x.Add(units.ToXml());
            foreach (Category c in Settings.Categories)
                x.Add(new XElement("category", new XAttribute("bic", c.bic), new XAttribute("name", c.Name), new XAttribute("type", c.CategoryType), c.weights.Select(w => new XAttribute(w.Key.ToString(), w.Value))));
            foreach (var w in worksets) x.Add(new XElement("workset", new XAttribute("id", w.id), new XAttribute("name", w.Name), new XAttribute("kind", w.Kind)));
            foreach (var s in elems.Values.SelectMany(e => e.entities.Values).Select(e => e.Schema).Distinct()) x.Add(s.ToXml());
            foreach (var e in elems.Values) { var ex = new XElement("element"); e.Write(ex); x.Add(ex); }
            return x;
        }

        internal void Read(XElement x, Dictionary<int, Element> reuse = null)
        {
            title = (string)x.Attribute("title") ?? title;
            IsWorkshared = Xml.Bool(x, "workshared");
            activeViewId = Xml.Int(x, "activeView"); activeWorksetId = Math.Max(0, Xml.Int(x, "activeWorkset"));
            units = Units.FromXml(x.Element("units"));
            foreach (var c in x.Elements("category"))
            {
                var cat = Settings.Categories.Declare(Xml.Enum(c, "bic", BuiltInCategory.INVALID), (string)c.Attribute("name"), Xml.Enum(c, "type", CategoryType.Model));
                foreach (GraphicsStyleType t in Enum.GetValues(typeof(GraphicsStyleType))) if (c.Attribute(t.ToString()) != null) cat.weights[t] = Xml.Int(c, t.ToString());
            }
            worksets.Clear();
            foreach (var w in x.Elements("workset")) worksets.Add(new Workset(this, Xml.Int(w, "id"), (string)w.Attribute("name"), Xml.Enum(w, "kind", WorksetKind.UserWorkset)));
            foreach (var s in x.Elements("schema")) Schema.FromXml(s);
            var before = elems.Values.ToList();
            elems.Clear();
            foreach (var ex in x.Elements("element"))
            {
                var id = Xml.Int(ex, "id");
                Element e = null;
                if (reuse != null && reuse.TryGetValue(id, out var old) && old.GetType().Name == (string)ex.Attribute("class")) e = old;
                e = e ?? ElementClasses.New((string)ex.Attribute("class"));
                e.doc = this; e.deleted = false;
                e.Read(ex);
                elems[e.id] = e;
            }
            foreach (var e in before) if (!elems.TryGetValue(e.id, out var now) || now != e) e.deleted = true; // made in a rolled-back transaction
            if (activeViewId < 0 || !elems.ContainsKey(activeViewId)) activeViewId = elems.Values.OfType<View>().FirstOrDefault(v => !v.IsTemplate && !(v is ViewSchedule))?.id ?? -1;
        }

        internal static Document Open(Application app, string path)
        {
            var d = new Document(app) { PathName = Path.GetFullPath(path) };
            d.title = Path.GetFileNameWithoutExtension(path);
            d.Read(XDocument.Load(path).Root);
            return d;
        }

        public void Save() { if (string.IsNullOrEmpty(PathName)) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document has never been saved."); SaveAs(PathName); }
        public void SaveAs(string path) => SaveAs(path, null);
        public void SaveAs(string path, SaveAsOptions o)
        {
            if (openTransactions > 0) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document can't be saved while a transaction is open.");
            if (o?.OverwriteExistingFile == false && File.Exists(path) && Path.GetFullPath(path) != PathName) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The file exists.");
            var x = ToXml(); x.SetAttributeValue("title", null);
            new XDocument(x).Save(path);
            PathName = Path.GetFullPath(path); title = Path.GetFileNameWithoutExtension(path); IsModified = false;
        }

        // ---- undo ----
        internal class Snapshot { public XElement model; public Dictionary<int, Element> objects; public int maxId; }
        internal void Mark() => marks.Push(new Snapshot { model = ToXml(), objects = new Dictionary<int, Element>(elems), maxId = elems.Count == 0 ? 0 : elems.Keys.Max() });
        internal void Undo() { var s = marks.Pop(); Read(s.model, s.objects); }
        internal void Drop() => marks.Pop();
    }

    public class SaveAsOptions { public bool OverwriteExistingFile { get; set; } }

    public class Transaction : IDisposable
    {
        readonly Document doc;
        TransactionStatus status = TransactionStatus.Uninitialized;
        public Transaction(Document d) { doc = d; }
        public Transaction(Document d, string name) : this(d) { Name = name; }
        public string Name { get; set; }
        /// <summary>
        /// Starts even when no name has been set, unlike Revit, which throws for a transaction
        /// without a name.
        /// </summary>
        public TransactionStatus Start()
        {
            if (doc.openTransactions > 0) throw new Autodesk.Revit.Exceptions.InvalidOperationException("A transaction is already open in the document.");
            doc.Mark(); doc.openTransactions++; return status = TransactionStatus.Started;
        }
        public TransactionStatus Start(string name) { Name = name; return Start(); }
        /// <summary>
        /// Only drops the snapshot, with none of the failure processing Revit runs on commit, so a
        /// commit here always ends as Committed and never as RolledBack.
        /// </summary>
        public TransactionStatus Commit() { End(); doc.Drop(); return status = TransactionStatus.Committed; }
        public TransactionStatus RollBack() { End(); doc.Undo(); return status = TransactionStatus.RolledBack; }
        void End() { if (status != TransactionStatus.Started) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started."); doc.openTransactions--; }
        public TransactionStatus GetStatus() => status;
        public bool HasStarted() => status == TransactionStatus.Started;
        public bool HasEnded() => status == TransactionStatus.Committed || status == TransactionStatus.RolledBack;
        public bool IsValidObject => true;
        public FailureHandlingOptions GetFailureHandlingOptions() => new FailureHandlingOptions();
        /// <summary>
        /// The options are ignored, so failure preprocessors and clear-after-rollback settings have
        /// no effect in this stub.
        /// </summary>
        public void SetFailureHandlingOptions(FailureHandlingOptions o) { }
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }
    public class FailureHandlingOptions { public FailureHandlingOptions SetClearAfterRollback(bool b) => this; }

    public class SubTransaction : IDisposable
    {
        readonly Document doc;
        TransactionStatus status = TransactionStatus.Uninitialized;
        public SubTransaction(Document d) { doc = d; }
        public TransactionStatus Start()
        {
            if (doc.openTransactions == 0) throw new Autodesk.Revit.Exceptions.InvalidOperationException("A sub-transaction needs an open transaction.");
            doc.Mark(); return status = TransactionStatus.Started;
        }
        public TransactionStatus Commit() { Check(); doc.Drop(); return status = TransactionStatus.Committed; }
        public TransactionStatus RollBack() { Check(); doc.Undo(); return status = TransactionStatus.RolledBack; }
        void Check() { if (status != TransactionStatus.Started) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The sub-transaction has not been started."); }
        public TransactionStatus GetStatus() => status;
        public bool HasStarted() => status == TransactionStatus.Started;
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }

    public class TransactionGroup : IDisposable
    {
        readonly Document doc;
        TransactionStatus status = TransactionStatus.Uninitialized;
        public TransactionGroup(Document d) { doc = d; }
        public TransactionGroup(Document d, string name) : this(d) { Name = name; }
        public string Name { get; set; }
        public TransactionStatus Start()
        {
            if (doc.openTransactions > 0) throw new Autodesk.Revit.Exceptions.InvalidOperationException("A transaction group can't start inside a transaction.");
            doc.Mark(); return status = TransactionStatus.Started;
        }
        public TransactionStatus Start(string name) { Name = name; return Start(); }
        public TransactionStatus Commit() { Check(); doc.Drop(); return status = TransactionStatus.Committed; }
        /// <summary>
        /// Same as Commit here, because the stub keeps no undo list; in Revit, assimilating merges
        /// the group's transactions into one undo item.
        /// </summary>
        public TransactionStatus Assimilate() => Commit();
        public TransactionStatus RollBack() { Check(); doc.Undo(); return status = TransactionStatus.RolledBack; }
        void Check() { if (status != TransactionStatus.Started) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The group has not been started."); }
        public TransactionStatus GetStatus() => status;
        public bool HasStarted() => status == TransactionStatus.Started;
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }

    public class ModelPath
    {
        internal ModelPath(string p) { CentralServerPath = p; }
        public bool ServerPath => CentralServerPath.StartsWith("RSN://", StringComparison.OrdinalIgnoreCase);
        public string CentralServerPath { get; }
        public bool Empty => string.IsNullOrEmpty(CentralServerPath);
    }
    public static class ModelPathUtils
    {
        public static string ConvertModelPathToUserVisiblePath(ModelPath p) => p?.CentralServerPath;
        public static ModelPath ConvertUserVisiblePathToModelPath(string p) => new ModelPath(p);
    }

    public class WorksetId
    {
        public static readonly WorksetId InvalidWorksetId = new WorksetId(-1);
        public WorksetId(int i) { IntegerValue = i; }
        public int IntegerValue { get; }
        public override bool Equals(object o) => o is WorksetId w && w.IntegerValue == IntegerValue;
        public override int GetHashCode() => IntegerValue;
        public static bool operator ==(WorksetId a, WorksetId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(WorksetId a, WorksetId b) => !(a == b);
        public override string ToString() => IntegerValue.ToString();
    }

    public class WorksetPreview
    {
        internal Document doc; internal int id;
        public WorksetId Id => new WorksetId(id);
        public string Name { get; internal set; }
        public string Owner => "";
        public Guid UniqueId => new Guid(id, 0, 0, new byte[8]);
        public bool IsDefaultWorkset => doc.worksets.FirstOrDefault()?.id == id;
    }

    public class Workset : WorksetPreview
    {
        internal Workset(Document d, int i, string n, WorksetKind k) { doc = d; id = i; Name = n; Kind = k; }
        public WorksetKind Kind { get; }
        /// <summary>
        /// Fixed true: every workset here counts as open, editable and visible by default, whatever
        /// Revit would report for it.
        /// </summary>
        public bool IsOpen => true;
        public bool IsEditable => true;
        public bool IsVisibleByDefault => true;
        public static Workset Create(Document d, string name)
        {
            // There is no check that the document is workshared, whereas Revit throws for a
            // document without worksharing.
            d.CheckModifiable();
            if (!WorksetTable.IsWorksetNameUnique(d, name)) throw new Autodesk.Revit.Exceptions.ArgumentException("The workset name is in use.");
            var w = new Workset(d, d.worksets.Count == 0 ? 1 : d.worksets.Max(x => x.id) + 1, name, WorksetKind.UserWorkset);
            d.worksets.Add(w); return w;
        }
    }

    public class WorksetTable
    {
        readonly Document doc;
        internal WorksetTable(Document d) { doc = d; }
        public Workset GetWorkset(WorksetId id) => doc.worksets.FirstOrDefault(w => w.id == id.IntegerValue);
        public Workset GetWorkset(Guid g) => doc.worksets.FirstOrDefault(w => w.UniqueId == g);
        public WorksetId GetActiveWorksetId() => new WorksetId(doc.activeWorksetId);
        public void SetActiveWorksetId(WorksetId id)
        {
            if (GetWorkset(id) == null) throw new Autodesk.Revit.Exceptions.ArgumentException("No such workset.");
            doc.activeWorksetId = id.IntegerValue;
        }
        public static bool IsWorksetNameUnique(Document d, string n) => !d.worksets.Any(w => w.Name == n);
        public static void RenameWorkset(Document d, WorksetId id, string n) { d.CheckModifiable(); d.worksets.First(w => w.id == id.IntegerValue).Name = n; }
    }

    public abstract class WorksetFilter : IDisposable { internal abstract bool Passes(Workset w); public void Dispose() { } }
    public class WorksetKindFilter : WorksetFilter
    {
        readonly WorksetKind k; readonly bool inverted;
        public WorksetKindFilter(WorksetKind k, bool inverted = false) { this.k = k; this.inverted = inverted; }
        internal override bool Passes(Workset w) => (w.Kind == k) != inverted;
    }

    public class FilteredWorksetCollector : IEnumerable<Workset>, IDisposable
    {
        readonly Document doc; WorksetKind? kind; readonly List<WorksetFilter> filters = new List<WorksetFilter>();
        public FilteredWorksetCollector(Document d) { doc = d; }
        public void Dispose() { }
        public FilteredWorksetCollector WherePasses(WorksetFilter f) { filters.Add(f); return this; }
        public FilteredWorksetCollector OfKind(WorksetKind k) { kind = k; return this; }
        public IList<Workset> ToWorksets() => this.ToList();
        public IList<WorksetId> ToWorksetIds() => this.Select(w => w.Id).ToList();
        public IEnumerator<Workset> GetEnumerator() => doc.worksets.Where(w => (kind == null || w.Kind == kind) && filters.All(f => f.Passes(w))).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public static class WorksharingUtils
    {
        /// <summary>
        /// Fixed values: every element counts as owned by the current user, and the tooltip info
        /// names the current Windows user as creator and last editor, with no owner.
        /// </summary>
        public static CheckoutStatus GetCheckoutStatus(Document d, ElementId id) => CheckoutStatus.OwnedByCurrentUser;
        public static WorksharingTooltipInfo GetWorksharingTooltipInfo(Document d, ElementId id) => new WorksharingTooltipInfo();
    }
    public class WorksharingTooltipInfo { public string Creator => Environment.UserName; public string Owner => ""; public string LastChangedBy => Environment.UserName; }

    public class Reference
    {
        public Reference(Element e) { ElementId = e.Id; }
        public ElementId ElementId { get; }
    }

    public class ProjectInfo : Element
    {
        public string Number { get => LookupParameter("Number")?.AsString(); set => Field("Number").Set(value); }
        public string Author { get => LookupParameter("Author")?.AsString(); set => Field("Author").Set(value); }
        public string ClientName { get => LookupParameter("Client Name")?.AsString(); set => Field("Client Name").Set(value); }
        public string Address { get => LookupParameter("Project Address")?.AsString(); set => Field("Project Address").Set(value); }
        public string Status { get => LookupParameter("Project Status")?.AsString(); set => Field("Project Status").Set(value); }
        public string BuildingName { get => LookupParameter("Building Name")?.AsString(); set => Field("Building Name").Set(value); }
        Parameter Field(string n) => LookupParameter(n) ?? AddParameter(new InternalDefinition(n, ParameterType.Text, StorageType.String));
    }

    public class Phase : Element
    {
        public int SequenceNumber => doc.Phases.Cast<Phase>().ToList().IndexOf(this) + 1;
    }
    public class PhaseArray : IEnumerable
    {
        readonly List<Phase> items = new List<Phase>();
        public void Append(Phase p) => items.Add(p);
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public Phase this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
    public enum PhaseStatusPresentation { DontShow, ShowByCategory, ShowOverriden }
    public class PhaseFilter : Element
    {
        readonly Dictionary<ElementOnPhaseStatus, PhaseStatusPresentation> shown = new Dictionary<ElementOnPhaseStatus, PhaseStatusPresentation>();
        public PhaseStatusPresentation GetPhaseStatusPresentation(ElementOnPhaseStatus s) => shown.TryGetValue(s, out var p) ? p : PhaseStatusPresentation.ShowByCategory;
        public void SetPhaseStatusPresentation(ElementOnPhaseStatus s, PhaseStatusPresentation p) { doc.CheckModifiable(); shown[s] = p; }
        public static PhaseFilter Create(Document d, string name) => d.Add(new PhaseFilter(), BuiltInCategory.OST_PhaseFilters, name);
        internal override void Write(XElement x) { base.Write(x); foreach (var s in shown) x.SetAttributeValue(s.Key.ToString(), s.Value); }
        internal override void Read(XElement x)
        {
            base.Read(x); shown.Clear();
            foreach (ElementOnPhaseStatus s in Enum.GetValues(typeof(ElementOnPhaseStatus))) if (x.Attribute(s.ToString()) != null) shown[s] = Xml.Enum(x, s.ToString(), PhaseStatusPresentation.ShowByCategory);
        }
    }

    // ---- parameter bindings ----
    public class ParameterElement : Element
    {
        internal ParameterType ptype; internal StorageType storage; internal bool typeBinding; internal List<BuiltInCategory> cats = new List<BuiltInCategory>();
        internal bool bound;
        public virtual Definition GetDefinition() => new InternalDefinition(Name, ptype, storage);
        internal override void Write(XElement x)
        {
            base.Write(x);
            x.SetAttributeValue("ptype", ptype); x.SetAttributeValue("storage", storage);
            if (bound) { x.SetAttributeValue("binding", typeBinding ? "type" : "instance"); x.SetAttributeValue("categories", string.Join(" ", cats)); }
        }
        internal override void Read(XElement x)
        {
            base.Read(x);
            ptype = Xml.Enum(x, "ptype", ParameterType.Text); storage = Xml.Enum(x, "storage", StorageType.String);
            bound = x.Attribute("binding") != null; typeBinding = (string)x.Attribute("binding") == "type";
            cats = ((string)x.Attribute("categories") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => (BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), s)).ToList();
        }
    }

    public class SharedParameterElement : ParameterElement
    {
        internal Guid guid;
        public Guid GuidValue => guid;
        public override Definition GetDefinition() => new ExternalDefinition(Name, guid, ptype, storage);
        public static SharedParameterElement Lookup(Document d, Guid g) => d.elems.Values.OfType<SharedParameterElement>().FirstOrDefault(s => s.guid == g);
        internal override void Write(XElement x) { base.Write(x); x.SetAttributeValue("guid", guid); }
        internal override void Read(XElement x) { base.Read(x); guid = (Guid)x.Attribute("guid"); }
    }

    public abstract class Binding { }
    public abstract class ElementBinding : Binding
    {
        protected ElementBinding(CategorySet c) { Categories = c ?? new CategorySet(); }
        public CategorySet Categories { get; set; }
    }
    public class InstanceBinding : ElementBinding { public InstanceBinding() : base(null) { } public InstanceBinding(CategorySet c) : base(c) { } }
    public class TypeBinding : ElementBinding { public TypeBinding() : base(null) { } public TypeBinding(CategorySet c) : base(c) { } }

    public class CategorySet : IEnumerable
    {
        internal readonly List<Category> items = new List<Category>();
        public bool Insert(Category c) { if (Contains(c)) return false; items.Add(c); return true; }
        public bool Contains(Category c) => items.Any(x => x.bic == c.bic);
        public bool Erase(Category c) => items.RemoveAll(x => x.bic == c.bic) > 0;
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>Project and shared parameters bound to categories: kept as ParameterElement elements; binding adds the parameter to each element of the categories.</summary>
    public class BindingMap : IEnumerable
    {
        readonly Document doc;
        internal BindingMap(Document d) { doc = d; }
        ParameterElement Find(Definition d) => d == null ? null : doc.elems.Values.OfType<ParameterElement>().FirstOrDefault(p => p.bound && p.GetDefinition().Key == d.Key);
        public bool Contains(Definition d) => Find(d) != null;
        public Binding this[Definition d]
        {
            get
            {
                var p = Find(d); if (p == null) return null;
                var cs = new CategorySet(); foreach (var c in p.cats) cs.Insert(doc.Settings.Categories.get_Item(c));
                return p.typeBinding ? (Binding)new TypeBinding(cs) : new InstanceBinding(cs);
            }
        }
        public int Size => doc.elems.Values.OfType<ParameterElement>().Count(p => p.bound);
        public bool IsEmpty => Size == 0;
        public bool Insert(Definition d, Binding b) => Set(d, b, false);
        public bool ReInsert(Definition d, Binding b) => Set(d, b, true);
        public bool Remove(Definition d) { var p = Find(d); if (p == null) return false; doc.CheckModifiable(); p.bound = false; return true; }
        bool Set(Definition d, Binding b, bool re)
        {
            doc.CheckModifiable();
            var p = Find(d);
            if (p != null && !re) return false;
            if (p == null)
            {
                p = doc.elems.Values.OfType<ParameterElement>().FirstOrDefault(q => q.GetDefinition().Key == d.Key)
                    ?? (d is ExternalDefinition ed ? doc.Add(new SharedParameterElement { guid = ed.GUID }, BuiltInCategory.INVALID) : doc.Add(new ParameterElement(), BuiltInCategory.INVALID));
                p.Name = d.Name; p.ptype = d.ParameterType; p.storage = d.storage == StorageType.None ? Units.StorageOf(d.ParameterType) : d.storage;
            }
            var eb = (ElementBinding)b;
            p.bound = true; p.typeBinding = b is TypeBinding; p.cats = eb.Categories.items.Select(c => c.bic).ToList();
            var def = p.GetDefinition();
            foreach (var e in doc.elems.Values.Where(e => p.cats.Contains(e.bic) && (e is ElementType) == p.typeBinding)) e.AddParameter(def);
            return true;
        }
        public DefinitionBindingMapIterator ForwardIterator() => new DefinitionBindingMapIterator(this, doc.elems.Values.OfType<ParameterElement>().Where(p => p.bound).Select(p => p.GetDefinition()).ToList());
        public IEnumerator GetEnumerator() => ForwardIterator();
    }
    public class DefinitionBindingMapIterator : IEnumerator
    {
        readonly BindingMap map; readonly List<Definition> defs; int i = -1;
        internal DefinitionBindingMapIterator(BindingMap m, List<Definition> d) { map = m; defs = d; }
        public Definition Key => defs[i];
        public object Current => map[Key];
        public bool MoveNext() => ++i < defs.Count;
        public void Reset() => i = -1;
    }

    public static class ElementTransformUtils
    {
        /// <summary>Copies elements with their parameters into another open document (types and levels are matched by name there).</summary>
        public static ICollection<ElementId> CopyElements(Document source, ICollection<ElementId> ids, Document dest, Transform t, CopyPasteOptions o)
        {
            dest.CheckModifiable();
            var r = new List<ElementId>();
            foreach (var id in ids)
            {
                var e = source.GetElement(id); var x = new XElement("element"); e.Write(x);
                var c = ElementClasses.New(e.GetType().Name); c.doc = dest; c.Read(x);
                dest.Add(c, e.bic);
                // Types and levels are matched by class and name in the destination, and with no
                // match the id becomes -1, whereas Revit copies a missing type along. Owner view
                // and host are always dropped, and the options argument is ignored.
                c.typeId = MatchByName(source, dest, e.typeId); c.levelId = MatchByName(source, dest, e.levelId); c.ownerViewId = -1; c.hostId = -1;
                if (t != null && c.location is LocationCurve lc) lc.Curve = lc.Curve.CreateTransformed(t);
                if (t != null && c.location is LocationPoint lp) lp.Point = t.OfPoint(lp.Point);
                r.Add(c.Id);
            }
            return r;
        }
        static int MatchByName(Document s, Document d, int id)
        {
            var e = s.GetElement(new ElementId(id)); if (e == null) return -1;
            return d.elems.Values.FirstOrDefault(x => x.GetType() == e.GetType() && x.Name == e.Name)?.id ?? -1;
        }
        public static void MoveElement(Document d, ElementId id, XYZ v)
        {
            d.CheckModifiable(); var e = d.GetElement(id);
            if (e.location is LocationCurve lc) lc.Curve = lc.Curve.CreateTransformed(Transform.CreateTranslation(v));
            else if (e.location is LocationPoint lp) lp.Point = lp.Point + v;
        }
    }
    public class CopyPasteOptions { }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Architecture;

    public class Document
    {
        readonly DB.Document doc;
        internal Document(DB.Document d) { doc = d; }
        /// <summary>An unplaced room in the given phase.</summary>
        public Room NewRoom(Phase phase)
        {
            var r = doc.Add(new Room(), BuiltInCategory.OST_Rooms);
            r.Param(BuiltInParameter.ROOM_PHASE, StorageType.ElementId, ParameterType.Invalid).value = phase.id;
            r.Param(BuiltInParameter.ROOM_NUMBER, StorageType.String, ParameterType.Text).value = NextNumber();
            r.Name = "Room";
            return r;
        }
        /// <summary>A room placed on the level at the point.</summary>
        public Room NewRoom(Level level, UV point)
        {
            var r = NewRoom(doc.Phases.Cast<Phase>().Last());
            r.levelId = level.id; r.location = new LocationPoint(r, new XYZ(point.U, point.V, level.Elevation));
            return r;
        }
        string NextNumber() => (doc.elems.Values.OfType<Room>().Select(x => int.TryParse(x.Number, out var n) ? n : 0).DefaultIfEmpty(0).Max() + 1).ToString();
        public Grid NewGrid(Line line) => Grid.Create(doc, line);
        public CategorySet NewCategorySet() => new CategorySet();
        public InstanceBinding NewInstanceBinding(CategorySet c) => new InstanceBinding(c);
        public TypeBinding NewTypeBinding(CategorySet c) => new TypeBinding(c);
    }
}
