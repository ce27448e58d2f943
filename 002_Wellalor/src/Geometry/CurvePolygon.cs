/*
 * Represents a closed shape built from an ordered list of curves, with lines, arcs and polylines
 * each handled in their own way. Update turns the segments into a straight-edged Polygon
 * approximation, a list of start-point nodes and a combined bounding box. It must run again after
 * the segment list or the curves' points change. Area adds each segment's own segment area to the
 * node polygon's area, while point containment and winding come from the approximation.
 * Fractionalise breaks the shape into circles, polygons and curve pieces, and OnPaint can fill a
 * path built from the segments before each segment draws itself.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace Wellalor.Geometry
{
    public class CurvePolygon : Geometry
    {
        /// <summary>
        /// Callable only from derived types; it leaves the segment list empty and does not run
        /// Update, so Boundary, the bounding box and RotateDirection stay unset until the derived
        /// type fills them.
        /// </summary>
        protected CurvePolygon()
            : base()
        {
            _segments = new List<Curve>();
            _nodes = new List<PointXY>();
            _fillColor = Color.Black;
            _selectedFillColor = Color.Blue;
        }

        /// <summary>
        /// Copies the given list, so later changes to the caller's list leave this shape untouched,
        /// though the Curve objects are shared. A null or empty list throws ArgumentException, and
        /// filling starts off.
        /// </summary>
        public CurvePolygon(List<Curve> segments)
            : base()
        {
            _segments = new List<Curve>();
            _nodes = new List<PointXY>();
            _fillColor = Color.Black;
            _selectedFillColor = Color.Blue;

            if (segments == null || segments.Count == 0)
            {
                throw new ArgumentException("Invalid parameter in creating a new curve polygon");
            }
            _segments.AddRange(segments);
            _filled = false;
            Update();
        }

        /// <summary>
        /// Returns a Circle only when the list holds exactly two arcs and the Circle constructor
        /// accepts them. Any exception on that path, including one from a null list, is swallowed
        /// and the general constructor runs instead, which then throws ArgumentException for null
        /// or empty input.
        /// </summary>
        public static CurvePolygon Create(List<Curve> segments)
        {
            try
            {
                if (segments.Count == 2 && segments.First() is Arc && segments.Last() is Arc)
                {
                    return new Circle(
                        (Arc)segments.First(), (Arc)segments.Last());
                }
            }
            catch (Exception ex)
            {
            }
            return new CurvePolygon(segments);
        }

        /// <summary>
        /// Walks the segments once. Each start point becomes a node. A polyline contributes all its
        /// points, a line only its start point, and any other curve its start point plus the points
        /// at parameters 0.3 and 0.6, so an arc is approximated by three vertices.
        /// </summary>
        internal virtual void Update()
        {
            List<PointXY> boundary = new List<PointXY>();
            bool isFirst = true;
            _nodes.Clear();
            foreach (Curve curve in _segments)
            {
                _nodes.Add(curve.StartPoint);
                if (curve is Polyline)
                {
                    boundary.AddRange(((Polyline)curve).Points);
                }
                else
                {
                    boundary.Add(curve.StartPoint);
                    if (!(curve is Line))
                    {
                        boundary.Add(curve.Evaluate(0.3));
                        boundary.Add(curve.Evaluate(0.6));
                    }
                }
                if (isFirst)
                {
                    _boundingBox = curve.BoundingBox;
                    isFirst = false;
                }
                else
                {
                    _boundingBox = _boundingBox.Union(curve.BoundingBox);
                }
            }
            _boundary = new Polygon(boundary);
            _rotateDirection = _boundary.RotateDirection;
        }

        public Polygon Boundary
        {
            get { return _boundary; }
        }

        public List<Curve> Segments
        {
            // Returns a new list on each call, so callers may add or remove items freely, but the
            // curves are the same instances, and changes to their points show in Boundary only
            // after Update.
            get { return new List<Curve>(_segments); }
        }


        public int RotateDirection
        {
            get { return _rotateDirection; }
        }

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


        public override void Translate(double dx, double dy)
        {
            // Curves that share an end point would each move it, so a point that an earlier curve
            // moved is moved back first. _nodes are the curves' start points and Update rebuilds
            // the box, so neither is moved again.
            List<PointXY> moved = new List<PointXY>();
            foreach (Curve curve in _segments)
            {
                foreach (PointXY pt in new[] { curve.StartPoint, curve.EndPoint })
                {
                    if (moved.Exists(p => ReferenceEquals(p, pt))) pt.Translate(-dx, -dy);
                    else moved.Add(pt);
                }
                curve.Translate(dx, dy);
            }
            Update();
        }

        /// <summary>
        /// Flips orientation in place without calling Update: segment order and each curve are
        /// reversed, and nodes, boundary and winding are reversed or negated to match. The bounding
        /// box stays valid because the covered points do not change.
        /// </summary>
        public virtual void Reverse()
        {
            _segments.Reverse();
            foreach (Curve curve in _segments)
                curve.Reverse();
            _nodes.Reverse();
            _boundary.Reverse();
            _rotateDirection = -_rotateDirection;
        }

        private System.Drawing.Color _fillColor;
        private System.Drawing.Color _selectedFillColor;
        /// <summary>
        /// When Filled, a GraphicsPath is built in which each arc goes in through the square around
        /// its circle, its start angle and its sweep. Every other curve, polylines included, goes
        /// in as one straight line from start to end. The path is outlined, then filled with the
        /// selected or normal fill colour.
        /// </summary>
        public override void OnPaint(Graphics g)
        {
            if (_filled)
            {
                GraphicsPath path = new GraphicsPath();
                foreach (Curve curve in _segments)
                {
                    if (curve is Arc)
                    {
                        Arc circle = (Arc)curve;
                        RectangleF rect = new RectangleF(
                            (float)(circle.Center.X - circle.Radius),
                            (float)(circle.Center.Y - circle.Radius),
                            (float)(2 * circle.Radius), (float)(2 * circle.Radius));
                        path.AddArc(rect, (float)circle.StartAngle,
                            (float)circle.SweepAngle);
                    }
                    else
                    {
                        PointF pt1 = new PointF((float)curve.StartPoint.X,
                            (float)curve.StartPoint.Y);
                        PointF pt2 = new PointF((float)curve.EndPoint.X,
                            (float)curve.EndPoint.Y);
                        path.AddLine(pt1, pt2);
                    }
                }
                // Dividing by the x scale of the current transform keeps the outline about 2
                // device units wide at any zoom; at scale 4 the pen is 0.5 world units.
                Pen pen = new Pen(_color, 2.0f / g.Transform.Elements[0]);
                SolidBrush idleBrush = new SolidBrush((Selected ? _selectedFillColor : _fillColor));
                g.DrawPath(pen, path);
                g.FillPath(idleBrush, path);
                pen.Dispose();
                idleBrush.Dispose();
                path.Dispose();
            }

            // Each segment is drawn with the polygon's colour and mass-display flag; its own
            // colour is restored afterwards, while MassShowEnabled stays overwritten.
            foreach (Curve curve in _segments)
            {
                Color theColor = curve.Color;
                curve.MassShowEnabled = MassShowEnabled;
                curve.Color = _color;
                curve.OnPaint(g);
                curve.Color = theColor;
            }
        }

        /// <summary>
        /// Drops null curves and curves shorter than 1e-6. Each run of consecutive Lines whose
        /// direction matches the run's first line within 1e-6 degrees becomes one Line from the
        /// first start to the last end. Example: lines A to B, B to C and C to D along one
        /// direction become A to D, and an arc after them ends the run and is kept.
        /// </summary>
        public virtual void Normalize()
        {
            List<Curve> result = new List<Curve>();
            for (int i = 0; i <= _segments.Count - 1; i++)
            {
                Curve curve = _segments[i];
                if (curve == null || curve.Length < 1e-6) continue;
                if (curve is Line)
                {
                    // The modulo wraps to the first segment, so the last line is compared with the
                    // first. A run that matches through the end pushes i to the segment count,
                    // which ends both loops.
                    Curve next = _segments[(i + 1) % _segments.Count] as Line;
                    while (i <= _segments.Count - 1)
                    {
                        if (next == null || (Math.Abs(curve.GetRotationAngle(next)) >= 1e-6)) break;
                        i += 1;
                        next = _segments[(i + 1) % _segments.Count] as Line;
                    }
                    // A run that reaches past the last segment ends with the last one.
                    result.Add(new Line(curve.StartPoint, _segments[Math.Min(i, _segments.Count - 1)].EndPoint));
                    continue;
                }
                result.Add(curve);
            }
            _segments = result;
            Update();
        }

        /// <summary>
        /// Adds the node polygon's area, used only with at least three nodes, to every segment's
        /// segment area, lines giving 0. It returns the absolute value rounded to MassPercision
        /// decimals, four by default. The sum is taken first, so each part's sign decides whether
        /// it adds or subtracts.
        /// </summary>
        public virtual double GetArea()
        {
            double area = 0;
            if (_nodes.Count >= 3)
            {
                area = new Polygon(_nodes).GetArea();
            }
            foreach (Curve segment in _segments)
            {
                area += segment.GetSegmentArea();
            }
            return (Math.Round(Math.Abs(area), Geometry.MassPercision));
        }

        /// <summary>
        /// Two arcs give one Circle if its constructor accepts them, and otherwise fall through.
        /// Two segments that include a polyline return this shape itself. In all other cases the
        /// list holds the node polygon's pieces when its area is positive, one CircleSegment per
        /// arc and one two-segment CurvePolygon per polyline.
        /// </summary>
        public virtual List<CurvePolygon> Fractionalise()
        {
            List<CurvePolygon> list = new List<CurvePolygon>();
            if (_segments.Count == 2)
            {
                if (Segments.First() is Arc & Segments.Last() is Arc)
                {
                    Arc c1 = (Arc)(Segments.First());
                    Arc c2 = (Arc)(Segments.Last());
                    try
                    {
                        Circle circle = new Circle(c1, c2);
                        list.Add(circle);
                        return list;
                    }
                    catch (Exception ex)
                    {
                    }
                }
                else if (Segments.First() is Polyline | Segments.Last() is Polyline)
                {
                    list.Add(this);
                    return list;
                }
            }
            if (_nodes.Count >= 3)
            {
                Polygon p = new Polygon(_nodes);
                if (p.GetArea() > 0)
                {
                    foreach (Polygon poly in p.Fractionalise())
                        list.Add(poly);
                }
            }
            foreach (Curve curve in _segments)
            {
                if (curve is Arc)
                {
                    CircleSegment circle = new CircleSegment((Arc)curve);
                    list.Add(circle);
                }
                else if (curve is Polyline)
                {
                    List<Curve> cs = new List<Curve>();
                    cs.Add(curve);
                    // Closes the polyline with a straight line from its end back to its start.
                    cs.Add(new Line(curve.EndPoint, curve.StartPoint));
                    list.Add(new CurvePolygon(cs));
                }
            }
            return list;
        }

        /// <summary>
        /// Tests against the approximation built by Update, so near an arc the result follows the
        /// sample vertices rather than the true curve.
        /// </summary>
        public virtual int ContainsPoint(PointXY pt)
        {
            return _boundary.ContainsPoint(pt);
        }

        public virtual string GetAreaFormula()
        {
            double area = GetArea();
            return (area.ToString());
        }

        protected List<Curve> _segments;
        protected List<PointXY> _nodes;
        protected int _rotateDirection;
        private bool _filled;
        private Polygon _boundary;
    }
}
