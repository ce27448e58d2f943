/*
 * Exercises the 2D geometry library through xUnit facts that build small shapes and check exact
 * areas, containment, offsets, boolean results, curve fitting, translation and drawing. P pairs a
 * flat list of coordinates into points, Sq lists a rectangle's corners in the outer winding, B
 * wraps shapes into a Boundary, and WithHole reverses an inner square so that it counts as a hole.
 * Most facts build fresh shapes, while L is one static instance shared by several facts.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Wellalor.Geometry;
using Wellalor.Geometry.Enums;
using Xunit;

public class GeometryTests
{
    // Polygons are outer (positive) when clockwise with y up, the default winding order.
    static Polygon P(params double[] c)
    {
        List<PointXY> points = new List<PointXY>();
        // Coordinates are read in x,y pairs, so an odd count makes c[i + 1] throw
        // IndexOutOfRangeException.
        for (int i = 0; i < c.Length; i += 2) points.Add(new PointXY(c[i], c[i + 1]));
        return new Polygon(points);
    }

    /// <summary>
    /// Corners run (x0,y0), (x0,y1), (x1,y1), (x1,y0), up the left side first, which is clockwise
    /// when x0 &lt; x1 and y0 &lt; y1, so squares built here are outer outlines.
    /// </summary>
    static Polygon Sq(double x0, double y0, double x1, double y1) => P(x0, y0, x0, y1, x1, y1, x1, y0);

    static Boundary B(params CurvePolygon[] polygons) => new Boundary(polygons);

    static Boundary WithHole()
    {
        Polygon hole = Sq(4, 4, 6, 6);
        // Reversing the inner square makes its order counterclockwise, which marks it as a hole;
        // the ring then has area 100 - 4 = 96.
        hole.Reverse();
        return B(Sq(0, 0, 10, 10), hole);
    }

    /// <summary>
    /// A 4 x 2 base plus a 2 x 2 upright on its left, area 8 + 4 = 12; the corner at (2,2) is its
    /// one reflex corner.
    /// </summary>
    static readonly Polygon L = P(0, 0, 0, 4, 2, 4, 2, 2, 4, 2, 4, 0);

    [Fact]
    public void AreaOfConcaveOutlineAndHole()
    {
        Assert.Equal(12, L.GetArea());
        Assert.Equal(96, WithHole().GetArea());
        // A parallelogram is no rectangle: its pieces keep its area of 6.
        Assert.Equal(6, P(0, 0, 1, 2, 4, 2, 3, 0).Fractionalise().Sum(p => p.GetArea()), 6);
        // An empty Boundary triangulates to an empty sequence rather than throwing.
        Assert.Empty(B().Triangulate());
    }

    [Fact]
    public void OffsetMovesOuterAndHoleOutlines()
    {
        // Offsetting by 1 moves the outer square out to -1..11 (144) and shrinks the 2 x 2 hole to
        // nothing; by -1 the outer square becomes 1..9 (64) and the hole 3..7 (16), giving 64 - 16
        // = 48.
        Assert.Equal(144, WithHole().Offset(1).GetArea());
        Assert.Equal(48, WithHole().Offset(-1).GetArea());
        // The offset L keeps sharp corners: (-1,-1), (5,-1), (5,3), (3,3), (3,5), (-1,5), area 24
        // + 8 = 32.
        Assert.Equal(32, B(L).Offset(1).GetArea());
        // Narrower than one unit: 4 x 0.5 grows to 4.2 x 0.7.
        Assert.Equal(2.94, B(Sq(0, 0, 4, 0.5)).Offset(0.1).GetArea(), 6);
    }

    [Fact]
    public void ContainsPointLeavesHolesOut()
    {
        Boundary b = WithHole();
        // ContainsPoint answers 1 inside the material, -1 outside it or inside a hole, and 0 on an
        // edge; (4,5) lies on the hole's left side.
        Assert.Equal(1, b.ContainsPoint(new PointXY(1, 1)));
        Assert.Equal(-1, b.ContainsPoint(new PointXY(5, 5)));
        Assert.Equal(-1, b.ContainsPoint(new PointXY(20, 1)));
        Assert.Equal(0, b.ContainsPoint(new PointXY(4, 5)));
    }

    [Fact]
    public void ContainsPointWhenTheRayMeetsAVertexOrRunsAlongAnEdge()
    {
        // The line y = 1 passes through the diamond's vertices (0,1) and (2,1), and y = 2 runs
        // along the L's edge from (2,2) to (4,2), so each case meets a vertex or an edge instead
        // of crossing edges cleanly.
        Polygon diamond = P(0, 1, 1, 2, 2, 1, 1, 0);
        Assert.Equal(1, diamond.ContainsPoint(new PointXY(0.5, 1)));
        Assert.Equal(-1, diamond.ContainsPoint(new PointXY(-1, 1)));
        Assert.Equal(1, L.ContainsPoint(new PointXY(1, 2)));
        Assert.Equal(-1, L.ContainsPoint(new PointXY(-1, 2)));
    }

    [Fact]
    public void NormalizeJoinsStraightRuns()
    {
        // The closing run from (2,0) through (1,0) back to (0,0) is one straight line split in
        // two, so five segments become the square's four sides.
        Polygon p = P(0, 0, 0, 2, 2, 2, 2, 0, 1, 0);
        p.Normalize();
        Assert.Equal(4, p.Segments.Count);
        // The last run continues into the first segment.
        PointXY[] pts = { new PointXY(1, 0), new PointXY(2, 0), new PointXY(2, 2), new PointXY(0, 2), new PointXY(0, 0), new PointXY(0.5, 0), new PointXY(1, 0) };
        // The last two lines, (0,0) to (0.5,0) to (1,0), lie on one line; normalising leaves five
        // segments, and the loop must still close from the end of the last back to the start of
        // the first.
        CurvePolygon c = new CurvePolygon(Enumerable.Range(0, 6).Select(i => (Curve)new Line(pts[i], pts[i + 1])).ToList());
        c.Normalize();
        Assert.Equal(5, c.Segments.Count);
        Assert.Equal(c.Segments[0].StartPoint, c.Segments[4].EndPoint);
    }

    [Fact]
    public void PointInsideFromAReflexCorner()
    {
        // The corner at (2,2) turns into the shape, and the point found from it must still land
        // strictly inside the L.
        Polygon p = P(2, 4, 2, 2, 4, 2, 4, 0, 0, 0, 0, 4);
        Assert.Equal(1, p.ContainsPoint(B(p).GetPointInside()));
    }

    [Fact]
    public void SelfIntersectionIsFoundAndSplitOff()
    {
        // The spike from x = 1 to 3 rises to y = 5 and crosses the top edge y = 4 at (1,4) and
        // (3,4); splitting there leaves two polygons whose total area is 8.
        Polygon p = P(0, 0, 0, 4, 4, 4, 4, 0, 3, 0, 3, 5, 1, 5, 1, 0);
        Assert.True(B(p).IsSelfIntersect());
        Assert.False(B(L).IsSelfIntersect());
        Boundary r = GeomUtil.RemoveSelfIntersection(p);
        Assert.Equal(2, r.Polygons.Count);
        Assert.Equal(8, r.GetArea());
    }

    [Fact]
    public void CrossingsOfTwoOutlines()
    {
        Boundary a = B(Sq(0, 0, 2, 2)), b = B(Sq(1, 1, 3, 3));
        // Both boundaries are passed by ref, and each Crossing is also a PointXY, so the cast lets
        // the two corner crossings (1,2) and (2,1) be compared after sorting by X.
        List<Crossing> crossings = GeomUtil.GetCrossings(ref a, ref b);
        Assert.Equal(new[] { new PointXY(1, 2), new PointXY(2, 1) }, crossings.Cast<PointXY>().OrderBy(c => c.X));
    }

    [Fact]
    public void BooleanOperations()
    {
        // The two 2 x 2 squares overlap in a 1 x 1 square: intersection 1, union 4 + 4 - 1 = 7,
        // exclusion 7 - 1 = 6.
        Assert.Equal(1, GeomUtil.GetIntersection(B(Sq(0, 0, 2, 2)), B(Sq(1, 1, 3, 3))).GetArea());
        Assert.Equal(7, GeomUtil.GetIntersection(B(Sq(0, 0, 2, 2)), B(Sq(1, 1, 3, 3)), BooleanOperator.Union).GetArea());
        Assert.Equal(6, GeomUtil.GetIntersection(B(Sq(0, 0, 2, 2)), B(Sq(1, 1, 3, 3)), BooleanOperator.Exclusion).GetArea());
    }

    [Fact]
    public void OutlinesThatDoNotCrossAreKeptByWhereTheyLie()
    {
        // With no crossings, the result depends on where one outline lies in the other. A square
        // inside the hole gives null, a square in the ring's material keeps its area of 1, and two
        // disjoint squares unite to an area of 2.
        Assert.Null(GeomUtil.GetIntersection(WithHole(), B(Sq(4.5, 4.5, 5.5, 5.5))));
        Assert.Equal(1, GeomUtil.GetIntersection(WithHole(), B(Sq(1, 1, 2, 2))).GetArea());
        Assert.Equal(2, GeomUtil.GetIntersection(B(Sq(0, 0, 1, 1)), B(Sq(2, 2, 3, 3)), BooleanOperator.Union).GetArea());
    }

    [Fact]
    public void PointsOnASlantedLineMakeALine()
    {
        // (0,0), (1,1) and (3,3) are collinear, so one Line fits them; moving the middle point to
        // (1,2) leaves a Polyline.
        Assert.IsType<Line>(GeomUtil.GetCurveFromPoints(new List<PointXY> { new PointXY(0, 0), new PointXY(1, 1), new PointXY(3, 3) }));
        Assert.IsType<Polyline>(GeomUtil.GetCurveFromPoints(new List<PointXY> { new PointXY(0, 0), new PointXY(1, 2), new PointXY(3, 3) }));
    }

    [Fact]
    public void ManyPointsOnACircleMakeAnArcThatFindsItsPoints()
    {
        // Eleven points running clockwise from (1,0) through (0,-1) to (-1,0).
        List<PointXY> points = Enumerable.Range(0, 11).Select(i => new PointXY(System.Math.Cos(-i * System.Math.PI / 10), System.Math.Sin(-i * System.Math.PI / 10))).ToList();
        // The arc covers the lower half circle, so (0,-1) lies on it, while (0,1), on the same
        // circle but off the arc, does not.
        Arc arc = Assert.IsType<Arc>(GeomUtil.GetCurveFromPoints(points));
        Assert.True(arc.IsPointInBuffer(new PointXY(0, -1), 0.01));
        Assert.False(arc.IsPointInBuffer(new PointXY(0, 1), 0.01));
        // Pulling the second point 0.1 off the circle means the points no longer fit an arc.
        points[1] = new PointXY(points[1].X, points[1].Y - 0.1);
        Assert.IsType<Polyline>(GeomUtil.GetCurveFromPoints(points));
    }

    [Fact]
    public void TranslateMovesEachShapeOnce()
    {
        Polygon rect = P(0, 0, 4, 0, 4, 3, 0, 3);
        rect.Translate(1, 0);
        // After a shift of 1 the start X values 0, 4, 4, 0 become 1, 5, 5, 1; the bounding box
        // follows, and the area stays 4 x 3.
        Assert.Equal(new[] { 1.0, 5, 5, 1 }, rect.Segments.Select(s => s.StartPoint.X));
        Assert.Equal(new[] { 1.0, 5 }, new[] { rect.BoundingBox.MinPoint.X, rect.BoundingBox.MaxPoint.X });
        Assert.Equal(12, rect.GetArea());

        // Four lines sharing their corner objects, one line to the next.
        PointXY[] c = { new PointXY(0, 0), new PointXY(0, 4), new PointXY(4, 4), new PointXY(4, 0) };
        // Each corner object is the end of one line and the start of the next, so moving it once
        // per line endpoint would shift it twice; X values of 10, 10, 14, 14 show a single shift
        // of 10.
        CurvePolygon square = new CurvePolygon(Enumerable.Range(0, 4).Select(i => (Curve)new Line(c[i], c[(i + 1) % 4])).ToList());
        square.Translate(10, 0);
        Assert.Equal(new[] { 10.0, 10, 14, 14 }, c.Select(p => p.X));
        Assert.Equal(1, square.ContainsPoint(new PointXY(12, 2)));
        Assert.Equal(-1, square.ContainsPoint(new PointXY(2, 2)));

        Arc upper = new Arc(new PointXY(-1, 0), new PointXY(1, 0), new PointXY(0, 1));
        // Two half-circle arcs of radius 1 about the origin close a loop that Create returns as a
        // Circle.
        Circle circle = Assert.IsType<Circle>(CurvePolygon.Create(new List<Curve> { upper, new Arc(new PointXY(1, 0), new PointXY(-1, 0), new PointXY(0, -1)) }));
        circle.Translate(5, 0);
        Assert.Equal(new PointXY(5, 0), circle.Center);
        Assert.Equal(1, circle.ContainsPoint(new PointXY(5, 0)));
        // The arc passed in moves with the circle, so its ends (-1,0) and (1,0) become (4,0) and
        // (6,0).
        Assert.Equal(new PointXY(4, 0), upper.StartPoint);
        Assert.Equal(new PointXY(6, 0), upper.EndPoint);
        // Translating a Boundary moves the shapes it holds, taking the centre from (5,0) to (6,0).
        B(circle).Translate(1, 0);
        Assert.Equal(new PointXY(6, 0), circle.Center);

        Polyline polyline = new Polyline(new List<PointXY> { new PointXY(0, 0), new PointXY(1, 1), new PointXY(2, 0) });
        polyline.Translate(1, 0);
        // Both the polyline's points and its bounding box shift by 1.
        Assert.Equal(new[] { 1.0, 2, 3 }, polyline.Points.Select(p => p.X));
        Assert.Equal(new[] { 1.0, 3 }, new[] { polyline.BoundingBox.MinPoint.X, polyline.BoundingBox.MaxPoint.X });
    }

    [Fact]
    public void CircleSegmentFormulaComesToItsArea()
    {
        // A quarter circle of radius 2 from (2,0) to (0,2): the sector area π·4/4 = π minus the
        // triangle 2·2/2 = 2 leaves about 1.1416.
        CircleSegment segment = new CircleSegment(new Arc(new PointXY(2, 0), new PointXY(0, 2), new PointXY(System.Math.Sqrt(2), System.Math.Sqrt(2))));
        Assert.Equal(1.1416, segment.GetArea(), 4);
        // The formula text ends the same way whether it is asked of the segment or of a Boundary
        // holding it.
        Assert.EndsWith(" / 2", segment.GetAreaFormula());
        Assert.EndsWith(" / 2", B(segment).GetAreaFormula());
    }

    [Fact]
    public void BoundaryDrawsItsOutline()
    {
        using (Bitmap bmp = new Bitmap(20, 20, System.Drawing.Imaging.PixelFormat.Format32bppArgb))
        using (Graphics g = Graphics.FromImage(bmp))
        {
            // The square's left edge runs through pixel (5,10) and must be drawn in the boundary's
            // colour, while the centre pixel (10,10) keeps alpha 0, so only the outline is drawn,
            // with no fill.
            Boundary b = B(Sq(5, 5, 15, 15));
            b.Color = Color.Red;
            b.OnPaint(g);
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(5, 10).ToArgb());
            Assert.Equal(0, bmp.GetPixel(10, 10).A);
        }
    }
}
