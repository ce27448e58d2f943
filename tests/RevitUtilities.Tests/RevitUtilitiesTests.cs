/*
 * Tests the Revit utility library against a sample model: element filters, document and element
 * lookups, wall joins, stored schema data, layered configuration files, value-string evaluation,
 * ribbon setup, culture alignment and geometry helpers. xUnit builds a new instance for each fact,
 * so each one opens the model into its own Application and gets its own temporary folder, which
 * Dispose removes. Model changes go through Tx, and several facts save a copy and reopen it to
 * check that values survive. AppSettings holds static state that each LoadConfiguration call
 * replaces. Thread cultures and the admin file beside the test assembly are restored or deleted in
 * finally blocks.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Wellalor.RevitUtilities;
using Wellalor.RevitUtilities.Configuration;
using Wellalor.RevitUtilities.Extensions;
using Xunit;

// Each test opens the sample model (stubs/Revit/Sample.model.xml) in a fresh host application.
public class RevitUtilitiesTests : IDisposable
{
    /// <summary>
    /// The model is read from the test output folder, so the build must copy it there.
    /// </summary>
    static readonly string SampleModel = Path.Combine(AppContext.BaseDirectory, "Sample.model.xml");
    readonly Application app = new Application();
    readonly Document doc;
    /// <summary>
    /// A fresh GUID per instance keeps each fact's written files apart.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "ru-tests-" + Guid.NewGuid().ToString("N"));

    public RevitUtilitiesTests()
    {
        Directory.CreateDirectory(dir);
        doc = app.OpenDocumentFile(SampleModel);
    }

    /// <summary>
    /// This deletes the folder and everything written into it. The admin file beside the assembly
    /// lies outside it and is removed by its own fact.
    /// </summary>
    public void Dispose() => Directory.Delete(dir, true);

    static void Tx(Document d, Action a)
    {
        // Commit runs only if a returns; if a throws, the transaction is disposed uncommitted and
        // the exception fails the test.
        using (var t = new Transaction(d, "test")) { t.Start(); a(); t.Commit(); }
    }

    /// <summary>
    /// Ids are sorted so that expected arrays do not depend on collector order.
    /// </summary>
    static int[] Ids(IEnumerable<Element> e) => e.Select(x => x.Id.IntegerValue).OrderBy(i => i).ToArray();

    /// <summary>
    /// name may include a subfolder, such as cfg/main.config, which must already exist; the full
    /// path is returned so callers can pass it on.
    /// </summary>
    string Write(string name, string text) { var p = Path.Combine(dir, name); File.WriteAllText(p, text); return p; }

    /// <summary>
    /// Arguments pair up as key and value, so Config("A", "1") yields one &lt;add key="A"
    /// value="1"/&gt; inside appSettings, and Config() yields an empty appSettings section.
    /// </summary>
    static string Config(params string[] kv) =>
        "<configuration><appSettings>" + string.Concat(Enumerable.Range(0, kv.Length / 2).Select(i => $"<add key=\"{kv[2 * i]}\" value=\"{kv[2 * i + 1]}\"/>")) + "</appSettings></configuration>";

    // The stand-in's acceptance: a model file opened and saved again comes back the same.
    [Fact]
    public void ModelFile_SavedAndReopened_HasSameElementsAndValues()
    {
        var copy = Path.Combine(dir, "copy.model.xml");
        doc.SaveAs(copy);
        var again = new Application().OpenDocumentFile(copy);

        // Dump lists every element with its identity, type, category, level and workset, and reads
        // each parameter in all four forms, so any value lost in the round trip changes the text.
        string Dump(Document d) => string.Join("\n", new FilteredElementCollector(d).Select(e =>
            $"{e.Id} {e.GetType().Name} {e.Category?.Name} {e.Name} {e.GetTypeId()} {e.LevelId} {e.WorksetId} " +
            string.Join("|", e.GetOrderedParameters().Select(p => p.Definition.Name + "=" + p.AsString() + p.AsDouble() + p.AsInteger() + p.AsElementId()))));
        Assert.Equal(Dump(doc), Dump(again));
        Assert.Equal(61, again.GetElement(new ElementId(61)).Id.IntegerValue);
    }

    [Fact]
    public void ElementFilters_SelectByClassCategoryAndParameter()
    {
        // Here false returns the five Wall instances 22-26, and true returns the wall types 20 and
        // 21.
        Assert.Equal(new[] { 22, 23, 24, 25, 26 }, Ids(ElementFilterHelper.GetElementsByType(doc, typeof(Wall), false)));
        Assert.Equal(new[] { 20, 21 }, Ids(ElementFilterHelper.GetElementsByCategory(doc, BuiltInCategory.OST_Walls, true)));
        Assert.Equal(new[] { 31, 32 }, Ids(ElementFilterHelper.GetElementsByTypeAndCategory(doc, typeof(FamilySymbol), BuiltInCategory.OST_Doors, true)));
        // Class and category must both match, and no Wall is in the door category.
        Assert.Empty(ElementFilterHelper.GetElementsByTypeAndCategory(doc, typeof(Wall), BuiltInCategory.OST_Doors, false));

        List<Element> Pass(ElementFilter f) => new FilteredElementCollector(doc).WherePasses(f).ToList();
        // Phase 3 matches walls 23, 24 and 26 among others; OfType keeps only the walls.
        Assert.Equal(new[] { 23, 24, 26 }, Ids(Pass(ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.PHASE_CREATED, new ElementId(3))).OfType<Wall>()));
        Assert.Equal(new[] { 33, 34 }, Ids(Pass(ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.ALL_MODEL_MARK, "d", new FilterStringBeginsWith()))));
        // LEVEL_IS_BUILDING_STORY is compared as an integer and equals 1 on levels 11 and 12.
        Assert.Equal(new[] { 11, 12 }, Ids(Pass(ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.LEVEL_IS_BUILDING_STORY, 1, new FilterNumericEquals()))));
        // 10 ft = 3.048 m, given in internal units
        Assert.Equal(new[] { 12 }, Ids(Pass(ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.LEVEL_ELEV, 10.0 - 5e-10, new FilterNumericEquals()))));
        // A difference of 5e-10 still counts as equal but 2e-9 does not, so the numeric
        // comparison's tolerance lies between the two.
        Assert.Empty(Pass(ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.LEVEL_ELEV, 10.0 - 2e-9, new FilterNumericEquals())));
    }

    [Fact]
    public void DocumentExtensions_FindTypesViewsAndWorksetElements()
    {
        // Type names are given as family and type joined by " : ". A name with no family part
        // throws ArgumentException, while a full name with no match returns null.
        Assert.Equal(21, doc.GetElementTypeFromName(BuiltInCategory.OST_Walls, "Basic Wall : Lining 90").Id.IntegerValue);
        Assert.Null(doc.GetElementTypeFromName(BuiltInCategory.OST_Walls, "Basic Wall:Lining 91"));
        Assert.Throws<ArgumentException>(() => doc.GetElementTypeFromName(BuiltInCategory.OST_Walls, "Lining 90"));
        Assert.Equal(12, doc.GetElementFromName<Level>("level 2").Id.IntegerValue);
        Assert.Equal(new[] { 40, 41 }, Ids(doc.GetAllViews(false)));
        Assert.Equal(new[] { 60 }, Ids(doc.GetElements(BuiltInCategory.OST_TextNotes, false)));
        var workset = new FilteredWorksetCollector(doc).OfKind(WorksetKind.UserWorkset).First(w => w.Name == "Shared Levels and Grids");
        // Elements 11 to 14 sit in the named user workset.
        Assert.Equal(new[] { 11, 12, 13, 14 }, Ids(doc.GetElements(workset)));
        Assert.True(ElementExtension.IsWritable(doc.GetElement(new ElementId(22))));
    }

    [Fact]
    public void JoinedWalls_FollowTouchingParallelWalls()
    {
        var wall = (Wall)doc.GetElement(new ElementId(22));
        // With no view, wall 22 joins 23 and 24; the true flag leaves only 23, and wall 26 joins
        // nothing.
        Assert.Equal(new[] { 23, 24 }, Ids(WallUtil.GetJoinedWalls(null, wall)));
        Assert.Equal(new[] { 23 }, Ids(WallUtil.GetJoinedWalls(null, wall, true)));
        // Passing view 40 gives the same two walls as passing null.
        Assert.Equal(new[] { 23, 24 }, Ids(WallUtil.GetJoinedWalls((View)doc.GetElement(new ElementId(40)), wall)));
        Assert.Empty(WallUtil.GetJoinedWalls(null, (Wall)doc.GetElement(new ElementId(26))));

        // 23 and 24 split the touching run in two; 25 runs along both of them.
        void Place(int id, double x0, double y, double x1) =>
            ((LocationCurve)doc.GetElement(new ElementId(id)).Location).Curve = Line.CreateBound(new XYZ(x0, y, 0), new XYZ(x1, y, 0));
        // Wall 22 runs from x 0 to 20 about y = 0 with faces at ±0.25. The moved walls lie at y
        // 0.4 and 0.7, and 25 takes type 21; after this, 25 joins the result, but not when the
        // flag is set.
        Tx(doc, () =>
        {
            Place(23, 0, 0.4, 10); Place(24, 10, 0.4, 20); Place(25, 0, 0.7, 20);
            doc.GetElement(new ElementId(25)).ChangeTypeId(new ElementId(21));
        });
        Assert.Equal(new[] { 23, 24, 25 }, Ids(WallUtil.GetJoinedWalls(null, wall)));
        Assert.Equal(new[] { 23, 24 }, Ids(WallUtil.GetJoinedWalls(null, wall, true)));
    }

    /// <summary>
    /// The public fields Text and Count are what the document-level data stores and reads back.
    /// </summary>
    public class Note { public string Text; public int Count; }

    [Fact]
    public void StoredData_OnElementsAndDocument_SurviveSaving()
    {
        var onWall = new SchemaData("WallNotes", new Guid("0b5c0c9e-0000-4000-8000-000000000001"));
        var onDoc = new SchemaData("ProjectNotes", new Guid("0b5c0c9e-0000-4000-8000-000000000002"), "0b5c0c9e-0000-4000-8000-0000000000aa");
        var wall = doc.GetElement(new ElementId(22));
        Tx(doc, () =>
        {
            wall.SetData(onWall, "checked");
            doc.SetData(onDoc, new Note { Text = "first", Count = 1 });
            doc.SetData(onDoc, new Note { Text = "second", Count = 2 });
        });
        Assert.Equal("checked", wall.GetData(onWall.Guid));
        // The second SetData on the document replaces the first in the same DataStorage element
        // instead of adding another, so "second" is what survives saving.
        Assert.Single(new FilteredElementCollector(doc).OfClass(typeof(Autodesk.Revit.DB.ExtensibleStorage.DataStorage)));

        var path = Path.Combine(dir, "data.model.xml");
        doc.SaveAs(path);
        var again = new Application().OpenDocumentFile(path);
        Assert.Equal("checked", again.GetElement(new ElementId(22)).GetData(onWall.Guid));
        Assert.Equal("second", again.GetData<Note>(onDoc.Guid).Text);

        Tx(again, () =>
        {
            // RemoveData returns true when data was present and false for a GUID with none.
            // Removing the document data also deletes its DataStorage element.
            Assert.True(again.GetElement(new ElementId(22)).RemoveData(onWall.Guid));
            Assert.True(again.RemoveData(onDoc.Guid, true));
            Assert.False(again.RemoveData(Guid.NewGuid(), true));
        });
        Assert.Null(again.GetElement(new ElementId(22)).GetData(onWall.Guid));
        Assert.Null(again.GetData(onDoc.Guid));
        Assert.Empty(new FilteredElementCollector(again).OfClass(typeof(Autodesk.Revit.DB.ExtensibleStorage.DataStorage)));
        // a schema made once keeps its first definition
        Assert.Equal("WallNotes", new SchemaData("Other", onWall.Guid).GetSimpleScheme().SchemaName);
    }

    [Fact]
    public void AppSettings_LayerImportedFiles_AndValueStringsReadTheDocument()
    {
        // base.config gives A, B and Nested, whose value is itself a token; main.config sets A,
        // imports base and sets C.
        Write("base.config", Config("A", "from base", "B", "2", "Nested", "[config:B]"));
        var main = Write("main.config", Config("A", "main", "IMPORT:base", "base.config", "C", "3"));
        AppSettings.LoadConfiguration(doc, main);

        Assert.Equal(main, AppSettings.MainPath);
        // The import listed after main's own A overrides it, so A reads "from base"; C, set only
        // in main, stays 3.
        Assert.Equal("from base", AppSettings.GetConfigValue("A"));
        Assert.Equal("3", AppSettings.GetConfigValue("C"));
        Assert.Null(AppSettings.GetConfigValue("Missing"));
        // [config:B] gives 2 and [project:Number] gives the project number. [CONFIG:Nested] shows
        // the prefix ignores case and that a config value is evaluated again, to 2.
        // LEFT('abcdef',3) gives abc, and the nested RIGHT(abcdef,4) gives cdef, of which LEFT
        // keeps cd.
        Assert.Equal("2-2026-001-2-abc-cd", ValueStringParser.Eval("[config:B]-[project:Number]-[CONFIG:Nested]-{LEFT('abcdef',3)}-{LEFT({RIGHT(abcdef,4)},2)}", doc));
        // The date token JJJJ gives the four-digit year, matching the format yyyy.
        Assert.Equal(DateTime.Now.ToString("yyyy"), ValueStringParser.Eval("[date:JJJJ]", doc));
    }

    [Fact]
    public void ValueStrings_RejectBrokenTokensAndFunctions()
    {
        // An unclosed token, a doubled bracket, an unknown prefix, an unknown project parameter
        // and an unknown function each raise ConfigurationErrorsException.
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[config:B", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[[config:B]]", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[colour:red]", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[project:NoSuchParameter]", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("{UPPER(abc)}", doc));
        // With L, FIXLEN pads on the left to the given length with the given character, so 42
        // becomes 00042 and 7 becomes two spaces and 7. MID counts from 1, so start 3 and length 3
        // of abcdef give cde.
        Assert.Equal("00042", FunctionExpression.CreateFunction("FIXLEN(42,5,L,0)").Eval());
        Assert.Equal("  7", FunctionExpression.CreateFunction("FIXLEN(7,3,L,' ')").Eval());
        Assert.Equal("cde", FunctionExpression.CreateFunction("MID('abcdef',3,3)").Eval());
        // A file whose appSettings section is empty is rejected.
        Assert.Throws<ConfigurationErrorsException>(() => AppSettings.LoadConfiguration(doc, Write("empty.config", Config())));
    }

    [Fact]
    public void AppSettingsBase_FindsTheMainFileThroughTheProjectParameter()
    {
        // The variable points at the temporary folder, which also holds main.config, extra.config
        // and the admin file.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dir);
        Write("main.config", Config("Key", "value", "IMPORT:x", "extra.config"));
        Write("extra.config", Config("Extra", "yes"));
        var admin = Write("admin.config", Config("MainSettings", "main.config"));
        // The parameter holds a semicolon-separated list. The first path does not exist, so the
        // admin file after it is used, and its MainSettings entry, main.config, resolves into the
        // temporary folder.
        Tx(doc, () => doc.ProjectInformation.LookupParameter("Client Name").Set(Path.Combine(dir, "missing.config") + ";" + admin));

        var settings = new AppSettingsBase(doc, "Client Name", "MainSettings");
        Assert.Equal(Path.Combine(dir, "main.config"), settings.MainPath);
        Assert.Equal("value", settings.GetConfigValue("Key"));
        // Extra comes from the imported extra.config.
        Assert.Equal("yes", settings.GetConfigValue("Extra"));
        // A missing key gives null when the second argument is true and throws
        // ApplicationException otherwise.
        Assert.Null(settings.GetConfigValue("Missing", true));
        Assert.Throws<ApplicationException>(() => settings.GetConfigValue("Missing"));

        Tx(doc, () => doc.ProjectInformation.LookupParameter("Client Name").Set(""));
        // An empty parameter value, or a parameter the project lacks, makes the constructor throw.
        Assert.Throws<ApplicationException>(() => new AppSettingsBase(doc, "Client Name", "MainSettings"));
        Assert.Throws<ApplicationException>(() => new AppSettingsBase(doc, "No Such Parameter", "MainSettings"));
    }

    [Fact]
    public void Ribbon_TabAndPanelAreMadeOnce()
    {
        var ui = new UIControlledApplication(new UIApplication(app));
        var panel = UIUtils.AddRibbonPanel(ui, "Tables", "Sheets");
        // A second call with the same tab and panel returns the existing panel instead of adding
        // one.
        Assert.Same(panel, UIUtils.AddRibbonPanel(ui, "Tables", "Sheets"));
        Assert.Single(ui.GetRibbonPanels("Tables"));
        // An empty tab or panel name throws ArgumentException, and the failed call leaves no panel
        // under Reports.
        Assert.Throws<ArgumentException>(() => UIUtils.AddRibbonTab(ui, ""));
        Assert.Throws<ArgumentException>(() => UIUtils.AddRibbonPanel(ui, "Reports", ""));
        Assert.Empty(ui.GetRibbonPanels("Reports"));
        // GetUIApplication hands back the same instance on each call.
        Assert.Same(ui.GetUIApplication(), ui.GetUIApplication());
    }

    [Fact]
    public void ValidateCulture_AlignsTheOtherCultureWithTheHostLanguage()
    {
        var thread = Thread.CurrentThread;
        var (culture, uiCulture) = (thread.CurrentCulture, thread.CurrentUICulture);
        // The thread cultures are saved first and restored in finally, so later tests run with the
        // cultures they started with.
        try
        {
            (thread.CurrentCulture, thread.CurrentUICulture) = (new CultureInfo("de-AT"), new CultureInfo("en-US"));
            // With a German host, the UI culture en-US is replaced by the German culture de-AT
            // already set as CurrentCulture.
            UIUtils.ValidateCulture(LanguageType.German);
            Assert.Equal("de-AT", thread.CurrentUICulture.Name);

            (thread.CurrentCulture, thread.CurrentUICulture) = (new CultureInfo("en-GB"), new CultureInfo("fr-FR"));
            // With a French host, the culture en-GB gives way to the French UI culture fr-FR.
            UIUtils.ValidateCulture(LanguageType.French);
            Assert.Equal("fr-FR", thread.CurrentCulture.Name);

            // For Japanese neither culture matches, so both stay fr-FR.
            UIUtils.ValidateCulture(LanguageType.Japanese);
            Assert.Equal(("fr-FR", "fr-FR"), (thread.CurrentCulture.Name, thread.CurrentUICulture.Name));
        }
        finally
        {
            (thread.CurrentCulture, thread.CurrentUICulture) = (culture, uiCulture);
        }
    }

    [Fact]
    public void Geometry_BoxesCutsAndFaceOutlines()
    {
        var wall = doc.GetElement(new ElementId(22));
        var room = (Room)doc.GetElement(new ElementId(50));
        // Wall 22's box is 20 long, 0.5 thick about y = 0 and 10 high.
        var box = GeomUtil.GetSolidBoundingBox(wall);
        Assert.True(box.Min.IsAlmostEqualTo(new XYZ(0, -0.25, 0)) && box.Max.IsAlmostEqualTo(new XYZ(20, 0.25, 10)));

        List<CutResult> cuts = null;
        // cuts starts null and is filled by the call; the cut faces add up to 19.5 x 10 = 195, to
        // three decimals.
        Assert.True(GeomUtil.ElementCutRoomOrSpace(wall, room, ref cuts));
        Assert.Equal(19.5 * 10, cuts.Sum(c => c.Area), 3);
        // Wall 24 does not cut the room, so the call returns false.
        Assert.False(GeomUtil.ElementCutRoomOrSpace(doc.GetElement(new ElementId(24)), room, ref cuts));

        // The room's top face is the planar face whose normal points up.
        var top = GeomUtil.GetFaces(room).OfType<PlanarFace>().First(f => f.FaceNormal.Z > 0.5);
        // The face outline measures 19.5 x 14.5 in internal feet; in metres each length is scaled
        // by 0.3048, so the area is scaled by 0.3048 squared.
        Assert.Equal(19.5 * 14.5, GeomUtil.GetBoundaryFromFace(top).GetArea(), 6);
        Assert.Equal(19.5 * 14.5 * 0.3048 * 0.3048, GeomUtil.GetBoundaryFromFace(top, UnitTypeId.Meters).GetArea(), 3);
        var inside = GeomUtil.GetPointInFace(top);
        Assert.True(room.IsPointInRoom(inside));
    }

    [Fact]
    public void Curves_AreChainedIntoAClosedLoop_OrRejected()
    {
        XYZ P(double x, double y) => new XYZ(x, y, 0);
        // Five lines come in mixed order and direction, two of them, (0,0)-(2,0) and (2,0)-(4,0),
        // lying on y = 0. The result is four curves forming a closed loop round the 4 x 3
        // rectangle, with perimeter 4 + 3 + 4 + 3 = 14.
        var loop = GeomUtil.RepairCurveArray(new List<Curve>
        {
            Line.CreateBound(P(0, 0), P(2, 0)), Line.CreateBound(P(4, 3), P(4, 0)), Line.CreateBound(P(2, 0), P(4, 0)),
            Line.CreateBound(P(0, 3), P(4, 3)), Line.CreateBound(P(0, 3), P(0, 0)),
        });
        Assert.Equal(4, loop.Count);
        Assert.False(CurveLoop.Create(loop).IsOpen());
        Assert.Equal(14, loop.Sum(c => c.Length), 9);
        // The last and the first line stop short of the corner where their extensions cross.
        var gap = GeomUtil.RepairCurveArray(new List<Curve>
        {
            Line.CreateBound(P(0.5, 0), P(4, 0)), Line.CreateBound(P(4, 0), P(4, 3)), Line.CreateBound(P(4, 3), P(0, 3)), Line.CreateBound(P(0, 3), P(0, 0.5)),
        });
        // Both short ends are extended to (0,0), which restores the full perimeter of 14.
        Assert.False(CurveLoop.Create(gap).IsOpen());
        Assert.Equal(14, gap.Sum(c => c.Length), 9);
        // Two lines far apart cannot be chained, so the call throws ApplicationException.
        Assert.Throws<ApplicationException>(() => GeomUtil.RepairCurveArray(new List<Curve> { Line.CreateBound(P(0, 0), P(1, 0)), Line.CreateBound(P(5, 5), P(6, 5)) }));
        // loop[0] and loop[1] are neighbouring, perpendicular sides of the rectangle, and asking
        // for their distance throws ArgumentException.
        Assert.Throws<ArgumentException>(() => GeomUtil.CalcDistanceBetweenCurve(loop[0], loop[1], 2));
        // Lines that run in opposite directions still count as parallel.
        Assert.True(GeomUtil.AreCurveParallel(Line.CreateBound(P(0, 0), P(1, 1)), Line.CreateBound(P(3, 3), P(2, 2))));
    }

    [Fact]
    public void AppSettings_AdminFilePicksTheMainFile_AndImportsAreFoundFromTheProjectUpward()
    {
        // the admin file sits beside the assembly that calls LoadConfiguration
        var test = typeof(RevitUtilitiesTests).Assembly.Location;
        // The admin file takes the test assembly's folder and file name, with AdminConfigExtension
        // in place of the extension.
        var admin = Path.Combine(Path.GetDirectoryName(test), Path.GetFileNameWithoutExtension(test) + AppSettings.AdminConfigExtension);
        // The model is copied into dir/a/b, with one Support folder beside it and another in
        // dir/a, one level up.
        var project = Path.Combine(dir, "a", "b");
        Directory.CreateDirectory(Path.Combine(project, "Support"));
        Directory.CreateDirectory(Path.Combine(dir, "a", "Support"));
        Directory.CreateDirectory(Path.Combine(dir, "cfg"));
        File.Copy(SampleModel, Path.Combine(project, "model.xml"));
        var model = new Application().OpenDocumentFile(Path.Combine(project, "model.xml"));

        // main.config sits in cfg, apart from the model, and its import keys are written with both
        // IMPORT and import.
        var main = Write("cfg/main.config", Config("IMPORT:1", "first.config", "import:2", "second.config", "Late", "main"));
        Write("a/b/Support/first.config", Config("K", "first", "Late", "first"));
        Write("cfg/first.config", Config("K", "beside the main file", "Late", "beside the main file"));
        Write("a/Support/second.config", Config("K", "second", "IMPORT:3", "third.config"));
        Write("cfg/third.config", Config("Deep", "third"));
        var fallback = Write("cfg/fallback.config", Config("From", "admin"));
        // The admin file names the support folder and the project parameter that holds the main
        // file, and its ConfigKey_MCP entry points to fallback.config.
        File.WriteAllText(admin, Config(AppSettings.ConfigKey_ProjectSupportDirectory, "Support", AppSettings.ConfigKey_ProjectParameterForMCP, "Client Name", AppSettings.ConfigKey_MCP, fallback));
        try
        {
            Tx(model, () => model.ProjectInformation.LookupParameter("Client Name").Set(main));
            AppSettings.LoadConfiguration(model);
            Assert.Equal((main, "Support"), (AppSettings.MainPath, AppSettings.SupportPath));
            // imports overwrite keys listed after them, a later import wins, imports nest
            Assert.Equal(("second", "first", "third"), (AppSettings.GetConfigValue("K"), AppSettings.GetConfigValue("Late"), AppSettings.GetConfigValue("Deep")));

            Tx(model, () => model.ProjectInformation.LookupParameter("Client Name").Set(""));
            // With the parameter empty, the fallback named in the admin file becomes the main
            // file, and keys from the earlier load, such as K, are gone.
            AppSettings.LoadConfiguration(model);
            Assert.Equal((fallback, "admin", null), (AppSettings.MainPath, AppSettings.GetConfigValue("From"), AppSettings.GetConfigValue("K")));

            File.WriteAllText(fallback, Config("IMPORT:x", "missing.config"));
            // An import that no search can find makes loading throw.
            Assert.Throws<ConfigurationErrorsException>(() => AppSettings.LoadConfiguration(model));
        }
        finally
        {
            // The admin file lies outside the temporary folder, so it is deleted here, and later
            // runs start without it.
            File.Delete(admin);
        }
    }

    [Fact]
    public void ValueStrings_TokenPartsQuotedTextAndLoneBraces()
    {
        // A third part after the parameter name is ignored for project tokens but rejected for
        // date tokens, and a project token with no name throws.
        Assert.Equal("2026-001", ValueStringParser.Eval("[project:Number:x]", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[date:JJJJ:x]", doc));
        Assert.Throws<ConfigurationErrorsException>(() => ValueStringParser.Eval("[project]", doc));
        // double-quoted text is not scanned for functions; a } with no { stays as text
        Assert.Equal("{x},", ValueStringParser.Eval("{LEFT(\"{x},y\",4)}", doc));
        Assert.Equal("a}bA", ValueStringParser.Eval("a}b{LEFT(ABC,1)}", doc));
        // a nested function's quoted value stays inside its outer function
        Assert.Equal("00_001", ValueStringParser.Eval("{LEFT({RIGHT([project:Number],3)},2)}_{RIGHT([project:Number],3)}", doc));
        Assert.Equal("001_00", ValueStringParser.Eval("{RIGHT([project:Number],3)}_{LEFT({RIGHT([project:Number],3)},2)}", doc));
    }
}
