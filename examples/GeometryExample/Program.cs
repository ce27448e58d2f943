// Reads boundaries (outlines with holes), points and offset distances from a small text file and prints what the
// Wellalor.Geometry jobs give: area, self-intersection, offset, contains-point, and for each pair of boundaries
// their crossings, intersection, union and exclusion.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Wellalor.Geometry;
using Wellalor.Geometry.Enums;

static class Program
{
    static int Main(string[] args)
    {
        var path = args.Length > 0 ? args[0] : Path.Combine(AppContext.BaseDirectory, "Shapes.txt");
        var shapes = new List<(string Name, string Text)>();
        var points = new List<PointXY>();
        var offsets = new List<double>();
        foreach (var line in File.ReadAllLines(path).Select(l => l.Trim()).Where(l => l.Length > 0 && !l.StartsWith("#")))
        {
            var key = line.Substring(0, line.IndexOf(':')).Trim();
            var rest = line.Substring(line.IndexOf(':') + 1);
            if (key == "points") points.AddRange(ParsePoints(rest));
            else if (key == "offset") offsets.AddRange(rest.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(Num));
            else shapes.Add((key, rest));
        }

        // Each boundary on its own (built anew for each job, as some jobs change the polygons they are given)
        foreach (var (name, text) in shapes)
        {
            var b = Build(text);
            Console.WriteLine($"{name}: {Describe(b)}");
            Console.WriteLine($"  area {b.GetArea()} = {b.GetAreaFormula()}, self-intersecting {b.IsSelfIntersect()}");
            foreach (var d in offsets) Console.WriteLine($"  offset {d}: {Describe(Build(text).Offset(d))}");
            foreach (var p in points) Console.WriteLine($"  contains {p}: {new[] { "outside", "on the outline", "inside" }[b.ContainsPoint(p) + 1]}");
        }

        // Each pair of boundaries
        for (int i = 0; i < shapes.Count; i++)
            for (int j = i + 1; j < shapes.Count; j++)
            {
                var (n1, t1) = shapes[i];
                var (n2, t2) = shapes[j];
                Boundary b1 = Build(t1), b2 = Build(t2);
                Console.WriteLine($"{n1} and {n2}: crossings {string.Join(" ", GeomUtil.GetCrossings(ref b1, ref b2).Select(c => $"({c.X},{c.Y})"))}");
                foreach (BooleanOperator op in Enum.GetValues(typeof(BooleanOperator)))
                    Console.WriteLine($"  {op}: {Describe(GeomUtil.GetIntersection(Build(t1), Build(t2), op))}");
            }
        return 0;
    }

    static double Num(string s) => double.Parse(s, System.Globalization.CultureInfo.InvariantCulture);

    static IEnumerable<PointXY> ParsePoints(string text) =>
        text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(p => p.Split(',')).Select(p => new PointXY(Num(p[0]), Num(p[1])));

    // The first outline of the text is the outer one, the others are holes: each is turned to the winding order that says so.
    static Boundary Build(string text)
    {
        var polygons = text.Split('|').Select(t => new Polygon(ParsePoints(t).ToList())).ToList();
        for (int k = 0; k < polygons.Count; k++)
            if ((polygons[k].RotateDirection > 0) != (k == 0)) polygons[k].Reverse();
        return new Boundary(polygons.Cast<CurvePolygon>().ToList());
    }

    static string Describe(Boundary b) => b == null ? "empty" :
        $"area {b.GetArea()}; " + string.Join("; ", b.Polygons.Select(p =>
            (p.RotateDirection > 0 ? "outline " : "hole ") + string.Join(" ", p.Segments.Select(s => $"({s.StartPoint.X},{s.StartPoint.Y})"))));
}
