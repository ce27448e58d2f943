/*
 * Static helpers that let the add-in work with the active Revit document. They cover a category
 * picker dialog, running actions either queued through the shared external event or directly with
 * a progress bar, and converting values between Revit internal units and the document's display
 * units. They also find elements, match rooms and spaces, match title blocks, guess an element's
 * host from its geometry, open a shared parameter file without changing the application's setting,
 * and export a view to a bitmap. Many helpers read MyRegistry.ActiveUIDocument, so they need an
 * open active document when called. The unit converters all go through GetFormatOptions.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using DevExpress.XtraSpreadsheet;
using log4net;
using Wellalor.RevitUtilities;
using Wellalor.Tables.Data;
using Wellalor.Tables.Dialogs;
using Wellalor.Tables.DevExp.Sheet;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.My;
using Wellalor.Tables.Utils;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;


namespace Wellalor.Tables.RevitAddin.Utils
{
    /// <summary>
    /// Revit API related helper functions
    /// </summary>
    static class RevitHelper 
    {
        #region Utilities

        /// <summary>
        /// Show category dialog and return selected categories
        /// </summary>
        /// <param name="owner"></param>
        /// <param name="IsMultiSelect"></param>
        /// <param name="onlyHasMaterialQuantities"></param>
        /// <returns></returns>
        public static List<BuiltInCategory> SelectCategories(IWin32Window owner,
            bool isMultiSelect = true, bool onlyHasMaterialQuantities = false, List<BuiltInCategory> selectedCategories = null)
        {
            // The result stays empty when the dialog is cancelled, so callers get an empty list
            // rather than null.
            var result = new List<BuiltInCategory>();
            var cats = MyRegistry.ActiveUIDocument.Document.Settings.Categories;

            // The dialog receives every candidate category, limited to those with material
            // quantities when asked, plus the preselected subset built from selectedCategories.
            using (CategoriesDialog dlg = new CategoriesDialog(
                RevitCategory.GetCategories(cats, onlyHasMaterialQuantities),
                isMultiSelect,
                RevitCategory.GetCategories(cats, selectedCategories),
                false))            
            {
                if (dlg.ShowDialog(owner) == DialogResult.OK)
                {
                    // Each selected item's ID is cast back to a Revit Category and mapped to its
                    // BuiltInCategory.
                    result = dlg.SelectedCategories.Select(it => ((Category)it.ID).GetBuiltinCategory()).ToList();
                }
            }

            return result;
        }

        public static void RunActionWithTransaction(Action action, IWin32Window owner, bool withprogress)
        {
            try
            {
                // In modeless mode the action is stored in the shared command object and the
                // external event is raised. Revit runs it later when it handles the event, so this
                // method returns before the action runs. The catch below then only sees errors
                // thrown while queuing.
                if (Wellalor.Tables.RevitAddin.My.MySettingsProperty.Settings.GlobalSettings.ModellessActive)
                {
                    MyRegistry.ModelessCommand.Make(new ModelessCommandData(ModelessCommandType.RunActionWithProgress, action, owner, withprogress));
                    MyRegistry.ExEvent.Raise();
                }
                else
                {
                    // In modal mode the action is handed to the progress-bar runner within this
                    // call.
                    Helper.RunActionWithProgressBar(action, owner, withprogress);
                }
            }
            catch (Exception ex)
            {
                // Failures are shown to the user, not rethrown, so callers continue after an
                // error.
                Helper.ShowErrorDialog(ex);
            }
        }

        public static ObjectAttribute CreateElementNameAttribute()
        {
            return new RevitClassProperty(typeof(Element), "Name", null, false);
        }

        /// <summary>
        /// Returns a Revit Transform representing the Project Location rotation and origin.
        /// </summary>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static Transform GetProjectLocationTransform(Document doc)
        {
            // Reading the project position at the internal origin gives the east/west and
            // north/south offsets, the elevation and the rotation angle of the active project
            // location.
            var pp = doc.ActiveProjectLocation.GetProjectPosition(XYZ.Zero);
            var forTranslation = Transform.CreateTranslation(new XYZ(pp.EastWest, pp.NorthSouth, pp.Elevation));
            var angle = Transform.CreateRotationAtPoint(XYZ.BasisZ, pp.Angle, XYZ.Zero);
            // Translation multiplied by rotation means a point is first rotated about the Z axis
            // through the origin and then shifted by the project offsets.
            return forTranslation.Multiply(angle);
        }

        /// <summary>
        /// Shared logger for the unit-parsing warnings and the image export errors below.
        /// </summary>
        static ILog logger = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

        public static UnitSymbol GetSymbolFromUnitType(ForgeTypeId ut)
        {
            try
            {
                // A unit TypeId such as "autodesk.unit.unit:millimeters-1.0.1" is cut after the
                // colon and before the first dash, then upper-cased, giving "MILLIMETERS". A
                // TypeId without a colon throws here and falls to the catch.
                var unitstr = ut.TypeId.Split(":".ToArray())[1].Split("-".ToArray())[0].ToUpper();
                foreach (UnitSymbol u in Enum.GetValues(typeof(UnitSymbol)))
                {
                    // Enum names are compared after dropping their first three characters and all
                    // underscores, so only a name whose remainder equals the parsed unit string
                    // matches.
                    if (u.ToString().Substring(3).Replace("_","") == unitstr)
                        return u;
                }
            }
            catch (Exception ex)
            {
                logger.Warn(ex);
            }
            // UST_ is the fallback both when nothing matches and when parsing threw.
            return UnitSymbol.UST_;
        }

        public static ForgeTypeId GetUnitTypeFromSymbol(UnitSymbol us, ForgeTypeId ut)
        {
            try
            {
                // Reverse of GetSymbolFromUnitType: the enum name is reduced the same way and
                // compared with each unit valid for the spec ut. The result is null when none
                // matches.
                var unitstr = us.ToString().Substring(3).Replace("_", "");

                foreach (var u in UnitUtils.GetValidUnits(ut))
                {
                    if (u.TypeId.Split(":".ToArray())[1].Split("-".ToArray())[0].ToUpper() == unitstr)
                        return u;
                }
            }
            catch (Exception ex)
            {
                logger.Warn(ex);
            }
            return null;
        }
        /// <summary>
        /// Convenience method to convert from Internal Unit to Display Unit
        /// </summary>
        /// <param name="len">Length converting from Revit internal unit</param>
        /// <returns>Length converted to current displayed unit</returns>
        public static double ConvertLength(double len)
        {
            // Uses the active document's display unit and accuracy for lengths, so the result is
            // rounded. The volume and area variants below work the same way.
            return ConvertFromInternalUnits(len, SpecTypeId.Length);
        }

        public static double ConvertVolumn(double vol)
        {
            return ConvertFromInternalUnits(vol, SpecTypeId.Volume);
        }

        public static double ConvertArea(double area)
        {
            return ConvertFromInternalUnits(area, SpecTypeId.Area);
        }



        public static FormatOptions GetFormatOptions(ForgeTypeId unittype)
        {

            // Units come from the active document, so results follow that document's project
            // settings.
            var uniti = MyRegistry.ActiveUIDocument.Document.GetUnits();
            
            FormatOptions fo = uniti.GetFormatOptions(unittype);
            
            // A missing format for the requested spec is turned into an ApplicationException
            // carrying the spec's TypeId.
            if (fo == null)
            {
                throw new ApplicationException(String.Format(My.Resources.Resources.RevitHelper_R001, unittype.TypeId));
            }

            return fo;
        }


        public static double ConvertFromInternalUnits(double value, ForgeTypeId dut, double accuracy)
        {
            double NewLength = UnitUtils.ConvertFromInternalUnits(value, dut);
            double NewLengthRounded;
            // Accuracy 0 rounds to a whole number. Otherwise the value snaps to the nearest
            // multiple of accuracy: 1234.567 with accuracy 0.5 gives 2469.134, rounded to 2469,
            // times 0.5 gives 1234.5. Math.Round rounds exact halves to even.
            if(accuracy == 0)
                NewLengthRounded = Math.Round(NewLength, 0);
            else
                NewLengthRounded = Math.Round(NewLength /accuracy, 0) * accuracy;
            return NewLengthRounded;
        }

        public static double ConvertFromInternalUnits(double value, ForgeTypeId unittype)
        {
            FormatOptions fo = GetFormatOptions(unittype);
            // The display unit and accuracy both come from the document's format options for the
            // spec.
            return ConvertFromInternalUnits(value, fo.GetUnitTypeId(), fo.Accuracy);
        }

        public static double ConvertToInternalUnits(double value, ForgeTypeId unittype)
        {
            FormatOptions fo = GetFormatOptions(unittype);

            // No accuracy rounding is applied in this direction.
            return UnitUtils.ConvertToInternalUnits(value, fo.GetUnitTypeId());
        }
        /// <summary>
        /// Get all element which has meterial quantities from elementported or view
        /// </summary>
        /// <param name="RevitDBDocument"> Revit Document </param>
        /// <param name="IncludeRooms"> Is Include room </param>
        /// <param name="View"> Revit View </param>
        /// <returns></returns>
        public static List<Autodesk.Revit.DB.Element> GetModelbasedElements(Autodesk.Revit.DB.Document RevitDBDocument, bool IncludeRooms = true, Autodesk.Revit.DB.View View = null)
        {
            List<Autodesk.Revit.DB.Element> CollectedElems = new List<Autodesk.Revit.DB.Element>();
            FilteredElementCollector collector;

            // With a view the collector only returns elements visible in that view; otherwise it
            // searches the whole document.
            if (View != null)
            {
                collector = new FilteredElementCollector(RevitDBDocument, View.Id);
            }
            else
            {
                collector = new FilteredElementCollector(RevitDBDocument);
            }

            // Only view-independent instances are considered, so annotations owned by a view and
            // all element types are excluded.
            foreach (Autodesk.Revit.DB.Element elementis in collector.WhereElementIsViewIndependent().WhereElementIsNotElementType().ToElements())
            {
                // Elements without a category are skipped.
                if (elementis.Category != null)
                {
                    // Rooms are decided by the IncludeRooms flag alone, whatever their category
                    // reports about material quantities.
                    if (elementis is Room)
                    {
                        if (IncludeRooms)
                        {
                            CollectedElems.Add(elementis);
                        }
                    }
                    else if (elementis.Category.HasMaterialQuantities)
                    {
                        CollectedElems.Add(elementis);
                    }
                }
            }

            collector.Dispose();
            return CollectedElems;
        }

        public static List<Autodesk.Revit.DB.Element> GetAllElements(Autodesk.Revit.DB.Document RevitDBDocument, bool IsInstanceElements, Autodesk.Revit.DB.View View = null)
        {
            FilteredElementCollector collector;
            if (View != null)
            {
                collector = new FilteredElementCollector(RevitDBDocument, View.Id);
            }
            else
            {
                collector = new FilteredElementCollector(RevitDBDocument);
            }

            List<Autodesk.Revit.DB.Element> lstElem;
            // No category filter is applied; the flag only chooses between instances and element
            // types.
            if (IsInstanceElements)
            {
                lstElem = collector.WhereElementIsNotElementType().ToElements().ToList();
            }
            else
            {
                lstElem = collector.WhereElementIsElementType().ToElements().ToList();
            }
            collector.Dispose();

            return lstElem;
        }

        public static Autodesk.Revit.DB.Mechanical.Space GetSpaceFromRoom(Room room)
        {
            // Returns the first MEP space whose number and name both equal the room's, compared
            // case-sensitively. Two null values compare as equal. The cast yields null when
            // nothing matches.
            return (Autodesk.Revit.DB.Mechanical.Space)(MyRegistry.ActiveUIDocument.Document.GetElements(BuiltInCategory.OST_MEPSpaces, true, true).FirstOrDefault(it =>
                string.Compare(it.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString(), room.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString(), false) == 0 &&
                string.Compare(it.get_Parameter(BuiltInParameter.ROOM_NAME).AsString(), room.get_Parameter(BuiltInParameter.ROOM_NAME).AsString(), false) == 0));
        }

        public static Autodesk.Revit.DB.Architecture.Room GetRoomFromSpace(Autodesk.Revit.DB.Mechanical.Space space)
        {
            // Mirror of GetSpaceFromRoom: finds the first room whose number and name match the
            // space's.
            return (Autodesk.Revit.DB.Architecture.Room)(MyRegistry.ActiveUIDocument.Document.GetElements(BuiltInCategory.OST_Rooms, true, true).FirstOrDefault(it =>
                string.Compare(space.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString(), it.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString(), false) == 0 &&
                string.Compare(space.get_Parameter(BuiltInParameter.ROOM_NAME).AsString(), it.get_Parameter(BuiltInParameter.ROOM_NAME).AsString(), false) == 0));
        }

        public static Element GetSheetTitleBlock(ViewSheet vsheet)
        {
            // A null sheet short-circuits to null.
            if(vsheet == null) return null;
            // Title blocks are tied to a sheet through their sheet-number parameter. The first one
            // whose value equals the sheet's number is returned.
            foreach (Element el2 in vsheet.Document.GetElements(BuiltInCategory.OST_TitleBlocks, false))
            {
                var shnumberprop = el2.get_Parameter(BuiltInParameter.SHEET_NUMBER);
                if (shnumberprop != null && string.Compare(shnumberprop.AsString(), vsheet.SheetNumber) == 0)
                    return el2;
            }
            return null;
        }

        public static bool IsLevelBasedViewType(ViewFamilyType ViewType)
        {
            // Only floor, ceiling, structural and area plan families count as level-based; every
            // other family returns false.
            switch (ViewType.ViewFamily)
            {
                case ViewFamily.FloorPlan:
                case ViewFamily.CeilingPlan:
                case ViewFamily.StructuralPlan:
                case ViewFamily.AreaPlan:
                    return true ;
            }
            return false;
        }


        /// <summary>
        /// Get worksets of a workset kind from a document
        /// </summary>
        /// <param name="RevitDocument"> RevitDocument </param>
        /// <param name="WSetKind"></param>
        /// <returns></returns>
        public static List<Autodesk.Revit.DB.Workset> GetAllWorksetsOfWorksetKind(Autodesk.Revit.DB.Document RevitDocument, WorksetKind WSetKind)
        {
            // The worksets are copied into a list before the collector is disposed at the end of
            // the using block.
            WorksetFilter kindFilter = new Autodesk.Revit.DB.WorksetKindFilter(WSetKind);
            using (FilteredWorksetCollector wsCollector = new FilteredWorksetCollector(RevitDocument))
            {
                /// Find all the worksets of a particular kind
                return wsCollector.WherePasses(kindFilter).ToWorksets().ToList();
            }
        }

        /// <summary>
        /// Get the element that <paramref name="elem"/> attached.
        /// </summary>
        /// <param name="elem"></param>
        public static Element GetGeometryHost(Element elem)
        {
            if (elem == null) return null;

            // Without a solid bounding box the element cannot be placed, so no host is returned.
            var elembox = GeomUtil.GetSolidBoundingBox(elem, true, true);

            if (elembox == null) return null;

            // The box grows by 0.01 internal units (feet) on every side, so elements that only
            // touch it still pass the intersection filter.
            var exp = new XYZ(0.01, 0.01, 0.01); //Not too big, not too small

            var outline = new Outline(elembox.Min.Subtract(exp), elembox.Max.Add(exp));

            // Candidate hosts are walls, ceilings, floors, roofs, structural foundations and
            // structural framing whose bounding boxes meet the padded box, excluding the element
            // itself.
            var tocheckcategories = new List<BuiltInCategory>() { BuiltInCategory.OST_Walls, BuiltInCategory.OST_Ceilings, BuiltInCategory.OST_Floors, BuiltInCategory.OST_Roofs, BuiltInCategory.OST_StructuralFoundation, BuiltInCategory.OST_StructuralFraming };
            var exelems = new FilteredElementCollector(elem.Document).WherePasses(new ElementMulticategoryFilter(tocheckcategories)).
                WherePasses(new BoundingBoxIntersectsFilter(outline)).ToElements().Where(it => it.Id != elem.Id).ToList();

            if (exelems == null || exelems.Count == 0) return null;

            Element host = null;
            int facecont = 0;
            double maxarea = 0;
            foreach (var el in exelems)
            {
                // Once a structural host has been chosen, non-structural candidates are skipped.
                if (!IsStructural(el) && host != null && IsStructural(host)) continue;
                
                var facecontinner = 0;
                double maxfacear = 0;
                foreach (var sd in GeomUtil.GetSolids(el, false, false))
                    foreach (Face f in sd.Faces)
                    {
                        // Faces of the candidate that were generated by the element, such as faces
                        // it cut, are counted, and their areas are summed.
                        var gis = el.GetGeneratingElementIds(f);

                        if (gis?.Where(it => it == elem.Id).FirstOrDefault() != null)
                        {
                            ++facecontinner;
                            maxfacear += f.Area;
                        }
                    }
                // Candidates with no such faces are ignored here.
                if (facecontinner <= 0) continue;
                // A candidate replaces the host when it has more faces, when it ties on faces with
                // a larger total area, when there is no host yet, or when it is structural and the
                // host is not. Example: a non-structural wall with 4 faces is chosen first; a
                // structural beam with 1 face then replaces it.
                if (facecontinner > facecont || (facecontinner == facecont && maxfacear > maxarea) ||
                    (host == null || (IsStructural(el) && !IsStructural(host))))
                {
                    host = el;
                    facecont = facecontinner;
                    maxarea = maxfacear;
                    continue;
                }
            }
            if (host != null) return host;

            ICollection<Element> hosts = null;

            // Fallback when no faces were attributed: the first candidate whose solid actually
            // intersects the element is taken as the host.
            hosts = new FilteredElementCollector(elem.Document, exelems.Select(it => it.Id).ToList()).
                    WherePasses(new Autodesk.Revit.DB.ElementIntersectsElementFilter(elem)).ToElements().ToList();

            if (hosts != null && hosts.Count > 0) return hosts.First();

            return null;
        }

        /// <summary>
        /// Get the Elements which has same shape with <code>IntersectingElement</code>
        /// </summary>
        /// <param name="IntersectingElement"> specify Element</param>
        /// <param name="excludeHostElement"> Exclude the host of the element </param>
        /// <param name="categories"> Categories to search in </param>
        /// <returns></returns>
        public static List<Element> ElementsIntersectWith(Element IntersectingElement, bool excludeHostElement, List<BuiltInCategory> categories = null)
        {
            // Only the first solid of the element is used for the intersection test.
            var solids = GeomUtil.GetSolids(IntersectingElement, false, true);

            // Returns null, not an empty list, when the element has no solids.
            if (solids == null || solids.Count == 0) return null;

            var sld = solids.First();

            List<Element> ints = null;

            using (var collector = new FilteredElementCollector(IntersectingElement.Document))
            {
                if (categories != null)
                    ints = collector.WherePasses(new ElementMulticategoryFilter(categories)).WherePasses(new ElementIntersectsSolidFilter(sld)).ToElements().ToList();
                else
                    ints = collector.WherePasses(new ElementIntersectsSolidFilter(sld)).ToElements().ToList();
            }

            // Host exclusion only applies to family instances that have a host.
            if (excludeHostElement)
            {
                var famlinst = IntersectingElement as FamilyInstance;
                if (famlinst != null && famlinst.Host != null)
                {
                    ints = ints.Where(it => it.Id != famlinst.Host.Id).ToList();
                }
            }

            return ints;
        }

        /// <summary>
        /// Returns if element is structural or not.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <returns>
        ///   <c>true</c> if element is structural; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsStructural(Element element)
        {
            var catname = element.Category.GetBuiltinCategory();
            switch (catname)
            {
                case BuiltInCategory.OST_Walls:
                    // Walls count as structural when their structural usage value is non-zero, and
                    // columns when their structural-significant flag is non-zero. A missing
                    // parameter counts as non-structural.
                    var strnature = element.get_Parameter(BuiltInParameter.WALL_STRUCTURAL_USAGE_PARAM);
                    return strnature == null ? false : strnature.AsInteger() != 0 ? true : false;
                case BuiltInCategory.OST_Columns:
                    var wallp = element.get_Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT);
                    return wallp == null ? false : wallp.AsInteger() != 0 ? true : false;
                // These categories are structural by category alone.
                case BuiltInCategory.OST_StructuralFoundation:
                case BuiltInCategory.OST_StructuralFraming:
                case BuiltInCategory.OST_StructuralColumns:
                case BuiltInCategory.OST_StructuralStiffener:
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Return the bounding of box as the union of two given sets.
        /// </summary>
        /// <param name="box1">The box1.</param>
        /// <param name="box2">The box2.</param>
        /// <returns></returns>
        public static BoundingBoxXYZ MergeBoundingBox(BoundingBoxXYZ box1, BoundingBoxXYZ box2)
        {
            // When one box is null the other is returned as is, and two nulls give null. Only Min
            // and Max are combined, coordinate by coordinate; the boxes' Transform values are not
            // applied.
            if (box1 == null) return box2;
            if (box2 == null) return box1;
            BoundingBoxXYZ merge = new BoundingBoxXYZ();
            merge.Min = new XYZ(Math.Min(box1.Min.X, box2.Min.X), Math.Min(box1.Min.Y, box2.Min.Y), Math.Min(box1.Min.Z, box2.Min.Z));
            merge.Max = new XYZ(Math.Max(box1.Max.X, box2.Max.X), Math.Max(box1.Max.Y, box2.Max.Y), Math.Max(box1.Max.Z, box2.Max.Z));
            return merge;
        }

        /// <summary>
        /// Get all Autodesk Revit Family file(*.rfa) paths.
        /// </summary>
        /// <param name="searchlist"></param>
        /// <returns></returns>
        public static IEnumerable<string> GetAllFamilyFiles(IEnumerable<FileSearchString> searchlist)
        {
            var list = new List<string>();

            foreach (var search in searchlist)
            {
                    // Each search entry is enumerated with its own pattern, recursively when
                    // IncludeSubDir is set. Enumeration errors such as a missing directory
                    // propagate to the caller.
                    foreach (string f in Directory.EnumerateFiles(search.Path,
                        search.SearchPattern,
                        search.IncludeSubDir ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
                    {
                        // Keeps paths ending in ".rfa" in any case and drops those ending in a
                        // dot, four digits and ".rfa". For example, "Door.rfa" is kept and
                        // "Door.0001.rfa" is dropped.
                        var rx = new Regex(@"$(?<=\.rfa)", RegexOptions.IgnoreCase);
                        var rx2 = new Regex(@"$(?<=\.\d{4}\.rfa)", RegexOptions.IgnoreCase);

                        if (rx.IsMatch(f) && !rx2.IsMatch(f))
                            list.Add(f);
                    }
            }

            // Removes paths found by more than one search entry; the comparison is case-sensitive.
            return list.Distinct();
        }

        public static DefinitionFile GetCurrentDefinitionFile(string filename = null)
        {
            // An explicit filename wins; otherwise the shared parameter file from the global
            // settings is used.
            var name = filename ?? MySettings.Default.GlobalSettings.SharedParameterFile;
            DefinitionFile currentDefinitionFile = null;

            var curdoc = MyRegistry.ActiveUIDocument.Document;
            var app = curdoc.Application;
            // The application-wide setting is saved so it can be restored after the temporary
            // switch below.
            var oldfile = app.SharedParametersFilename;    //should store the old one.

            // With no name, whatever file the application currently points to is opened.
            if (string.IsNullOrEmpty(name))
            {
                currentDefinitionFile = app.OpenSharedParameterFile();
            }
            else
            {
                // The application setting is switched only long enough to open the file. The
                // finally block restores it even when opening throws, while the returned
                // DefinitionFile stays bound to the opened file.
                app.SharedParametersFilename = name;
                try
                {
                    currentDefinitionFile = app.OpenSharedParameterFile();
                }
                catch 
                {  
                    throw;
                }
                finally
                {
                    app.SharedParametersFilename = oldfile;     //always remember to roll it back...
                }
            }
            return currentDefinitionFile;
        }

        public static string GetFamilyTypeText(BuiltInCategory category)
        {
            // INVALID yields the plain label; any other category yields the label, a colon and the
            // category's display label.
            if (category == BuiltInCategory.INVALID)
            {
                return My.Resources.Resources.Text_FamilyType;
            }
            else
            {
                return string.Format("{0}:{1}", My.Resources.Resources.Text_FamilyType, LabelUtils.GetLabelFor(category));
            }
        }

        /// <summary>
        /// Creates an BitMap from a view.
        /// </summary>
        /// <param name="vp"></param>
        /// <param name="opt">Image Export Options</param>
        /// <returns></returns>
        public static Bitmap CreateImageFromView(Autodesk.Revit.DB.View vp, ImageExportOptions opt = null)
        {
            if (vp == null)
            {
                throw new ArgumentNullException("view");
            }
            Document doc = vp.Document;

            string temppath = Path.GetTempPath();
            // The expected output name is derived from Revit's export naming for this document and
            // view. The file is looked for as a PNG in the temp folder.
            string filename = ImageExportOptions.GetFileName(doc, vp.Id);
            // Caller-supplied options are used as given, except their view list is replaced below.
            // The result is still read from the temp-folder PNG path computed here.
            ImageExportOptions opts = opt ?? new ImageExportOptions()
            {
                ExportRange = ExportRange.SetOfViews,
                FilePath = temppath,
                FitDirection = FitDirectionType.Horizontal,
                HLRandWFViewsFileType = ImageFileType.PNG,
                ImageResolution = ImageResolution.DPI_150,
                PixelSize = 512,
                ShadowViewsFileType = ImageFileType.PNG,
                ShouldCreateWebSite = false,
                Zoom = 100,
                ZoomType = ZoomFitType.Zoom
            };
            var f = System.IO.Path.Combine(temppath, filename + ".png");
            // Any leftover file is deleted first, so an earlier export can't be read as this one's
            // result.
            if(System.IO.File.Exists(f))
                System.IO.File.Delete(f);
            try
            {
                opts.SetViewsAndSheets(new List<ElementId>() { vp.Id });
                doc.ExportImage(opts);
                if (System.IO.File.Exists(f))
                {
                    // The bitmap is copied and the one loaded from file is disposed, which
                    // releases the file so the finally block can delete it.
                    using (var origbitmap = new Bitmap(f))
                    {
                        return new Bitmap(origbitmap);
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                // Export failures are logged with the view name, and null is returned instead of
                // throwing.
                logger.Error(string.Format("Failed to export image from view {0}", vp.Name), ex);
                return null;
            }
            finally
            {
                // The temporary export file is removed on every path, including after success and
                // after errors.
                if (System.IO.File.Exists(f))
                    System.IO.File.Delete(f);
            }
        }
        #endregion

    }
}
