// Stand-in for the Revit API's element classes (Autodesk.Revit.DB and .Architecture/.Structure/.Mechanical): types, families, walls, levels, grids, views, sheets, viewports, rooms, materials and graphic overrides.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    /// <summary>Maps the class names of the model file to the element classes.</summary>
    internal static class ElementClasses
    {
        static readonly string[] spaces = { "Autodesk.Revit.DB.", "Autodesk.Revit.DB.Architecture.", "Autodesk.Revit.DB.Mechanical.", "Autodesk.Revit.DB.ExtensibleStorage.", "Autodesk.Revit.DB.Structure." };
        public static Element New(string cls)
        {
            var t = cls == null ? null : spaces.Select(n => typeof(Element).Assembly.GetType(n + cls)).FirstOrDefault(x => x != null);
            if (t == null || !typeof(Element).IsAssignableFrom(t) || t.IsAbstract) throw new System.IO.InvalidDataException("Unknown element class in the model file: " + cls);
            return (Element)Activator.CreateInstance(t, true);
        }
    }

    public abstract class Location { internal Element owner; }
    public class LocationCurve : Location
    {
        Curve curve;
        internal LocationCurve(Element e, Curve c) { owner = e; curve = c; }
        public Curve Curve { get => curve; set { owner.doc?.CheckModifiable(); curve = value; } }
    }
    public class LocationPoint : Location
    {
        XYZ point;
        internal LocationPoint(Element e, XYZ p) { owner = e; point = p; }
        public XYZ Point { get => point; set { owner.doc?.CheckModifiable(); point = value; } }
        /// <summary>
        /// Rotation is fixed at 0 in this stub, unlike Revit, which returns the angle the element
        /// is rotated by about its point.
        /// </summary>
        public double Rotation => 0;
    }

    public class ElementType : Element
    {
        internal override BuiltInParameter NameParam => BuiltInParameter.ALL_MODEL_TYPE_NAME;
        internal override bool NameTaken(string n) => NameTakenBy<ElementType>(n, x => x.bic == bic && x.FamilyName == FamilyName);
        public virtual string FamilyName => Stored(BuiltInParameter.ALL_MODEL_FAMILY_NAME)?.AsString() ?? "";
        public bool CanBeDeleted => true;
        public bool CanBeRenamed => true;
        internal override Parameter Derived(BuiltInParameter p) =>
            p == BuiltInParameter.ALL_MODEL_FAMILY_NAME && FamilyName != "" ? Computed(p, FamilyName) : base.Derived(p);
        public virtual ElementType Duplicate(string name)
        {
            var x = new XElement("element"); Write(x);
            var c = (ElementType)ElementClasses.New(GetType().Name); c.doc = doc; c.Read(x);
            doc.Add(c, bic); c.Name = name; return c;
        }
        /// <summary>
        /// The preview is a blank transparent bitmap of the requested size, at least 1 by 1 pixel,
        /// unlike Revit, which returns a rendered preview of the type.
        /// </summary>
        public System.Drawing.Bitmap GetPreviewImage(System.Drawing.Size s) => new System.Drawing.Bitmap(Math.Max(1, s.Width), Math.Max(1, s.Height), System.Drawing.Imaging.PixelFormat.Format32bppArgb);
    }

    public class Family : Element
    {
        internal BuiltInCategory familyCategory = BuiltInCategory.INVALID;
        public Category FamilyCategory => doc.Settings.Categories.get_Item(familyCategory);
        internal override void Write(XElement x) { base.Write(x); x.SetAttributeValue("familyCategory", familyCategory); }
        internal override void Read(XElement x) { base.Read(x); familyCategory = Xml.Enum(x, "familyCategory", BuiltInCategory.INVALID); }
        public ISet<ElementId> GetFamilySymbolIds() => new HashSet<ElementId>(doc.elems.Values.OfType<FamilySymbol>().Where(s => s.familyId == id).Select(s => s.Id));
        public bool IsEditable => true;
        /// <summary>
        /// This stub always gives false here, unlike Revit, which gives true for an in-place
        /// family.
        /// </summary>
        public bool IsInPlace => false;
        public double GetEmHeight() => 0;
    }

    public class FamilySymbol : ElementType
    {
        internal int familyId = -1;
        public Family Family => doc.GetElement(new ElementId(familyId)) as Family;
        public override string FamilyName => Family?.Name ?? base.FamilyName;
        public bool IsActive { get; private set; } = true;
        /// <summary>
        /// Every symbol starts active here, and activating only sets the flag without checking for
        /// an open transaction, unlike Revit, where a symbol can be inactive and activating it
        /// needs a modifiable document.
        /// </summary>
        public void Activate() { IsActive = true; }
        internal override IEnumerable<int> ExtraReferences() { yield return familyId; }
        internal override void Write(XElement x) { base.Write(x); if (familyId >= 0) x.SetAttributeValue("family", familyId); }
        internal override void Read(XElement x) { base.Read(x); familyId = Xml.Int(x, "family"); }
    }
    public class AnnotationSymbolType : FamilySymbol { }

    public class FamilyInstance : Element
    {
        internal bool facingFlipped, handFlipped;
        public FamilySymbol Symbol => doc.GetElement(GetTypeId()) as FamilySymbol;
        public bool FacingFlipped => facingFlipped;
        public bool HandFlipped => handFlipped;
        public bool flipFacing() { doc.CheckModifiable(); facingFlipped = !facingFlipped; return true; }
        public bool flipHand() { doc.CheckModifiable(); handFlipped = !handFlipped; return true; }
        /// <summary>The room at the instance's point (Room), or half a foot before/behind it across its host (FromRoom/ToRoom; swapped when the facing is flipped), in the given phase.</summary>
        public Architecture.Room Room(Phase phase = null) => RoomAt(0, phase);
        public Architecture.Room FromRoom(Phase phase = null) => RoomAt(facingFlipped ? 0.5 : -0.5, phase);
        public Architecture.Room ToRoom(Phase phase = null) => RoomAt(facingFlipped ? -0.5 : 0.5, phase);
        Architecture.Room RoomAt(double side, Phase phase)
        {
            if (!(Location is LocationPoint lp)) return null;
            var n = (Host?.location as LocationCurve)?.Curve is Line l ? new XYZ(-l.Direction.Y, l.Direction.X, 0) : XYZ.BasisY;
            var p = lp.Point + n * side;
            return doc.elems.Values.OfType<Architecture.Room>().FirstOrDefault(r => r.IsPointInRoom(p) && (phase == null || r.get_Parameter(BuiltInParameter.ROOM_PHASE)?.AsElementId().IntegerValue == phase.id));
        }
        internal override void Write(XElement x) { base.Write(x); if (facingFlipped) x.SetAttributeValue("facingFlipped", "1"); if (handFlipped) x.SetAttributeValue("handFlipped", "1"); }
        internal override void Read(XElement x) { base.Read(x); facingFlipped = Xml.Bool(x, "facingFlipped"); handFlipped = Xml.Bool(x, "handFlipped"); }
        public static FamilyInstance Create(Document d, FamilySymbol s, XYZ at, Level l)
        {
            var f = d.Add(new FamilyInstance(), s.bic); f.typeId = s.id; f.levelId = l?.id ?? -1; f.location = new LocationPoint(f, at); return f;
        }
    }

    public class HostObject : Element { }
    public class HostObjAttributes : ElementType { }
    public class WallType : HostObjAttributes
    {
        public double Width => get_Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM)?.AsDouble() ?? 0;
    }
    public class FloorType : HostObjAttributes { }
    public class Floor : HostObject { }
    public class RoofBase : HostObject { }
    public class Ceiling : HostObject { }

    public class Wall : HostObject
    {
        public WallType WallType => doc.GetElement(GetTypeId()) as WallType;
        public double Width => WallType?.Width ?? 0;
        /// <summary>
        /// This stub always gives false, unlike Revit, which reports true for a wall that has been
        /// flipped.
        /// </summary>
        public bool Flipped => false;
        /// <summary>
        /// The structural flag is ignored, and the wall gets the first wall type found rather than
        /// the document's default wall type that Revit uses; the unconnected height is fixed at 10
        /// feet.
        /// </summary>
        public static Wall Create(Document d, Curve c, ElementId levelId, bool structural)
        {
            var w = d.Add(new Wall(), BuiltInCategory.OST_Walls);
            w.levelId = levelId.IntegerValue; w.location = new LocationCurve(w, c);
            w.typeId = d.elems.Values.OfType<WallType>().FirstOrDefault()?.id ?? -1;
            w.Param(BuiltInParameter.WALL_USER_HEIGHT_PARAM, StorageType.Double, ParameterType.Length).value = 10.0;
            return w;
        }
        /// <summary>A box around the location line: the type's width across, from the level up to the unconnected height.</summary>
        internal override List<Solid> GeometrySolids()
        {
            var r = base.GeometrySolids();
            if (!(location is LocationCurve lc) || !(lc.Curve is Line l)) return r;
            var z0 = (doc.GetElement(LevelId) as Level)?.Elevation ?? l.GetEndPoint(0).Z;
            var h = get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM)?.AsDouble() ?? 10;
            r.Add(Solid.Extrusion(l.GetEndPoint(0), l.GetEndPoint(1), Width, z0, z0 + h));
            return r;
        }
    }

    public class Level : Element
    {
        internal override BuiltInParameter NameParam => BuiltInParameter.LEVEL_NAME;
        internal override bool NameTaken(string n) => NameTakenBy<Level>(n, x => true);
        public double Elevation
        {
            get => get_Parameter(BuiltInParameter.LEVEL_ELEV)?.AsDouble() ?? 0;
            set => Param(BuiltInParameter.LEVEL_ELEV, StorageType.Double, ParameterType.Length).Set(value);
        }
        public double ProjectElevation => Elevation;
        public static Level Create(Document d, double elevation)
        {
            var n = d.elems.Values.OfType<Level>().Count() + 1;
            while (d.elems.Values.OfType<Level>().Any(x => x.Name == "Level " + n)) n++;
            var l = d.Add(new Level(), BuiltInCategory.OST_Levels, "Level " + n);
            l.Param(BuiltInParameter.LEVEL_ELEV, StorageType.Double, ParameterType.Length).value = elevation;
            l.Param(BuiltInParameter.LEVEL_IS_BUILDING_STORY, StorageType.Integer, ParameterType.YesNo).value = 1;
            l.typeId = d.elems.Values.OfType<LevelType>().FirstOrDefault()?.id ?? -1;
            return l;
        }
    }
    public class LevelType : ElementType { }

    public class Grid : Element
    {
        internal override BuiltInParameter NameParam => BuiltInParameter.DATUM_TEXT;
        internal override bool NameTaken(string n) => NameTakenBy<Grid>(n, x => true);
        public Curve Curve => (location as LocationCurve)?.Curve;
        public static Grid Create(Document d, Line line)
        {
            var n = 1; while (d.elems.Values.OfType<Grid>().Any(x => x.Name == n.ToString())) n++;
            var g = d.Add(new Grid(), BuiltInCategory.OST_Grids, n.ToString()); g.location = new LocationCurve(g, line); return g;
        }
        /// <summary>
        /// This stub always throws, unlike Revit, which creates arc grids.
        /// </summary>
        public static Grid Create(Document d, Arc arc) => throw new Autodesk.Revit.Exceptions.ArgumentException("Arc grids are not held by this stand-in.");
    }

    public class ViewFamilyType : ElementType
    {
        internal ViewFamily family;
        public ViewFamily ViewFamily => family;
        public ElementId DefaultTemplateId { get; set; } = ElementId.InvalidElementId;
        internal override void Write(XElement x) { base.Write(x); x.SetAttributeValue("viewFamily", family); }
        internal override void Read(XElement x) { base.Read(x); family = Xml.Enum(x, "viewFamily", ViewFamily.Invalid); }
    }

    public class View : Element
    {
        internal ViewType viewType = ViewType.FloorPlan;
        internal bool template;
        internal readonly Dictionary<int, OverrideGraphicSettings> overrides = new Dictionary<int, OverrideGraphicSettings>();
        internal readonly HashSet<int> hidden = new HashSet<int>();
        internal override BuiltInParameter NameParam => BuiltInParameter.VIEW_NAME;
        internal override bool NameTaken(string n) => NameTakenBy<View>(n, x => !(x is ViewSheet) && x.viewType == viewType && x.template == template);
        public void HideElements(ICollection<ElementId> ids) { doc.CheckModifiable(); foreach (var i in ids) hidden.Add(i.IntegerValue); }
        public void UnhideElements(ICollection<ElementId> ids) { doc.CheckModifiable(); foreach (var i in ids) hidden.Remove(i.IntegerValue); }
        public bool AreGraphicsOverridesAllowed() => !(this is ViewSchedule) && !(this is ViewSheet) && !template;
        public ViewType ViewType => viewType;
        public ElementId ViewTypeId => GetTypeId();
        public bool IsTemplate => template;
        /// <summary>
        /// The title is just the view's name here, unlike Revit, whose title also names the kind of
        /// view, such as "Floor Plan: Level 1".
        /// </summary>
        public string Title => Name;
        public int Scale { get; set; } = 100;
        public bool CanBePrinted => !template;
        public ElementId ViewTemplateId
        {
            get => get_Parameter(BuiltInParameter.VIEW_TEMPLATE)?.AsElementId() ?? ElementId.InvalidElementId;
            set => Param(BuiltInParameter.VIEW_TEMPLATE, StorageType.ElementId, ParameterType.Invalid).Set(value);
        }
        public Level GenLevel => doc.GetElement(LevelId) as Level;
        public OverrideGraphicSettings GetElementOverrides(ElementId id) => overrides.TryGetValue(id.IntegerValue, out var o) ? new OverrideGraphicSettings(o) : new OverrideGraphicSettings();
        public void SetElementOverrides(ElementId id, OverrideGraphicSettings o)
        {
            doc.CheckModifiable();
            if (o.IsEmpty) overrides.Remove(id.IntegerValue); else overrides[id.IntegerValue] = new OverrideGraphicSettings(o);
        }
        /// <summary>A view shows the elements it owns and, for a plan, the model elements on its level.</summary>
        internal virtual bool Shows(Element e) =>
            e.ownerViewId == id || (e.ownerViewId < 0 && levelId >= 0 && e.levelId == levelId && !(e is ElementType) && !(e is View));
        internal override Parameter Derived(BuiltInParameter p)
        {
            if (p == BuiltInParameter.VIEW_SHEET_NUMBER)
            {
                var vp = doc.elems.Values.OfType<Viewport>().FirstOrDefault(v => v.viewId == id);
                return Computed(p, (doc.GetElement(vp?.SheetId) as ViewSheet)?.SheetNumber ?? "");
            }
            if (p == BuiltInParameter.VIEW_FAMILY) return Computed(p, viewType.ToString());
            // every view but a sheet has a phase and a phase filter: the last phase and no filter unless set
            if (p == BuiltInParameter.VIEW_PHASE && !(this is ViewSheet))
            { var x = Param(p, StorageType.ElementId, ParameterType.Invalid); x.value = doc.Phases.Cast<Phase>().LastOrDefault()?.id ?? -1; return x; }
            if (p == BuiltInParameter.VIEW_PHASE_FILTER && !(this is ViewSheet))
            { var x = Param(p, StorageType.ElementId, ParameterType.Invalid); x.value = -1; return x; }
            return base.Derived(p);
        }
        internal override void Write(XElement x)
        {
            base.Write(x);
            x.SetAttributeValue("viewType", viewType);
            if (template) x.SetAttributeValue("template", "1");
            if (hidden.Count > 0) x.SetAttributeValue("hidden", string.Join(" ", hidden));
            foreach (var o in overrides) x.Add(o.Value.ToXml(o.Key));
        }
        internal override void Read(XElement x)
        {
            base.Read(x);
            viewType = Xml.Enum(x, "viewType", viewType); template = Xml.Bool(x, "template");
            hidden.Clear(); foreach (var h in ((string)x.Attribute("hidden") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)) hidden.Add(int.Parse(h));
            overrides.Clear();
            foreach (var o in x.Elements("override")) overrides[Xml.Int(o, "element")] = OverrideGraphicSettings.FromXml(o);
        }
    }

    public class ViewPlan : View
    {
        public static ViewPlan Create(Document d, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var t = d.GetElement(viewFamilyTypeId) as ViewFamilyType ?? throw new Autodesk.Revit.Exceptions.ArgumentException("viewFamilyTypeId is no view family type.");
            var l = d.GetElement(levelId) as Level ?? throw new Autodesk.Revit.Exceptions.ArgumentException("levelId is no level.");
            var name = l.Name; var n = 1;
            while (d.elems.Values.OfType<View>().Any(v => v.Name == name)) name = l.Name + " (" + ++n + ")";
            var vp = d.Add(new ViewPlan(), BuiltInCategory.OST_Views, name);
            vp.typeId = t.id; vp.levelId = l.id;
            vp.viewType = t.ViewFamily == ViewFamily.CeilingPlan ? ViewType.CeilingPlan : t.ViewFamily == ViewFamily.AreaPlan ? ViewType.AreaPlan
                : t.ViewFamily == ViewFamily.StructuralPlan ? ViewType.EngineeringPlan : ViewType.FloorPlan;
            return vp;
        }
    }
    public class View3D : View { }
    public class ViewSection : View { }
    public class ViewDrafting : View { }

    public class ViewSheet : View
    {
        internal override BuiltInParameter NameParam => BuiltInParameter.SHEET_NAME;
        internal override bool NameTaken(string n) => false;
        public string SheetNumber
        {
            get => get_Parameter(BuiltInParameter.SHEET_NUMBER)?.AsString() ?? "";
            set => Param(BuiltInParameter.SHEET_NUMBER, StorageType.String, ParameterType.Text).Set(value);
        }
        /// <summary>
        /// Always false in this stub, unlike Revit, which has placeholder sheets that report true.
        /// </summary>
        public bool IsPlaceholder => false;
        /// <summary>The drawing area: the title block's box if it has one, else an A1 sheet (in feet).</summary>
        public BoundingBoxUV Outline
        {
            get
            {
                var tb = doc.elems.Values.FirstOrDefault(e => e.ownerViewId == id && e.bic == BuiltInCategory.OST_TitleBlocks && e.boxMin != null);
                return tb == null ? new BoundingBoxUV(0, 0, 841 / 304.8, 594 / 304.8) : new BoundingBoxUV(tb.boxMin.X, tb.boxMin.Y, tb.boxMax.X, tb.boxMax.Y);
            }
        }
        public ISet<ElementId> GetAllPlacedViews() => new HashSet<ElementId>(doc.elems.Values.OfType<Viewport>().Where(v => v.ownerViewId == id).Select(v => v.ViewId));
        public IList<ElementId> GetAllViewports() => doc.elems.Values.OfType<Viewport>().Where(v => v.ownerViewId == id).Select(v => v.Id).ToList();
        public bool DeleteViewport(Viewport v) { doc.Delete(v.Id); return true; }
        internal override bool Shows(Element e) => e.ownerViewId == id;
        /// <summary>A new sheet with the next free number and, if a title block type is given, a title block on it.</summary>
        public static ViewSheet Create(Document d, ElementId titleBlockTypeId)
        {
            var n = d.elems.Values.OfType<ViewSheet>().Count() + 1;
            string num() => "A" + n.ToString("000");
            while (d.elems.Values.OfType<ViewSheet>().Any(s => s.SheetNumber == num())) n++;
            var s = d.Add(new ViewSheet { viewType = ViewType.DrawingSheet }, BuiltInCategory.OST_Sheets, "Unnamed");
            s.Param(BuiltInParameter.SHEET_NUMBER, StorageType.String, ParameterType.Text).value = num();
            if (titleBlockTypeId != null && titleBlockTypeId != ElementId.InvalidElementId)
            {
                var tb = d.Add(new FamilyInstance(), BuiltInCategory.OST_TitleBlocks);
                tb.typeId = titleBlockTypeId.IntegerValue; tb.ownerViewId = s.id;
            }
            return s;
        }
        internal override Parameter Derived(BuiltInParameter p) => base.Derived(p);
    }

    public class Viewport : Element
    {
        internal int viewId = -1;
        public ElementId ViewId => new ElementId(viewId);
        public ElementId SheetId => OwnerViewId;
        public XYZ GetBoxCenter() => (location as LocationPoint)?.Point ?? XYZ.Zero;
        public static bool CanAddViewToSheet(Document d, ElementId sheet, ElementId view) =>
            d.GetElement(sheet) is ViewSheet && d.GetElement(view) is View v && !(v is ViewSheet) && !d.elems.Values.OfType<Viewport>().Any(x => x.viewId == view.IntegerValue);
        public static Viewport Create(Document d, ElementId sheet, ElementId view, XYZ at)
        {
            if (!CanAddViewToSheet(d, sheet, view)) throw new Autodesk.Revit.Exceptions.ArgumentException("The view can't be placed on the sheet.");
            var v = d.Add(new Viewport(), BuiltInCategory.OST_Viewports); v.ownerViewId = sheet.IntegerValue; v.viewId = view.IntegerValue; v.location = new LocationPoint(v, at);
            return v;
        }
        internal override IEnumerable<int> ExtraReferences() { yield return viewId; }
        internal override void Write(XElement x) { base.Write(x); x.SetAttributeValue("placedView", viewId); }
        internal override void Read(XElement x) { base.Read(x); viewId = Xml.Int(x, "placedView"); }
    }

    public class Material : Element
    {
        public Color Color
        {
            get { var p = LookupParameter("Color")?.AsInteger() ?? 0; return new Color((byte)(p & 255), (byte)((p >> 8) & 255), (byte)((p >> 16) & 255)); }
            set => (LookupParameter("Color") ?? AddParameter(new InternalDefinition("Color", ParameterType.Integer, StorageType.Integer))).Set(value.Red | value.Green << 8 | value.Blue << 16);
        }
        public string MaterialClass { get => LookupParameter("Class")?.AsString() ?? ""; set => (LookupParameter("Class") ?? AddParameter(new InternalDefinition("Class", ParameterType.Text, StorageType.String))).Set(value); }
        public int Transparency { get; set; }
        public static ElementId Create(Document d, string name)
        {
            if (d.elems.Values.OfType<Material>().Any(m => m.Name == name)) throw new Autodesk.Revit.Exceptions.ArgumentException("The material name is in use.");
            return d.Add(new Material(), BuiltInCategory.OST_Materials, name).Id;
        }
    }

    public class TextNoteType : ElementType { }
    public class DimensionType : ElementType { }
    public class GroupType : ElementType { }
    public class Group : Element { public GroupType GroupType => doc.GetElement(GetTypeId()) as GroupType; public IList<ElementId> GetMemberIds() => doc.elems.Values.Where(e => e.hostId == id).Select(e => e.Id).ToList(); }
    public class ImageType : ElementType { }
    public class IndependentTag : Element { public Element GetTaggedLocalElement() => Host; }
    public class SpatialElementTag : Element { }
    public class FillPattern
    {
        internal FillPattern(string name, bool solid) { Name = name; IsSolidFill = solid; }
        public string Name { get; }
        public bool IsSolidFill { get; }
    }
    public class FillPatternElement : Element
    {
        public FillPattern GetFillPattern() => new FillPattern(Name, LookupParameter("Solid Fill")?.AsInteger() == 1);
    }
    public class LinePatternElement : Element { }
    public class GraphicsStyle : Element { public Category GraphicsStyleCategory => Category; }
    public abstract class FilterElement : Element { }
    public class ParameterFilterElement : FilterElement { }
    public class SelectionFilterElement : FilterElement { }
    public class CurveElement : Element { }
    public class ImportInstance : Element { }
    /// <summary>A linked model: the model file named by its "Link Path" parameter (relative to the host file).</summary>
    public class RevitLinkInstance : Element
    {
        public Document GetLinkDocument()
        {
            var p = LookupParameter("Link Path")?.AsString();
            if (string.IsNullOrEmpty(p)) return null;
            var full = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(doc.PathName) ?? "", p);
            return System.IO.File.Exists(full) ? doc.Application.OpenDocumentFile(full) : null;
        }
    }
    public class SpatialElement : Element
    {
        public double Area => get_Parameter(BuiltInParameter.ROOM_AREA)?.AsDouble() ?? 0;
        public string Number { get => get_Parameter(BuiltInParameter.ROOM_NUMBER)?.AsString(); set => Param(BuiltInParameter.ROOM_NUMBER, StorageType.String, ParameterType.Text).Set(value); }
        public Level Level => doc.GetElement(LevelId) as Level;
    }

    public class Color
    {
        readonly bool valid = true;
        public Color(byte r, byte g, byte b) { Red = r; Green = g; Blue = b; }
        Color() { valid = false; }
        public static Color InvalidColorValue => new Color();
        public byte Red { get; set; }
        public byte Green { get; set; }
        public byte Blue { get; set; }
        public bool IsValid => valid;
        public override bool Equals(object o) => o is Color c && c.valid == valid && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => Red | Green << 8 | Blue << 16;
        internal string Str => valid ? $"{Red} {Green} {Blue}" : null;
        internal static Color Parse(string s) { if (s == null) return InvalidColorValue; var p = s.Split(' ').Select(byte.Parse).ToArray(); return new Color(p[0], p[1], p[2]); }
    }

    /// <summary>Graphic overrides of an element in a view; only what is set is held.</summary>
    public class OverrideGraphicSettings
    {
        internal readonly Dictionary<string, string> v = new Dictionary<string, string>();
        public OverrideGraphicSettings() { }
        public OverrideGraphicSettings(OverrideGraphicSettings o) { foreach (var k in o.v) v[k.Key] = k.Value; }
        internal bool IsEmpty => v.Count == 0;
        OverrideGraphicSettings Put(string k, object x) { v[k] = x is Color c ? c.Str : x?.ToString(); if (v[k] == null) v.Remove(k); return this; }
        Color C(string k) => Color.Parse(v.TryGetValue(k, out var s) ? s : null);
        ElementId I(string k) => new ElementId(v.TryGetValue(k, out var s) ? int.Parse(s) : -1);
        public OverrideGraphicSettings SetProjectionLineColor(Color c) => Put("ProjectionLineColor", c);
        public OverrideGraphicSettings SetCutLineColor(Color c) => Put("CutLineColor", c);
        public OverrideGraphicSettings SetSurfaceForegroundPatternColor(Color c) => Put("SurfaceForegroundPatternColor", c);
        public OverrideGraphicSettings SetSurfaceForegroundPatternId(ElementId id) => Put("SurfaceForegroundPatternId", id.IntegerValue);
        public OverrideGraphicSettings SetCutForegroundPatternColor(Color c) => Put("CutForegroundPatternColor", c);
        public OverrideGraphicSettings SetCutForegroundPatternId(ElementId id) => Put("CutForegroundPatternId", id.IntegerValue);
        public OverrideGraphicSettings SetSurfaceTransparency(int t)
        {
            if (t < 0 || t > 100) throw new Autodesk.Revit.Exceptions.ArgumentOutOfRangeException("transparency", "The transparency must be 0 to 100.");
            return Put("Transparency", t);
        }
        public OverrideGraphicSettings SetHalftone(bool h) => Put("Halftone", h ? 1 : (object)null);
        public Color ProjectionLineColor => C("ProjectionLineColor");
        public Color CutLineColor => C("CutLineColor");
        public Color SurfaceForegroundPatternColor => C("SurfaceForegroundPatternColor");
        public ElementId SurfaceForegroundPatternId => I("SurfaceForegroundPatternId");
        public Color CutForegroundPatternColor => C("CutForegroundPatternColor");
        public ElementId CutForegroundPatternId => I("CutForegroundPatternId");
        public int Transparency => v.TryGetValue("Transparency", out var s) ? int.Parse(s) : 0;
        public bool Halftone => v.ContainsKey("Halftone");
        internal XElement ToXml(int element) => new XElement("override", new XAttribute("element", element), v.Select(k => new XAttribute(k.Key, k.Value)));
        internal static OverrideGraphicSettings FromXml(XElement x) { var o = new OverrideGraphicSettings(); foreach (var a in x.Attributes().Where(a => a.Name != "element")) o.v[a.Name.LocalName] = a.Value; return o; }
    }
    /// <summary>A browser organization of views: a view's folders are its values of the folder parameters (model file: folders="BIP ...").</summary>
    public class BrowserOrganization : Element
    {
        internal List<BuiltInParameter> folders = new List<BuiltInParameter>();
        public static BrowserOrganization GetCurrentBrowserOrganizationForViews(Document d) => d.elems.Values.OfType<BrowserOrganization>().FirstOrDefault() ?? new BrowserOrganization { doc = d };
        public IList<FolderItemInfo> GetFolderItems(ElementId viewId)
        {
            var v = doc.GetElement(viewId);
            return folders.Select(p => new FolderItemInfo(new ElementId(p), v.get_Parameter(p)?.AsValueString() ?? "")).ToList();
        }
        internal override void Write(XElement x) { base.Write(x); x.SetAttributeValue("folders", string.Join(" ", folders)); }
        internal override void Read(XElement x) { base.Read(x); folders = ((string)x.Attribute("folders") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => (BuiltInParameter)Enum.Parse(typeof(BuiltInParameter), s)).ToList(); }
    }
    public class FolderItemInfo
    {
        public FolderItemInfo(ElementId elementId, string name) { ElementId = elementId; Name = name; }
        public ElementId ElementId { get; }
        public string Name { get; }
    }
    /// <summary>Insulation or lining on a duct or pipe (its host).</summary>
    public class InsulationLiningBase : Element { public ElementId HostElementId => new ElementId(hostId); }
}

namespace Autodesk.Revit.DB.Architecture
{
    public class Room : SpatialElement
    {
        internal override BuiltInParameter NameParam => BuiltInParameter.ROOM_NAME;
        public Level UpperLimit => doc.GetElement(get_Parameter(BuiltInParameter.ROOM_UPPER_LEVEL)?.AsElementId()) as Level;
        public double Volume => get_Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED)?.AsDouble() ?? 0;
        /// <summary>The room's body: the box the model file gives it.</summary>
        public GeometryElement ClosedShell => get_Geometry(new Options());
        public bool IsPointInRoom(XYZ p) => boxMin != null && p.X >= boxMin.X && p.X <= boxMax.X && p.Y >= boxMin.Y && p.Y <= boxMax.Y && p.Z >= boxMin.Z && p.Z <= boxMax.Z;
    }
    public class Stairs : Element { }
    public class RoomTag : SpatialElementTag
    {
        public Room Room => Host as Room;
        public Room TaggedLocalRoom => Room;
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public class Space : SpatialElement
    {
        public GeometryElement ClosedShell => get_Geometry(new Options());
    }
}

namespace Autodesk.Revit.DB.Structure
{
    /// <summary>The analytical model of a structural element (its host).</summary>
    public class AnalyticalModel : Element
    {
        public Element GetElement() => Host;
        public Curve GetCurve() => (Host?.Location as LocationCurve)?.Curve;
    }
    public enum StructuralType { NonStructural, Beam, Brace, Column, Footing, UnknownFraming }
    public class Rebar : Element { public ElementId GetHostId() => new ElementId(hostId); }
    public class LoadBase : Element { public ElementId HostElementId => new ElementId(hostId); }
    /// <summary>An analytical element; its host in the model file is the physical element it stands for.</summary>
    public class AnalyticalElement : Element { }
    public class AnalyticalToPhysicalAssociationManager
    {
        readonly Document doc;
        AnalyticalToPhysicalAssociationManager(Document d) { doc = d; }
        public static AnalyticalToPhysicalAssociationManager GetAnalyticalToPhysicalAssociationManager(Document d) => new AnalyticalToPhysicalAssociationManager(d);
        /// <summary>The physical element of an analytical one, or the analytical element of a physical one; InvalidElementId when there is none.</summary>
        public ElementId GetAssociatedElementId(ElementId id)
        {
            var e = doc.GetElement(id);
            if (e is AnalyticalElement) return e.Host?.Id ?? ElementId.InvalidElementId;
            return doc.elems.Values.OfType<AnalyticalElement>().FirstOrDefault(a => a.hostId == id.IntegerValue)?.Id ?? ElementId.InvalidElementId;
        }
    }
}
