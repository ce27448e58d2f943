// Stand-in for the Revit user interface API (Autodesk.Revit.UI, .Selection): UI application and documents, selection, views, external command/application interfaces, ribbon classes, colour dialog and preview control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Selection;

[assembly: InternalsVisibleTo("RevitHost")]

namespace Autodesk.Revit.UI
{
    public interface IExternalCommand { Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements); }
    public interface IExternalApplication { Result OnStartup(UIControlledApplication application); Result OnShutdown(UIControlledApplication application); }
    public interface IExternalCommandAvailability { bool IsCommandAvailable(UIApplication app, CategorySet selectedCategories); }

    public class ExternalCommandData
    {
        /// <summary>Made by the host for each command run.</summary>
        public ExternalCommandData(UIApplication app) { Application = app; }
        public UIApplication Application { get; }
        public View View => Application.ActiveUIDocument?.ActiveView;
        public IDictionary<string, string> JournalData { get; } = new Dictionary<string, string>();
    }

    public class UIApplication
    {
        readonly Dictionary<Document, UIDocument> uidocs = new Dictionary<Document, UIDocument>();
        internal Document active;
        internal readonly Ribbon ribbon = new Ribbon();
        public UIApplication(Application app) { Application = app; }
        public Application Application { get; }
        public UIDocument ActiveUIDocument
        {
            get
            {
                if (active == null || !Application.docs.Contains(active)) active = Application.docs.LastOrDefault();
                return active == null ? null : UI(active);
            }
        }
        internal UIDocument UI(Document d) { if (!uidocs.TryGetValue(d, out var u)) uidocs[d] = u = new UIDocument(d, this); return u; }
        public UIDocument OpenAndActivateDocument(string path) { active = Application.OpenDocumentFile(path); return UI(active); }
        public IntPtr MainWindowHandle => System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;
        public void CreateRibbonTab(string n) => ribbon.CreateTab(n);
        public RibbonPanel CreateRibbonPanel(string tab, string n) => ribbon.CreatePanel(tab, n);
        public List<RibbonPanel> GetRibbonPanels(string tab) => ribbon.Panels(tab);
    }

    public class UIControlledApplication
    {
        readonly UIApplication m_uiapplication;
        /// <summary>Made by the host for the add-ins' start.</summary>
        public UIControlledApplication(UIApplication app) { m_uiapplication = app; }
        public ControlledApplication ControlledApplication => new ControlledApplication(m_uiapplication.Application);
        public void CreateRibbonTab(string n) => m_uiapplication.ribbon.CreateTab(n);
        public RibbonPanel CreateRibbonPanel(string n) => m_uiapplication.ribbon.CreatePanel(Ribbon.AddIns, n);
        public RibbonPanel CreateRibbonPanel(string tab, string n) => m_uiapplication.ribbon.CreatePanel(tab, n);
        public List<RibbonPanel> GetRibbonPanels() => m_uiapplication.ribbon.Panels(Ribbon.AddIns);
        public List<RibbonPanel> GetRibbonPanels(string tab) => m_uiapplication.ribbon.Panels(tab);
        internal Ribbon Ribbon => m_uiapplication.ribbon;
    }

    /// <summary>The ribbon's tabs and their panels, as the add-ins built them.</summary>
    internal class Ribbon
    {
        internal const string AddIns = "Add-Ins";
        internal readonly Dictionary<string, List<RibbonPanel>> tabs = new Dictionary<string, List<RibbonPanel>> { [AddIns] = new List<RibbonPanel>() };
        internal void CreateTab(string n)
        {
            if (string.IsNullOrEmpty(n)) throw new Autodesk.Revit.Exceptions.ArgumentException("tabName", "The tab name is empty.");
            if (tabs.ContainsKey(n)) throw new Autodesk.Revit.Exceptions.ArgumentException("tabName", "The tab " + n + " exists.");
            if (tabs.Count > 20) throw new Autodesk.Revit.Exceptions.InvalidOperationException("No more tabs can be created.");
            tabs[n] = new List<RibbonPanel>();
        }
        internal List<RibbonPanel> Panels(string tab) => tabs.TryGetValue(tab ?? "", out var p) ? p.ToList() : throw new Autodesk.Revit.Exceptions.ArgumentException("tabName", "No tab " + tab + ".");
        internal RibbonPanel CreatePanel(string tab, string n)
        {
            var l = tabs.TryGetValue(tab ?? "", out var p) ? p : throw new Autodesk.Revit.Exceptions.ArgumentException("tabName", "No tab " + tab + ".");
            if (string.IsNullOrEmpty(n) || l.Any(x => x.Name == n)) throw new Autodesk.Revit.Exceptions.ArgumentException("panelName", "The panel name is empty or in use.");
            var r = new RibbonPanel(n); l.Add(r); return r;
        }
    }

    public class RibbonPanel
    {
        internal readonly List<RibbonItem> items = new List<RibbonItem>();
        internal RibbonPanel(string n) { Name = n; Title = n; }
        public string Name { get; }
        public string Title { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public RibbonItem AddItem(RibbonItemData d)
        {
            if (items.Any(i => i.Name == d.Name)) throw new Autodesk.Revit.Exceptions.ArgumentException("itemData", "An item named " + d.Name + " exists on the panel.");
            RibbonItem i = d is PushButtonData pb ? new PushButton(pb) : new RibbonItem(d);
            items.Add(i); return i;
        }
        public IList<RibbonItem> GetItems() => items.ToList();
        /// <summary>
        /// Does nothing in this stub, so no separator is kept on the panel, unlike Revit, which
        /// adds a separator to it.
        /// </summary>
        public void AddSeparator() { }
    }

    public abstract class RibbonItemData
    {
        protected RibbonItemData(string name) { Name = name; }
        public string Name { get; }
        public string Text { get; set; }
        public string ToolTip { get; set; }
        public string LongDescription { get; set; }
        object tip;
        public System.Windows.Media.ImageSource ToolTipImage { get => (System.Windows.Media.ImageSource)tip; set => tip = value; }
    }
    public abstract class ButtonData : RibbonItemData
    {
        protected ButtonData(string name, string text) : base(name) { Text = text; }
        internal object large, small; // held untyped, so the class loads where WPF is missing
        public System.Windows.Media.ImageSource LargeImage { get => (System.Windows.Media.ImageSource)large; set => large = value; }
        public System.Windows.Media.ImageSource Image { get => (System.Windows.Media.ImageSource)small; set => small = value; }
    }
    public class PushButtonData : ButtonData
    {
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text) { AssemblyName = assemblyName; ClassName = className; }
        public string AssemblyName { get; set; }
        public string ClassName { get; set; }
        public string AvailabilityClassName { get; set; }
    }

    public class RibbonItem
    {
        internal RibbonItem(RibbonItemData d) { Name = d.Name; ItemText = d.Text; ToolTip = d.ToolTip; LongDescription = d.LongDescription; }
        public string Name { get; }
        public string ItemText { get; set; }
        public string ToolTip { get; set; }
        public string LongDescription { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
    }
    public class RibbonButton : RibbonItem
    {
        internal object large, small;
        internal RibbonButton(ButtonData d) : base(d) { large = d.large; small = d.small; }
        public System.Windows.Media.ImageSource LargeImage { get => (System.Windows.Media.ImageSource)large; set => large = value; }
        public System.Windows.Media.ImageSource Image { get => (System.Windows.Media.ImageSource)small; set => small = value; }
    }
    /// <summary>Runs the command class ClassName of AssemblyName when pressed (by the host).</summary>
    public class PushButton : RibbonButton
    {
        internal PushButton(PushButtonData d) : base(d) { AssemblyName = d.AssemblyName; ClassName = d.ClassName; AvailabilityClassName = d.AvailabilityClassName; }
        public string AssemblyName { get; }
        public string ClassName { get; }
        public string AvailabilityClassName { get; set; }
    }

    public class UIDocument
    {
        internal UIDocument(Document d, UIApplication a) { Document = d; Application = a; Selection = new Selection.Selection(d); }
        public UIDocument(Document d) : this(d, null) { }
        public Document Document { get; }
        public UIApplication Application { get; }
        public Selection.Selection Selection { get; }
        public View ActiveView
        {
            get => Document.ActiveView;
            set { if (value == null || value.Document != Document || value.IsTemplate) throw new Autodesk.Revit.Exceptions.ArgumentException("view", "The view can't be made active."); Document.ActiveView = value; if (!views.Any(u => u.ViewId == value.Id)) views.Add(new UIView(this, value)); }
        }
        public View ActiveGraphicalView => ActiveView is ViewSchedule ? Document.elems.Values.OfType<View>().FirstOrDefault(v => !v.IsTemplate && !(v is ViewSchedule)) : ActiveView;
        readonly List<UIView> views = new List<UIView>();
        public IList<UIView> GetOpenUIViews()
        {
            var a = Document.ActiveView;
            if (a != null && !views.Any(u => u.ViewId == a.Id)) views.Add(new UIView(this, a));
            views.RemoveAll(u => Document.GetElement(u.ViewId) == null);
            return views.ToList();
        }
        /// <summary>Elements last brought into view, and the view that shows them.</summary>
        public ICollection<ElementId> ShownElementIds { get; private set; } = new List<ElementId>();
        public void ShowElements(ElementId id) => ShowElements(new List<ElementId> { id });
        public void ShowElements(Element e) => ShowElements(e.Id);
        public void ShowElements(ICollection<ElementId> ids)
        {
            var els = ids.Select(Document.GetElement).ToList();
            if (els.Count == 0 || els.Any(e => e == null)) throw new Autodesk.Revit.Exceptions.ArgumentException("elementIds", "No elements to show.");
            var v = ActiveView;
            if (v == null || !els.All(v.Shows))
                v = Document.elems.Values.OfType<View>().FirstOrDefault(x => !x.IsTemplate && els.All(x.Shows)) ?? v;
            if (v != null) ActiveView = v;
            ShownElementIds = ids.ToList();
            GetOpenUIViews().First(u => u.ViewId == v.Id).ZoomTo(els);
        }
        /// <summary>
        /// Empty here: nothing is redrawn, unlike Revit, which refreshes the active view's display.
        /// </summary>
        public void RefreshActiveView() { }
        /// <summary>
        /// Switches the view at once in this stub, while Revit only queues the request and changes
        /// the view after the API call returns.
        /// </summary>
        public void RequestViewChange(View v) => ActiveView = v;
        public bool SaveAndClose() { Document.Save(); return Document.Close(false); }
    }

    public class UIView
    {
        readonly UIDocument ui; XYZ min = XYZ.Zero, max = new XYZ(100, 100, 0);
        internal UIView(UIDocument u, View v) { ui = u; ViewId = v.Id; ZoomToFit(); }
        public ElementId ViewId { get; }
        public IList<XYZ> GetZoomCorners() => new List<XYZ> { min, max };
        public void ZoomAndCenterRectangle(XYZ a, XYZ b) { min = new XYZ(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z)); max = new XYZ(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z)); }
        /// <summary>Zooms to the boxes of the elements the view shows.</summary>
        public void ZoomToFit() { var v = ui.Document.GetElement(ViewId) as View; if (v != null) ZoomTo(ui.Document.elems.Values.Where(v.Shows)); }
        internal void ZoomTo(IEnumerable<Element> els)
        {
            var b = els.Select(e => e.get_BoundingBox(null)).Where(x => x != null).ToList();
            if (b.Count > 0) ZoomAndCenterRectangle(new XYZ(b.Min(x => x.Min.X), b.Min(x => x.Min.Y), b.Min(x => x.Min.Z)), new XYZ(b.Max(x => x.Max.X), b.Max(x => x.Max.Y), b.Max(x => x.Max.Z)));
        }
        public void Zoom(double f) { var c = (min + max) / 2; min = c + (min - c) / f; max = c + (max - c) / f; }
        /// <summary>
        /// Empty here: the view stays among GetOpenUIViews, unlike Revit, which closes the view's
        /// window.
        /// </summary>
        public void Close() { }
    }

    /// <summary>A view of a document for a WPF host: holds the view's own zoom; it draws nothing (plain stand-in).</summary>
    public class PreviewControl : System.Windows.UIElement, IDisposable
    {
        public PreviewControl(Document d, ElementId viewId)
        {
            var v = d.GetElement(viewId) as View ?? throw new Autodesk.Revit.Exceptions.ArgumentException("viewId", "No such view.");
            UIView = new UIView(new UIDocument(d), v);
        }
        public UIView UIView { get; }
        public void Dispose() { }
    }

    /// <summary>Picks a colour with the system colour dialog.</summary>
    public class ColorSelectionDialog : IDisposable
    {
        public Color OriginalColor { get; set; } = new Color(0, 0, 0);
        public Color SelectedColor { get; set; } = Color.InvalidColorValue;
        public ItemSelectionDialogResult Show()
        {
            using (var d = new System.Windows.Forms.ColorDialog { FullOpen = true })
            {
                if (OriginalColor.IsValid) d.Color = System.Drawing.Color.FromArgb(OriginalColor.Red, OriginalColor.Green, OriginalColor.Blue);
                if (d.ShowDialog() != System.Windows.Forms.DialogResult.OK) return ItemSelectionDialogResult.Canceled;
                SelectedColor = new Color(d.Color.R, d.Color.G, d.Color.B);
                return ItemSelectionDialogResult.Confirmed;
            }
        }
        public void Dispose() { }
    }

}

namespace Autodesk.Revit.UI.Selection
{
    public class Selection
    {
        readonly Document doc; List<ElementId> ids = new List<ElementId>();
        internal Selection(Document d) { doc = d; }
        public ICollection<ElementId> GetElementIds() { ids.RemoveAll(i => doc.GetElement(i) == null); return ids.ToList(); }
        public void SetElementIds(ICollection<ElementId> e)
        {
            if (e.Any(i => doc.GetElement(i) == null)) throw new Autodesk.Revit.Exceptions.ArgumentException("elementIds", "An id is not in the document.");
            ids = e.Distinct().ToList();
        }
    }
}

namespace Autodesk.Revit.DB
{
    public class ElementSet : IEnumerable
    {
        readonly List<Element> items = new List<Element>();
        public bool Insert(Element e) { if (items.Contains(e)) return false; items.Add(e); return true; }
        public bool Contains(Element e) => items.Contains(e);
        public bool Erase(Element e) => items.Remove(e);
        public void Clear() => items.Clear();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
