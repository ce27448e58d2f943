/*
 * Builds table rows describing the layers of walls, floors, roofs, ceilings and structural
 * elements that generic model "checker" family instances pass through. Create sets up the category
 * filter. InternGetData reads each checker's line, collects filtered elements that intersect the
 * checker, turns compound-structure hosts into one row per layer placed along that line, then
 * numbers each checker's rows by distance. The rows are cached in _list, which GetObjectByKey
 * searches, so lookups return null until data has been fetched. LookupAvailableAttributes
 * assembles the columns: inherited attributes redirected to child rows, checker parameters,
 * component properties and material parameters.
 */
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using DB = Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data
{
    public class ElementComponentCatalog : ElementCollection
    {
        /// <summary>
        /// Holds the rows from the last InternGetData call; it stays null until that runs, and
        /// GetObjectByKey reads it.
        /// </summary>
        private List<ElementComponentObject> _list = null;

        public ElementComponentCatalog()
            : base()
        {
        }

        public static ElementComponentCatalog Create()
        {
            // Rows are computed from the model, so the collection is set up to refuse adding or
            // removing rows.
            var ec = new ElementComponentCatalog() { AllowNew = false, AllowRemove = false };
            var bics = new List<DB.BuiltInCategory>
            {
                DB.BuiltInCategory.OST_Walls,
                DB.BuiltInCategory.OST_Floors,
                DB.BuiltInCategory.OST_Roofs,
                DB.BuiltInCategory.OST_StructuralColumns,
                DB.BuiltInCategory.OST_StructuralFoundation,
                DB.BuiltInCategory.OST_StructuralFraming,
                DB.BuiltInCategory.OST_Ceilings
            };
            ec.FilterData = new ElementFilterData(bics, false);
            ec.Name = My.Resources.Resources.Text_ElementComponentCatalog;
            // Limits the category filter to model elements, on top of the seven categories listed
            // above.
            ec.FilterData.OnlyModelElement = true;
            return ec;
        }

        public override ObjectAttribute GetKeyAttribute()
        {
            // Rows are identified by their Key property, which GetObjectByKey compares against.
            return new RevitClassProperty(typeof(ElementComponentObject), "Key");
        }

        protected override IEnumerable<SmartObject> InternGetData()
        {
            var lst = new List<ElementComponentObject>();
            var doc = MyRegistry.ActiveUIDocument.Document;
            var options = new SolidCurveIntersectionOptions() { ResultType = DB.SolidCurveIntersectionMode.CurveSegmentsInside };
            List<ElementId> ids = FilterData.GetElements(MyRegistry.ActiveUIDocument).Select(it => it.Id).ToList();
            // Checkers are generic model family instances whose family name contains the filter
            // text from the global settings.
            List<Element> checkers = doc.GetElements(DB.BuiltInCategory.OST_GenericModel, true, false)
                .Where(it => it is FamilyInstance &&
                             it.get_Parameter(BuiltInParameter.FAMILY_NAME_PROPERTY).AsValueString().Contains(My.MySettingsProperty.Settings.GlobalSettings.ElementImageOptions.ElementLayerCatalogCheckerFamilyFilterText))
                .ToList();

            foreach (var checker in checkers)
            {
                var objLine = GetCheckLine(checker as FamilyInstance, false);
                // Skips checkers whose instance geometry has no line. When the filter matched no
                // elements, every checker is skipped.
                if (objLine == null || ids.Count == 0) continue;
                var tmpList = new List<ElementComponentObject>();
                using (FilteredElementCollector intersects = new FilteredElementCollector(doc, ids))
                {
                    // Keeps only filtered elements whose geometry intersects this checker, so each
                    // checker yields rows only for what it touches.
                    foreach (var elem in intersects.WherePasses(new ElementIntersectsElementFilter(checker)).ToElements())
                    {
                        Element typ = doc.GetElement(elem.GetTypeId());
                        if (typ == null) continue;
                        var lst2 = new List<ElementComponentObject>();
                        // Only hosts whose type has a compound structure get per-layer rows;
                        // anything else falls to the single-row branch below.
                        if (elem is HostObject && typ is HostObjAttributes && ((HostObjAttributes)typ).GetCompoundStructure() != null)
                        {
                            IList<DB.Reference> StructureFaces = null;
                            var NeedReverse = false;
                            double totalHostThickness = 0;
                            if (elem is Wall)
                            {
                                Wall w = (Wall)elem;
                                // Layers are walked starting from the exterior face. The walk is
                                // reversed when the line runs against the wall's inward direction,
                                // which is its orientation negated.
                                StructureFaces = HostObjectUtils.GetSideFaces(w, DB.ShellLayerType.Exterior);
                                NeedReverse = w.Orientation.Negate().DotProduct(objLine.Direction) < 0;
                                totalHostThickness = w.Width;
                            }
                            else if (elem is CeilingAndFloor || elem is DB.RoofBase)
                            {
                                StructureFaces = HostObjectUtils.GetTopFaces((HostObject)elem);
                                // For floors, ceilings and roofs the walk starts at the top face
                                // and goes downward. It is reversed when the line points upward,
                                // because moving down then lowers the line parameter.
                                NeedReverse = XYZ.BasisZ.Negate().DotProduct(objLine.Direction) < 0;
                                Parameter param = elem.get_Parameter(BuiltInParameter.STRUCTURAL_THICKNESS);
                                if (param != null)
                                {
                                    totalHostThickness = param.AsDouble();
                                }
                            }
                            if (StructureFaces != null)
                            {
                                IntersectionResultArray result = null;
                                // Each Intersect call overwrites result, but FirstOrDefault stops
                                // at the first overlapping face, so result is left holding that
                                // face's intersection.
                                var face = StructureFaces
                                    .Select(it => (Face)elem.GetGeometryObjectFromReference(it))
                                    .Where(it2 => it2 != null && it2.Intersect((Curve)objLine, out result) == SetComparisonResult.Overlap)
                                    .FirstOrDefault();
                                if (face != null)
                                {
                                    // The first intersection point is projected back onto the
                                    // check line, and its parameter becomes the starting distance
                                    // for the layer walk.
                                    double offset = ((Curve)objLine).Project(result[0].XYZPoint).Parameter;
                                    int rev = NeedReverse ? -1 : 1;
                                    var layers = ((HostObjAttributes)typ).GetCompoundStructure().GetLayers();
                                    if (layers == null) continue;
                                    foreach (CompoundStructureLayer layer in layers)
                                    {
                                        // Each row sits at its layer's centre. For example, with
                                        // offset 10, layer widths 0.5 then 1 and rev 1, the
                                        // centres are 10.25 and 11.0. With rev -1 they are 9.75
                                        // and 9.0.
                                        lst2.Add(new ElementComponentObject(checker, elem, layer.LayerId, offset + (rev * layer.Width / 2), (Material)doc.GetElement(layer.MaterialId), layer.Width, totalHostThickness, layer.Function));
                                        offset += (rev * layer.Width);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Elements without layers get one row with layer id 0, no material and
                            // zero widths. Its distance is the bounding-box centre projected onto
                            // the line.
                            var box = elem.get_BoundingBox(null);
                            lst2.Add(new ElementComponentObject(checker, elem, 0, objLine.Project((box.Min + box.Max) / 2).Parameter, null, 0, 0, DB.MaterialFunctionAssignment.None));
                        }
                        if (lst2.Count > 0)
                        {
                            // The total is summed over this element's rows only, so each element's
                            // rows carry their own total thickness.
                            var total = lst2.Sum(it => it.GetOriginalThickness());
                            lst2.ForEach(it => it.SetTotalThickness(total));
                            tmpList.AddRange(lst2);
                        }
                    }
                }
                if (tmpList.Count > 0)
                {
                    int index = 1;
                    // Indexes start at 1 for each checker and follow ascending distance along its
                    // line. checked makes an overflow throw instead of wrapping.
                    foreach (var item in tmpList.OrderBy(it => it.Distance))
                    {
                        item.SetIndex(index);
                        index = checked(index + 1);
                    }
                    lst.AddRange(tmpList);
                }
            }
            _list = lst;
            return lst;
        }

        public override SmartObject GetObjectByKey(string key)
        {
            // Returns null for a null or empty key, and also when no data has been fetched yet.
            if (string.IsNullOrEmpty(key)) return null;
            return _list?.FirstOrDefault(it => it.Key == key);
        }

        protected override List<ObjectAttribute> LookupAvailableAttributes()
        {
            // Keeps only builtin and intrinsic attributes and re-tags them so their values are
            // read through each row's child.
            var lst = base.LookupAvailableAttributes().Where(it => it.Source == AttributeSource.Builtin || it.Source == AttributeSource.Intrinsic).ToList();
            lst.ForEach(it =>
            {
                if (it.Source == AttributeSource.Builtin) it.Source = AttributeSource.Builtin_ChildGet;
                if (it.Source == AttributeSource.Intrinsic) it.Source = AttributeSource.Intrinsic_ChildGroup;
            });
            // Generic model attributes are parented to the Checker property, so their values come
            // from the checker instance.
            var rcp = new RevitClassProperty(typeof(ElementComponentObject), "Checker");
            ElementCollection.GetAvailableAttributes2(MyRegistry.ActiveUIDocument.Document, DB.BuiltInCategory.OST_GenericModel, false, false).ForEach(it =>
            {
                var rcp1 = (ObjectAttribute)it.Clone();
                rcp1.Parent = rcp;
                lst.Add(rcp1);
            });
            // Material parameters get the Material source. Area and volume are added as special
            // parameters.
            var exList = ElementCollection.GetAvailableAttributes2(MyRegistry.ActiveUIDocument.Document, DB.BuiltInCategory.OST_Materials, false, false);
            exList.ForEach(it => it.Source = AttributeSource.Material);
            exList.Add(SpecialParameter.Create(SpecialParameterType.Material_Area, AttributeSource.Material));
            exList.Add(SpecialParameter.Create(SpecialParameterType.Material_Volume, AttributeSource.Material));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "Thickness", My.Resources.Resources.PropertyName_Thickness));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "HostThickness", My.Resources.Resources.PropertyName_HostThickness));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "TotalThickness", My.Resources.Resources.PropertyName_TotalThickness));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "Distance", My.Resources.Resources.PropertyName_Distance));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "Function", My.Resources.Resources.PropertyName_Function));
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "Index", My.Resources.Resources.PropertyName_Index));
            // LocalIndex is listed with the same display name as Index.
            lst.Add(new RevitClassProperty(typeof(ElementComponentObject), "LocalIndex", My.Resources.Resources.PropertyName_Index));
            lst.AddRange(exList);
            return lst;
        }

        internal static Line GetCheckLine(FamilyInstance fi, bool isSymbol)
        {
            // Takes the first GeometryInstance from the default geometry, then the first Line in
            // it; the result is null if either is missing. isSymbol picks symbol coordinates,
            // while false, as InternGetData passes, gives model coordinates that can be compared
            // with host faces.
            var instance = fi?.get_Geometry(new Options()).FirstOrDefault(it => it is GeometryInstance) as GeometryInstance;
            GeometryElement geometry = isSymbol ? instance?.GetSymbolGeometry() : instance?.GetInstanceGeometry();
            return geometry?.FirstOrDefault(it => it is Line) as Line;
        }
    }
}
