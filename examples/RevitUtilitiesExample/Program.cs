// Runs the RevitUtilities jobs on a model file opened with the Revit stand-in and prints what they give.
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Wellalor.RevitUtilities;
using Wellalor.RevitUtilities.Configuration;
using Wellalor.RevitUtilities.Extensions;

static class Program
{
    static int Main(string[] args)
    {
        var path = args.Length > 0 ? args[0] : Path.Combine(AppContext.BaseDirectory, "Sample.model.xml");
        var doc = new Application().OpenDocumentFile(path);
        Console.WriteLine($"Model: {doc.PathName}");

        // Element filters
        var walls = ElementFilterHelper.GetElementsByType(doc, typeof(Wall), false);
        Console.WriteLine($"Walls: {string.Join(", ", walls.Select(Describe))}");
        var wallTypes = ElementFilterHelper.GetElementsByCategory(doc, BuiltInCategory.OST_Walls, true);
        Console.WriteLine($"Wall types: {string.Join(", ", wallTypes.Select(Describe))}");
        // Keeps elements of any category whose Mark parameter begins with "D", so doors are listed
        // only when their marks follow that pattern.
        var doors = new FilteredElementCollector(doc).WherePasses(
            ElementFilterHelper.CreateSimpleParameterFilter(BuiltInParameter.ALL_MODEL_MARK, "D", new FilterStringBeginsWith())).ToList();
        Console.WriteLine($"Marks beginning with D: {string.Join(", ", doors.Select(Describe))}");

        // Joined walls
        foreach (Wall wall in walls)
        {
            var joined = WallUtil.GetJoinedWalls(null, wall);
            // An empty result prints "none" rather than an empty list.
            Console.WriteLine($"Joined to wall {wall.Id}: {(joined.Count == 0 ? "none" : string.Join(", ", joined.Select(w => w.Id.ToString())))}");
        }

        // Face outlines as Wellalor.Geometry boundaries
        foreach (var room in ElementFilterHelper.GetElementsByType(doc, typeof(SpatialElement), false).OfType<Room>())
        {
            // A face counts as the top one when its normal's Z part exceeds 0.5, which means it
            // points within 60 degrees of straight up. The first such planar face is taken.
            var top = GeomUtil.GetFaces(room).OfType<PlanarFace>().FirstOrDefault(f => f.FaceNormal.Z > 0.5);
            // Rooms without an upward planar face are skipped and print nothing.
            if (top == null) continue;
            // Asks for the outline in metres, which is what lets the area below be printed as
            // square metres.
            var outline = GeomUtil.GetBoundaryFromFace(top, UnitTypeId.Meters);
            Console.WriteLine($"Room {room.Name}: top face outline area {outline.GetArea():0.00} m²");
        }

        // Data stored on an element and in the document
        var wallNote = new SchemaData("WallNote", new Guid("5a1f0c3e-1b2d-4c8e-9f00-00000000e001"));
        // Each note has its own schema name and GUID. Values are read back by the GUID alone, so
        // the two GUIDs must stay distinct.
        var projectNote = new SchemaData("ProjectNote", new Guid("5a1f0c3e-1b2d-4c8e-9f00-00000000e002"));
        var first = walls.FirstOrDefault();
        // Both writes add extensible-storage data to the model, which needs a started transaction.
        // The reads below run after Commit and open none.
        using (var t = new Transaction(doc, "Store notes"))
        {
            t.Start();
            // With no walls in the model, first is null and only the document note is written,
            // reading "0 walls".
            first?.SetData(wallNote, "checked by the example");
            doc.SetData(projectNote, $"{walls.Count} walls");
            t.Commit();
        }
        // Guarded again, so a model without walls prints no wall line.
        if (first != null) Console.WriteLine($"Data on wall {first.Id}: {first.GetData(wallNote.Guid)}");
        Console.WriteLine($"Data in the document: {doc.GetData(projectNote.Guid)}");

        // A .config value parsed against the document
        AppSettings.LoadConfiguration(doc);
        var raw = AppSettings.GetConfigValue("ReportName");
        Console.WriteLine($"Config {Path.GetFileName(AppSettings.MainPath)}: ReportName = {raw}");
        // Prints what ValueStringParser.Eval makes of the raw value for this document, next to the
        // raw value above.
        Console.WriteLine($"  parsed: {ValueStringParser.Eval(raw, doc)}");
        return 0;
    }

    /// <summary>
    /// TrimEnd drops the space left by an empty name, so an unnamed element prints as just its id.
    /// </summary>
    static string Describe(Element e) => $"{e.Id} {e.Name}".TrimEnd();
}
