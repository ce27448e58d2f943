/*
 * Polygon keeps a closed ring of points in _nodes and derives three things from it: the straight
 * edges in _segments, the bounding box and _rotateDirection. Update rebuilds all three, and the
 * constructor, Reverse and Normalize each end with it, so any edit to _nodes needs Update called
 * afterwards. ContainsPoint counts crossings of a ray cast to the right of the query point.
 * GetArea uses Heron's formula or a signed fan of triangles. Offset shifts every edge and joins
 * the shifted edges at their intersections. Fractionalise and SplittWithRay call each other: a
 * polygon that is not a triangle, rectangle or trapezium is cut along a ray, and each piece is
 * normalized and fractionalised again.
 */
namespace Wellalor.Geometry
{
    using Wellalor.Geometry.Enums;
    using System;
    using System.Collections.Generic;
    using System.Drawing;

    /// <summary>
    /// class polygon
    /// </summary>
    public class Polygon : CurvePolygon
    {
        /// <summary>
        /// constructor for class polygon
        /// </summary>
        public Polygon()
        {
        }

        /// <summary>
        /// constructor for class polygon
        /// </summary>
        /// <param name="points">given points to arrange the polygon</param>
        public Polygon(ICollection<PointXY> points)
        {
            // This counts the points as given; repeated points are only removed later by Update.
            if (points == null || points.Count < 3)
            {
                throw new ArgumentException("Invalid Parameter in creating a new polygon");
            }

            // The points go into a new list, so later changes to the caller's collection do not
            // change the ring, but the PointXY objects themselves are shared.
            _nodes = new List<PointXY>(points);
            _segments = new List<Curve>();
            this.Update();
        }

        /// <summary>
        /// overridden method for reverse polygon
        /// </summary>
        public override void Reverse()
        {
            // Update rebuilds the edges in the new order and recomputes _rotateDirection from
            // them.
            _nodes.Reverse();
            this.Update();
        }

        /// <summary>
        /// update polygon
        /// </summary>
        internal override void Update()
        {
            double rotation = 0;
            int i;

            // Segments are rebuilt from scratch on every call. With fewer than three nodes the
            // list stays empty and the bounding box keeps its previous value.
            _segments.Clear();

            if (_nodes.Count >= 3)
            {
                // Drops each node that lies within 0.000001 of an earlier node, measured as the
                // sum of the x and y differences, and keeps the first occurrence. After RemoveAt
                // the next node slides into index i, so i-- makes the loop test that index again.
                // For A, B, A', C with A' on A, A' is removed and C is then checked at index 2.
                for (i = 0; i < _nodes.Count; i++)
                {
                    if (i > 0)
                    {
                        foreach (PointXY pt in _nodes.GetRange(0, i))
                        {
                            if (Math.Abs(pt.X - _nodes[i].X) + Math.Abs(pt.Y - _nodes[i].Y) < 0.000001)
                            {
                                _nodes.RemoveAt(i);
                                i--;
                                break;
                            }
                        }
                    }
                }

                // Edge i runs from node i to node i+1, and the modulo closes the ring: with four
                // nodes, edge 3 runs from node 3 back to node 0. The first edge's box seeds the
                // bounding box and each later box is united into it.
                for (i = 0; i < _nodes.Count; i++)
                {
                    Line templine = new Line(_nodes[i], _nodes[(i + 1) % _nodes.Count]);
                    _segments.Add(templine);

                    if (i == 0)
                    {
                        _boundingBox = templine.BoundingBox;
                    }
                    else
                    {
                        _boundingBox = _boundingBox.Union(templine.BoundingBox);
                    }
                }
            }

            // Sums the turn angle from each edge to the next, wrapping from the last edge to the
            // first. Only the sign of the total is used below.
            for (i = 0; i < _segments.Count; i++)
            {
                rotation += _segments[i].GetRotationAngle(_segments[(i + 1) % _segments.Count]);
            }

            // The XOR flips the sign for the clockwise winding order. A positive total gives 1 and
            // any other total gives -1, and both are swapped when the order is clockwise. With no
            // segments the total is 0, so the result depends only on the winding order.
            if ((rotation > 0) ^ (Geometry.WindingOrder == WindingOrder.Clockwise))
            {
                _rotateDirection = 1;
            }
            else
            {
                _rotateDirection = -1;
            }
        }

        /// <summary>
        /// get nodes of polygon
        /// </summary>
        public List<PointXY> Points { get => _nodes; }

        /// <summary>
        /// contains a point or not
        /// </summary>
        /// <param name="pt">given point</param>
        /// <returns>0 on the boundary, otherwise the side of the point signed by the rotation direction</returns>
        public override int ContainsPoint(PointXY pt)
        {
            // Shifts every node so the query point becomes the origin. The test then follows the
            // positive x axis and counts the edges it crosses.
            List<PointXY> templst = new List<PointXY>();

            foreach (PointXY p in _nodes)
            {
                templst.Add(new PointXY(p.X - pt.X, p.Y - pt.Y));
            }

            int rs = 0;

            // flag marks a point on the boundary; once it is set the loop stops and 0 is returned.
            bool flag = false;

            for (int i = 0; i < templst.Count; i++)
            {
                int j = (i + 1) % templst.Count;

                double x1 = templst[i].X;
                double y1 = templst[i].Y;
                double x2 = templst[j].X;
                double y2 = templst[j].Y;
                // A node at the origin means the point is a vertex.
                if (Math.Abs(x1) + Math.Abs(y1) < 0.000001)
                {
                    flag = true;
                    break;
                }

                // The distances from the origin to both ends add up to the edge length only when
                // the origin lies on the edge. For ends (-2,0) and (3,0): 2 + 3 - 5 = 0.
                double talc = Math.Abs(Math.Sqrt((x1 * x1) + (y1 * y1)) + Math.Sqrt((x2 * x2) + (y2 * y2)) - templst[i].Distance(templst[j]));
                if (talc < 0.000001)
                {
                    flag = true;
                    break;
                }

                // Strictly opposite signs of y mean the edge crosses the x axis between its ends.
                // It counts when that crossing has x greater than zero.
                if (y1 * y2 < 0)
                {
                    // With both ends to the right of the point, the crossing is to the right as
                    // well.
                    if (x1 > 0 & x2 > 0)
                    {
                        rs += 1;
                    }
                    else
                    {
                        // Here one end has x = 0. The crossing is to the right when the other
                        // end's x is positive; with both at zero, the edge passes through the
                        // origin.
                        if (x1 * x2 == 0)
                        {
                            if (x1 + x2 > 0)
                            {
                                rs += 1;
                            }
                            else if ((x1 + x2) == 0)
                            {
                                flag = true;
                                break;
                            }
                        }
                        else if (x1 * x2 < 0)
                        {
                            // Finds x where the edge meets y = 0 by linear interpolation. From
                            // (-1,-1) to (3,1): tempx = -1 - (-1)(4)/2 = 1, which counts.
                            double tempx = x1 - (y1 * (x2 - x1) / (y2 - y1));
                            if (tempx > 0)
                            {
                                rs += 1;
                            }
                            else if (tempx == 0)
                            {
                                flag = true;
                                break;
                            }
                        }
                    }
                }
                else if (y1 * y2 == 0)
                {
                    // One end touches the x axis. Right of the point, a node on the axis counts
                    // once, from the edge that starts at it, when ym, the y of the node before it,
                    // and y2 lie on opposite sides; an edge lying on the axis counts when ym and
                    // yp, the y of the node after it, do.
                    double ym = templst[(i - 1 + templst.Count) % templst.Count].Y;
                    double yp = templst[(i + 2) % templst.Count].Y;
                    if ((x1 > 0) & (((y1 + y2 != 0) & (y1 == 0 & y2 * ym < 0)) | ((y1 + y2 == 0) & (ym * yp < 0))))
                    {
                        rs += 1;
                    }
                    else if ((y1 == 0 & y2 == 0) & (x1 * x2 <= 0))
                    {
                        // An edge lying on the axis whose ends are on both sides of x = 0, or at
                        // it, contains the origin.
                        flag = true;
                        break;
                    }
                }
            }

            // An odd count means inside. Inside gives 1 and outside gives -1 when _rotateDirection
            // is 1, and the reverse when it is -1; the boundary stays 0.
            if (!flag)
            {
                if (rs % 2 == 0)
                {
                    return -1 * _rotateDirection;
                }
                else
                {
                    return 1 * _rotateDirection;
                }
            }

            return 0;
        }

        /// <summary>
        /// get area of polygon
        /// </summary>
        /// <returns>double value</returns>
        public override double GetArea()
        {
            double rs;

            // With fewer than three nodes the area is 0.
            if (_nodes.Count < 3)
            {
                rs = 0;
            }
            else if (_segments.Count == 3)
            {
                // Three edges use Heron's formula: sides 3, 4, 5 give p = 6 and sqrt(6·3·2·1) = 6.
                // Math.Abs stops a nearly flat triangle, whose product can round slightly below
                // zero, from giving NaN.
                double a = _segments[0].Length;
                double b = _segments[1].Length;
                double c = _segments[2].Length;
                double p = (a + b + c) / 2;
                rs = Math.Sqrt(Math.Abs(p * (p - a) * (p - b) * (p - c)));
            }
            else
            {
                // More edges use the signed fan sum from CalculateArea, which can be negative, so
                // its absolute value is taken.
                rs = Math.Abs(this.CalculateArea());
            }

            // Every result is rounded to Geometry.MassPercision decimal places.
            return Math.Round(rs, Geometry.MassPercision);
        }

        /// <summary>
        /// normalize polygon
        /// </summary>
        public override void Normalize()
        {
            // Collects the end point of each edge that is shorter than 0.000001 or makes no turn
            // into the next edge. This drops repeated points and the middle points of straight
            // runs. The foreach casts every segment to Line.
            List<PointXY> temp = new List<PointXY>();

            foreach (Line l in _segments)
            {
                if (l != null)
                {
                    if (l.Length < 0.000001)
                    {
                        temp.Add(l.EndPoint);
                    }
                    else
                    {
                        // IndexOf finds the first matching edge, and the edge after it is taken,
                        // wrapping to the first.
                        Line l2 = (Line)_segments[(_segments.IndexOf(l) + 1) % _segments.Count];
                        if (l2 != null)
                        {
                            if (Math.Abs(l.GetRotationAngle(l2)) < 0.000001)
                            {
                                temp.Add(l.EndPoint);
                            }
                        }
                    }
                }
            }

            foreach (PointXY p in temp)
            {
                // Remove deletes only the first node matching each collected point. Update then
                // rebuilds the edges from the nodes that remain.
                _nodes.Remove(p);
            }

            Update();
        }

        /// <summary>
        /// fractionalized polygon into small polygons
        /// </summary>
        /// <returns>collected polygons in a list</returns>
        public List<Polygon> Fractionalise()
        {
            List<Polygon> temppolys = new List<Polygon>();
            // Three edges give one Triangle. Four edges with a pair of parallel opposite sides
            // give a Rectangle when CheckType also accepts it as one, otherwise a Trapez.
            if (_segments.Count == 3)
            {
                temppolys.Add(new Triangle(_nodes));
            }
            else if (_segments.Count > 3)
            {
                bool flag = false;
                if (_segments.Count == 4)
                {
                    Quadrangle q = new Quadrangle(_nodes);
                    if (q.CheckType(QuadrangleType.Trapez))
                    {
                        if (q.CheckType(QuadrangleType.Rechtangle))
                        {
                            temppolys.Add(new Rectangle(_nodes));
                        }
                        else
                        {
                            temppolys.Add(new Trapez(_nodes));
                        }

                        flag = true;
                    }
                }

                // Otherwise the search for a cut starts at the first edge whose turn into the next
                // is almost 90 degrees, or at edge 0 when there is none. With five edges and
                // rootindex 2, the loop visits edges 2, 3, 4, 0 and 1.
                if (!flag)
                {
                    int rootindex = -1;

                    foreach (Curve segment in _segments)
                    {
                        Curve segment2 = _segments[(_segments.IndexOf(segment) + 1) % _segments.Count];

                        if (GeomUtil.AlmostEqual(segment.GetRotationAngle(segment2), 90))
                        {
                            rootindex = _segments.IndexOf(segment);
                            break;
                        }
                    }

                    for (int k = (rootindex > 0) ? rootindex : 0; k < (_segments.Count + (rootindex > 0 ? rootindex : 0)); k++)
                    {
                        Curve thissegment = _segments[k % _segments.Count];
                        Curve lastsegment = _segments[(k - 1 + _segments.Count) % _segments.Count];
                        Curve nextsegment = _segments[(k + 1) % _segments.Count];

                        // Both values are 180 minus a turn angle: rotationpn at the end of this
                        // edge, rotationlp at its start.
                        double rotationpn = 180 - thissegment.GetRotationAngle(nextsegment);
                        double rotationlp = 180 - lastsegment.GetRotationAngle(thissegment);

                        // The first edge that passes this test gets a cut and no further edge is
                        // tried. A ray from the edge's end point, along the edge's direction
                        // rotated by rotationlp degrees and normalized, splits the polygon, and
                        // the pieces become the result.
                        if (rotationlp <= 180.000001 && (rotationpn > (90.000001) & rotationpn > 180 - rotationlp))
                        {
                            Ray breakline = new Ray(thissegment.EndPoint, thissegment.EndPoint.Subtract(
                                  thissegment.StartPoint).Rotate(rotationlp).Normalize());

                            temppolys = this.SplittWithRay(breakline, thissegment, nextsegment);
                            break;
                        }
                    }
                }
            }

            // When no cut was made, or the cut met no edge, the polygon itself is returned as its
            // only piece.
            if (temppolys.Count == 0)
            {
                temppolys.Add(this);
            }

            return temppolys;
        }

        /// <summary>
        /// triangulate the polygon into small triangles
        /// </summary>
        /// <returns>collected triangles in a list</returns>
        public ICollection<Triangle> Triangulate()
        {
            List<Triangle> tris = new List<Triangle>();

            // A three-edge polygon is returned as a single Triangle.
            if (_segments.Count == 3)
            {
                tris.Add(new Triangle(_nodes));
                return tris;
            }

            // Looks for the first edge whose turn into the next is under 180 degrees; rootindex
            // stays -1 when there is none.
            int rootindex = -1;

            foreach (Curve segment in _segments)
            {
                Curve segment2 = _segments[(_segments.IndexOf(segment) + 1) % _segments.Count];

                if (segment.GetRotationAngle(segment2) < 180)
                {
                    rootindex = _segments.IndexOf(segment);
                    break;
                }
            }

            Line breakline = new Line(_segments[rootindex].StartPoint, _segments[(rootindex + 1) % _segments.Count].EndPoint);

            return tris;
        }

        /// <summary>
        /// get area formula
        /// </summary>
        /// <returns>formula string</returns>
        public override string GetAreaFormula()
        {
            double rs = this.GetArea();
            // The formula text is just the rounded area, formatted with the current culture.
            return rs.ToString();
        }

        /// <summary>
        /// offset polygon by using a value
        /// </summary>
        /// <param name="value">given value</param>
        /// <returns>offsetted polygon</returns>
        public Boundary Offset(double value)
        {
            List<PointXY> pts = new List<PointXY>();

            // Vertex i of the result is where the shifted edges i and i+1 meet, so it replaces the
            // corner at the end of edge i. The casts require every segment to be a Line.
            for (int i = 0; i < _segments.Count; i++)
            {
                Line line1 = this.GetOffsetLine((Line)_segments[i], value);
                Line line2 = this.GetOffsetLine((Line)_segments[(i + 1) % _segments.Count], value);

                pts.Add(line1.Intersect(line2));
            }

            // The new Polygon needs at least three points, and GeomUtil.RemoveSelfIntersection
            // turns it into the returned Boundary.
            return GeomUtil.RemoveSelfIntersection(new Polygon(pts));
        }

        /// <summary>
        /// get offsetted line of a segment in given range
        /// </summary>
        /// <param name="segement">given segment</param>
        /// <param name="offset">given range</param>
        /// <returns>final line</returns>
        /// <exception cref="ArgumentNullException">value exceptions</exception>
        private Line GetOffsetLine(Line segement, double offset)
        {
            if (this.Segments == null)
            {
                throw new ArgumentNullException("Segement");
            }

            // A zero offset gives a new Line with the same end points.
            if (offset == 0)
            {
                return new Line(segement.StartPoint, segement.EndPoint);
            }

            // The normal is the unit vector from the midpoint towards the start point, turned by
            // 90 degrees. Both ends move by offset times it, so the shifted edge keeps its length
            // and direction.
            PointXY pm = segement.GetMiddlePoint();
            PointXY n1 = segement.StartPoint.Subtract(pm).Normalize();
            PointXY n2 = n1.Rotate(90);

            // n2 points to the right of the segment. With the clockwise winding order the sign
            // flips, so one sign of value moves every edge to the same side of the polygon,
            // however narrow it is.
            if (Geometry.WindingOrder == WindingOrder.Clockwise)
            {
                offset = -offset;
            }

            return new Line(segement.StartPoint.Add(n2.Multiply(offset)), segement.EndPoint.Add(n2.Multiply(offset)));
        }

        /// <summary>
        /// calculate area
        /// </summary>
        /// <returns>double value</returns>
        private double CalculateArea()
        {
            // Sums a fan of triangles from the first node, where triangle i uses edge i for i from
            // 1 to the count minus 2. For the unit square (0,0),(1,0),(1,1),(0,1) the fan is
            // (0,0),(1,0),(1,1) and (0,0),(1,1),(0,1), each 0.5, giving 1.
            PointXY pt = _segments[0].StartPoint;
            double area = 0;

            for (int i = 1; i <= _segments.Count - 2; i++)
            {
                Curve seg = _segments[i];
                Triangle tri = new Triangle(new List<PointXY> { pt, seg.StartPoint, seg.EndPoint });

                // Each triangle is added or subtracted by the turn direction of the two lines from
                // the first node. Triangle.GetArea rounds each one before it is summed.
                if (new Line(pt, seg.StartPoint).GetRotationDirection(new Line(pt, seg.EndPoint)) > 0)
                {
                    area += tri.GetArea();
                }
                else
                {
                    area -= tri.GetArea();
                }
            }

            return area;
        }

        /// <summary>
        /// break the polygon by a ray
        /// </summary>
        /// <param name="breakRay">breaker ray</param>
        /// <param name="segment1">boundary 1</param>
        /// <param name="segment2">boundary 2</param>
        /// <returns>small polygons in a list</returns>
        private List<Polygon> SplittWithRay(Ray breakRay, Curve segment1, Curve segment2)
        {
            List<Polygon> result = new List<Polygon>();
            PointXY pt = null;
            Curve s = null;

            // Skips the two edges that meet at the ray's start, telling edges apart by ID. Among
            // the rest it keeps the intersection closest to segment1's end point, with s as the
            // edge it lies on.
            foreach (Curve segment in _segments)
            {
                if (segment.ID != segment1.ID && segment.ID != segment2.ID)
                {
                    PointXY pt1 = breakRay.Intersect((Line)segment);
                    if (pt1 != null)
                    {
                        if (pt == null || (pt1.Distance(segment1.EndPoint) < pt.Distance(segment1.EndPoint)))
                        {
                            pt = pt1;
                            s = segment;
                        }
                    }
                }
            }

            // With no intersection the result stays empty, and Fractionalise then returns the
            // unsplit polygon.
            if (pt != null)
            {
                List<PointXY> pointlst1 = new List<PointXY>();

                // The first piece takes the end points of the edges from segment2 up to the edge
                // before s, then the intersection, then segment1's end point, which is the ray's
                // start.
                int rootindex = _segments.IndexOf(segment2);
                while (rootindex != _segments.IndexOf(s))
                {
                    pointlst1.Add(_segments[rootindex].EndPoint);
                    rootindex = (rootindex + 1) % _segments.Count;
                }

                pointlst1.Add(pt);
                pointlst1.Add(segment1.EndPoint);

                Polygon poly1 = new Polygon(pointlst1);
                // Each piece is normalized to drop repeated and collinear points before it is
                // fractionalised again. The recursion goes on until the pieces are triangles,
                // rectangles or trapeziums or no cut is found.
                poly1.Normalize();

                result.AddRange(poly1.Fractionalise());

                // The second piece starts at the intersection and takes the end points from s up
                // to the edge before segment2. When segment2 follows segment1, as Fractionalise
                // passes them, the last of these is segment1's end point, so both pieces share the
                // cut.
                pointlst1.Clear();
                pointlst1.Add(pt);
                rootindex = _segments.IndexOf(s);
                while (rootindex != _segments.IndexOf(segment2))
                {
                    pointlst1.Add(_segments[rootindex].EndPoint);
                    rootindex = (rootindex + 1) % _segments.Count;
                }

                Polygon poly2 = new Polygon(pointlst1);
                poly2.Normalize();

                result.AddRange(poly2.Fractionalise());
            }

            return result;
        }
    }
}
