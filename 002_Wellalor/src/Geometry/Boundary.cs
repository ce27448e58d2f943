/*
 * Keeps a region made of curve polygons and answers queries about it: a point inside, point
 * containment, net area, offsets, an area formula and painting. Polygons with a positive
 * RotateDirection act as outer outlines and negative ones as holes. AddPolygon, Reverse and
 * Normalize all end in the private Update, which recomputes the bounding box, the absolute signed
 * area and a self-intersection flag. GetArea and IsSelfIntersect only read those cached values.
 * Offset offsets each polygon, merges the pieces through GeomUtil Boolean operations and
 * normalizes the result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Drawing2D;
using Color = System.Drawing.Color;
using Wellalor.Geometry.Enums;

namespace Wellalor.Geometry
{
    public class Boundary : Geometry
    {
        /// <summary>
        /// The constructor copies the given collection into this list, but the polygon objects
        /// themselves are still shared with the caller. Polygons hands out this list, so edits made
        /// through it skip Update.
        /// </summary>
        private List<CurvePolygon> _polygons;
        private bool _filled;
        private Color _fillColor;
        private double _area;
        private bool _selfIntersect;

        public Boundary(ICollection<CurvePolygon> polygons)
        {
            if (polygons == null)
            {
                throw new ArgumentException("Invalid Parameter");
            }

            // Copies the references into a fresh list, so adding to or removing from the caller's
            // collection later doesn't change this boundary.
            _polygons = new List<CurvePolygon>(polygons);
            _filled = false;
            _fillColor = Color.FromArgb(139, 141, 244);
            _selfIntersect = false;

            // Update returns at once for an empty list, so a boundary built empty has area 0 and
            // no bounding box set by this class.
            Update();
        }

        public Boundary() : this(new List<CurvePolygon>()) { }

        public bool Filled
        {
            get { return _filled; }
            set { _filled = value; }
        }

        public Color FillColor
        {
            get { return _fillColor; }
            set { _fillColor = value; }
        }

        public List<CurvePolygon> Polygons
        {
            get { return _polygons; }
        }

        /// <summary>
        /// Empties the list only; the cached area, flag and bounding box stay as they were until
        /// the next Update.
        /// </summary>
        public void Clear()
        {
            _polygons.Clear();
        }

        /// <summary>
        /// Shoots a ray from segment 0's end point of the first polygon, turned away from segment
        /// 1's direction, and returns the midpoint between that corner and the nearest point where
        /// the ray meets any segment. Returns null when there are no polygons, when the first
        /// polygon has fewer than three segments, or when the ray hits nothing.
        /// </summary>
        public PointXY GetPointInside()
        {
            if (_polygons.Count == 0) return null;
            if (_polygons[0].Segments.Count < 3) return null;

            // The turning angle between the first two segments; its sign together with the global
            // winding order decides how far the ray is rotated.
            double angle = _polygons[0].Segments[0].GetRotationAngle(_polygons[0].Segments[1]);
            double offsetangle = 0;
            // When the winding is clockwise exactly when the angle is positive, the ray turns back
            // by half the angle (90 gives -45). Otherwise it turns by half the supplement with the
            // angle's sign (90 gives 45, 60 gives 60).
            if (!((Geometry.WindingOrder == WindingOrder.Clockwise) ^ (angle > 0)))
            {
                offsetangle = -Math.Sign(angle) * Math.Abs(angle) / 2;
            }
            else
            {
                offsetangle = (Math.Sign(angle) * (180 - Math.Abs(angle))) / 2;
            }

            Ray ray = new Ray(_polygons[0].Segments[0].EndPoint, _polygons[0].Segments[1].GetDirection().Rotate(offsetangle));

            PointXY crossPoint = null;
            foreach (CurvePolygon polygon in _polygons)
            {
                // Only Polygon outlines are accepted, and each segment is cast to Line, so any
                // other segment type makes the cast throw.
                if (!(polygon is Polygon))
                {
                    throw new InvalidOperationException("GetPointInside supports only polygons");
                }
                Polygon polygon1 = (Polygon)polygon;
                foreach (Curve segment in polygon1.Segments)
                {
                    PointXY point = ray.Intersect((Line)segment);
                    if (point == null)
                    {
                        continue;
                    }
                    // Skips hits exactly at the ray start, such as the segments meeting at the
                    // corner itself; the comparison has no tolerance.
                    if (point.Distance(ray.StartPoint) == 0)
                    {
                        continue;
                    }
                    if (crossPoint == null)
                    {
                        crossPoint = point;
                        continue;
                    }

                    // Keeps the nearest hit over all polygons, holes included, so the midpoint
                    // lies before the first outline the ray reaches.
                    if (point.Distance(ray.StartPoint) < crossPoint.Distance(ray.StartPoint))
                    {
                        crossPoint = point;
                    }
                }
            }

            if (crossPoint != null)
            {
                // The midpoint avoids both the corner and the crossing, which lie on outlines
                // themselves.
                return new Line(ray.StartPoint, crossPoint).GetMiddlePoint();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Returns 0 as soon as any polygon puts the point on its outline. Otherwise returns 1 when
        /// the point lies in more outer polygons than holes, or in no hole of a boundary with no
        /// outer polygon (an empty boundary included), and -1 otherwise.
        /// </summary>
        public int ContainsPoint(PointXY point)
        {
            // positive counts outer polygons (RotateDirection > 0) with a positive result,
            // negative counts all outer polygons, and equal counts holes (RotateDirection < 0)
            // with a negative result.
            int positive = 0;
            int negative = 0;
            int equal = 0;

            foreach (CurvePolygon polygon in _polygons)
            {
                int result = polygon.ContainsPoint(point);
                if (result == 0)
                {
                    return 0;
                }

                if (polygon.RotateDirection > 0)
                {
                    negative++;
                }
                if ((polygon.RotateDirection > 0) & (result > 0))
                {
                    positive++;
                }
                else if ((polygon.RotateDirection < 0) & (result < 0))
                {
                    equal++;
                }
            }

            // Example: an outer polygon with a positive result plus a hole with a negative result
            // give positive 1, equal 1 and negative 1. Since 1 - 1 is not above 0 and negative is
            // not 0, the result is -1; without the hole it is 1.
            if ((((positive - equal) > 0) | ((negative == 0) & (equal == 0))) == true)
            {
                return 1;
            }
            else
            {
                return -1;
            }
        }

        /// <summary>
        /// Returns the value cached by the last Update; nothing is recomputed here.
        /// </summary>
        public double GetArea()
        {
            return _area;
        }

        public void AddPolygon(CurvePolygon polygon)
        {
            // Polygons without segments are dropped silently; a null polygon throws on the
            // Segments access.
            if (polygon.Segments.Count == 0) return;
            _polygons.Add(polygon);
            // Each call reruns the full Update, including the self-crossing search, so adding n
            // polygons one by one runs it n times.
            Update();
        }

        public void Reverse()
        {
            foreach (CurvePolygon polygon in _polygons)
            {
                polygon.Reverse();
            }
            Update();
        }

        private void Update()
        {
            // An empty list leaves the bounding box, area and self-intersection flag at their
            // earlier values.
            if (_polygons.Count == 0)
                return;

            // Starts from the first polygon's box and unions in the rest; GetRange(1, Count - 1)
            // is empty when there is one polygon.
            _boundingBox = _polygons[0].BoundingBox;
            foreach (CurvePolygon polygon in _polygons.GetRange(1, _polygons.Count - 1))
            {
                _boundingBox = _boundingBox.Union(polygon.BoundingBox);
            }

            _area = 0;
            foreach (CurvePolygon polygon in _polygons)
            {
                // Signed sum: an outer polygon of area 100 with RotateDirection 1 and a hole of
                // area 30 with RotateDirection -1 give 100 - 30 = 70. Math.Abs keeps the result
                // non-negative when the signs are swapped.
                _area = _area + (polygon.GetArea() * polygon.RotateDirection);
            }
            _area = Math.Abs(_area);

            // this cannot be passed by ref, so it goes through two locals; the boundary is tested
            // against itself, and any crossing found sets the flag.
            Boundary boundary1 = this;
            Boundary boundary2 = this;
            _selfIntersect = GeomUtil.GetCrossings(ref boundary1, ref boundary2, BooleanOperator.Intersection).Count > 0;
        }

        /// <summary>
        /// Normalizes each polygon and removes empty ones. A polygon is then kept only if it is
        /// outer and lies in no other outer polygon, or if it is a hole inside some outer polygon.
        /// </summary>
        public void Normalize()
        {
            if (_polygons.Count == 0)
                return;

            foreach (CurvePolygon polygon in _polygons)
            {
                polygon.Normalize();
            }

            _polygons.RemoveAll(it => (it.Segments.Count == 0));

            bool islandPolygon;

            Boundary boundary = new Boundary();

            foreach (CurvePolygon currentPolygon in _polygons)
            {
                islandPolygon = false;
                foreach (CurvePolygon polygon in _polygons)
                {
                    if (polygon == currentPolygon)
                        continue;
                    // Nesting is judged from one sample point, the midpoint of the polygon's first
                    // segment.
                    if ((polygon.RotateDirection > 0) && (polygon.ContainsPoint(currentPolygon.Segments[0].GetMiddlePoint()) > 0))
                    {
                        islandPolygon = true;
                        break;
                    }
                }
                // Outer and not nested: kept. Hole and nested: kept. An outer polygon nested in
                // another outer one, or a hole outside every outer one, is dropped.
                if ((currentPolygon.RotateDirection > 0) ^ islandPolygon)
                    boundary.AddPolygon(currentPolygon);
            }
            // Adopts the temporary boundary's list; the Update below refreshes this boundary's
            // caches.
            _polygons = boundary.Polygons;

            Update();
        }

        /// <summary>
        /// Outer polygons are offset by value. Holes are reversed and offset by -value, so they
        /// move the opposite way. Polygons failing the area checks below are left out.
        /// </summary>
        public Boundary Offset(double value)
        {
            Boundary offsetBoundary = new Boundary();
            foreach (CurvePolygon polygon in _polygons)
            {
                if (!(polygon is Polygon))
                {
                    throw new InvalidOperationException("Offset supports only polygons");
                }
                Polygon polygon1 = (Polygon)polygon;
                if (polygon.RotateDirection > 0)
                {
                    // For a negative value, the outer polygon is offset again at value + 0.0001;
                    // if that gives less area than the offset at value, the polygon is skipped.
                    if ((value < 0) && (polygon1.Offset(value + 0.0001).GetArea() < polygon1.Offset(value).GetArea()))
                        continue;
                    // AddRange bypasses Update on offsetBoundary, so its caches are stale until
                    // Normalize runs Update.
                    offsetBoundary.Polygons.AddRange(polygon1.Offset(value).Polygons);
                }
                else
                {
                    // Reverses the hole in place so it is offset as an outer outline, then
                    // reverses it back; these two calls must stay paired or the caller's polygon
                    // stays flipped.
                    polygon1.Reverse();
                    Boundary offset1 = polygon1.Offset(-value);
                    Boundary offset2 = polygon1.Offset(-value + 0.0001);
                    polygon1.Reverse();
                    // Mirror of the outer check: for a positive value, the hole is skipped when
                    // offsetting at -value + 0.0001 yields less area than at -value.
                    if ((value > 0) && (offset2.GetArea() < offset1.GetArea()))
                        continue;
                    // Turns the offset result back into hole orientation before it is added.
                    offset1.Reverse();
                    offsetBoundary.Polygons.AddRange(offset1.Polygons);
                }
            }

            // The first outer outline seeds the result. Every other outer outline is merged in
            // with Union, and only after that is each hole applied with Intersection. Without an
            // outer outline, the collected outlines are kept as they are.
            Polygon maxPolygon = (Polygon)offsetBoundary.Polygons.FirstOrDefault(it => it.RotateDirection > 0);
            if (maxPolygon != null)
            {
                Boundary boundary = new Boundary();

                boundary.AddPolygon(maxPolygon);
                foreach (Polygon polygon in offsetBoundary.Polygons)
                {
                    if (polygon == maxPolygon)
                        continue;
                    Boundary boundary1 = new Boundary();
                    boundary1.AddPolygon(polygon);
                    if (polygon.RotateDirection > 0)
                    {
                        boundary = GeomUtil.GetIntersection(boundary, boundary1, BooleanOperator.Union);
                    }
                }

                foreach (Polygon polygon in offsetBoundary.Polygons)
                {
                    Boundary boundary1 = new Boundary();
                    boundary1.AddPolygon(polygon);
                    if (polygon.RotateDirection < 0)
                    {
                        boundary = GeomUtil.GetIntersection(boundary, boundary1, BooleanOperator.Intersection);
                    }
                }

                offsetBoundary = boundary;
            }

            // Normalize removes nesting leftovers and runs Update, so the returned area, box and
            // flag match its polygons.
            offsetBoundary.Normalize();
            return offsetBoundary;
        }


        /// <summary>
        /// Reads the flag cached by the last Update.
        /// </summary>
        public bool IsSelfIntersect()
        {
            return _selfIntersect;
        }

        /// <summary>
        /// Moves each polygon and the cached box in place rather than rerunning Update; translation
        /// doesn't change the area or the self-crossing state.
        /// </summary>
        public override void Translate(double dx, double dy)
        {
            foreach (CurvePolygon polygon in _polygons)
            {
                polygon.Translate(dx, dy);
            }
            _boundingBox.Translate(dx, dy);
        }

        /// <summary>
        /// When Filled is set, builds GDI+ paths so that each outer outline is filled together with
        /// the holes inside it. It then draws every polygon's own outline in this boundary's color.
        /// </summary>
        public override void OnPaint(Graphics g)
        {

            if (_filled)
            {
                // One slot per polygon, indexed like _polygons; only slots of outer polygons
                // receive paths.
                GraphicsPath[] graphicsPaths = new GraphicsPath[_polygons.Count - 1 + 1];

                foreach (CurvePolygon polygon in _polygons)
                {
                    if (polygon.Segments.Count == 0)
                        continue;

                    GraphicsPath path = new GraphicsPath();
                    foreach (Curve segment in polygon.Segments)
                    {
                        if (segment is Line)
                        {
                            PointF startPoint = new PointF((float)segment.StartPoint.X, (float)segment.StartPoint.Y);
                            PointF endPoint = new PointF((float)segment.EndPoint.X, (float)segment.EndPoint.Y);
                            path.AddLine(startPoint, endPoint);
                        }
                        else if (segment is Arc)
                        {
                            Arc arc = (Arc)segment;
                            RectangleF rect = new RectangleF((float)(arc.Center.X - arc.Radius), (float)(arc.Center.Y - arc.Radius), (float)(2 * arc.Radius), (float)(2 * arc.Radius));
                            // AddArc takes the circle's bounding square and angles in degrees.
                            path.AddArc(rect, (float)arc.StartAngle, (float)arc.SweepAngle);
                        }
                        else if (segment is Polyline)
                        {
                            Polyline polyline = (Polyline)segment;
                            List<PointF> points = new List<PointF>();
                            foreach (PointXY pt in polyline.Points)
                            {
                                points.Add(new PointF((float)pt.X, (float)pt.Y));
                            }
                            path.AddLines(points.ToArray());
                        }
                    }
                    if (polygon.RotateDirection > 0)
                    {
                        if (graphicsPaths[_polygons.IndexOf(polygon)] == null)
                            graphicsPaths[_polygons.IndexOf(polygon)] = path;
                        else
                            graphicsPaths[_polygons.IndexOf(polygon)].AddPath(path, false);
                    }
                    else
                    {
                        // A hole is appended to the path of the first outer polygon containing its
                        // first start point. AddPath with false keeps it a separate figure, and
                        // the default alternate fill mode leaves its area unfilled. A hole with no
                        // containing outer polygon is not drawn in this pass.
                        foreach (CurvePolygon polygon1 in _polygons)
                        {
                            if ((polygon1.RotateDirection > 0) && (polygon1.ContainsPoint(polygon.Segments[0].StartPoint) > 0))
                            {
                                if (graphicsPaths[_polygons.IndexOf(polygon1)] == null)
                                    graphicsPaths[_polygons.IndexOf(polygon1)] = path;
                                else
                                    graphicsPaths[_polygons.IndexOf(polygon1)].AddPath(path, false);
                                break;
                            }
                        }
                    }
                }

                // Dividing by the first transform element keeps the stroke near 2 screen units
                // under scaling; a scale of 4 gives a pen width of 0.5.
                Pen pen = new Pen(_color, 2.0f / g.Transform.Elements[0]);
                SolidBrush brush = new SolidBrush(_fillColor);

                foreach (GraphicsPath path in graphicsPaths)
                {
                    if (path != null)
                    {
                        g.DrawPath(pen, path);
                        // The fill is painted after the stroke, so it covers the inner half of the
                        // outline.
                        g.FillPath((System.Drawing.Brush)brush, path);
                        path.Dispose();
                    }
                }
                pen.Dispose();
                brush.Dispose();
            }

            foreach (CurvePolygon polygon in _polygons)
            {
                // Each polygon is drawn with the boundary's color and mass setting; its own color
                // is restored afterwards, while MassShowEnabled stays as set.
                Color oldColor = polygon.Color;
                polygon.MassShowEnabled = this.MassShowEnabled;
                polygon.Color = _color;
                polygon.OnPaint(g);
                polygon.Color = oldColor;
            }
        }

        /// <summary>
        /// Holes are prefixed with " - ", even in first place, and outer polygons after index 0 get
        /// " + "; outer A, hole B and outer C give "A - B + C".
        /// </summary>
        public string GetAreaFormula()
        {
            string formula = string.Empty;
            foreach (CurvePolygon polygon in _polygons)
            {
                if (polygon.RotateDirection < 0)
                {
                    formula = formula + " - ";
                }
                else
                {
                    if (_polygons.IndexOf(polygon) > 0)
                    {
                        formula = formula + " + ";
                    }
                }

                formula = formula + polygon.GetAreaFormula();
            }
            return formula;
        }

        public ICollection<Triangle> Triangulate()
        {
            List<Triangle> triangles = new List<Triangle>();
            if (_polygons.Count == 1 && _polygons[0] is Triangle)
            {
                return triangles;
            }
            foreach (Polygon polygon in _polygons)
            {
                if (!(polygon.RotateDirection > 0 & polygon.Points.Count == 3))
                {
                    continue;
                }
            }

            return triangles;
        }

    }
}
