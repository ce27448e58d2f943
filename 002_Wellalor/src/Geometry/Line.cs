/*
 * A straight segment between two PointXY objects, implementing the Curve operations for it. These
 * cover linear evaluation, projection, side and turn tests through the 2D cross product, parallel
 * checks and intersection of the infinite lines through two segments. Length and bounding box are
 * computed at construction. Painting scales the pen and label font by the view's zoom and can add
 * arrow heads and a length label.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Wellalor.Geometry
{
    public class Line : Curve
    {
        /// <summary>
        /// Keeps the given PointXY objects rather than copies, so a point shared with a
        /// neighbouring curve moves with either. Length and box are computed once; Translate keeps
        /// both valid by moving the box along with the points.
        /// </summary>
        public Line(PointXY pt1, PointXY pt2)
        {
            _ShowArrow = ShowArrowMode.None;
            if (pt1 == null | pt2 == null) throw new ArgumentException("Invalid Parameter");
            _startPoint = pt1;
            _endPoint = pt2;
            _crossings = new List<Crossing>();
            _length = pt1.Distance(pt2);
            _boundingBox = new BoundingBox(new PointXY(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y)),
                new PointXY(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y)));
        }

        private ShowArrowMode _ShowArrow = ShowArrowMode.None;
        public ShowArrowMode ShowArrow
        {
            set
            {
                _ShowArrow = value;
            }
            get
            {
                return _ShowArrow;
            }
        }
        public override void Translate(double dx, double dy)
        {
            _startPoint.Translate(dx, dy);
            _endPoint.Translate(dx, dy);
            _boundingBox.Translate(dx, dy);
        }

        /// <summary>
        /// Drawn like the other shapes, about 2 device units wide at any zoom, with the arrow heads
        /// ShowArrow asks for and, while LabelWithLength is set, the rounded length at the middle.
        /// </summary>
        public override void OnPaint(Graphics g)
        {
            float scale = g.Transform.Elements[0];
            using (Pen p = new Pen(_color, 2 / scale))
            {
                // Any mode but None puts an arrow head at the end point; only BothArrow adds one
                // at the start as well.
                if (_ShowArrow != ShowArrowMode.None) p.CustomEndCap = new AdjustableArrowCap(4, 4);
                if (_ShowArrow == ShowArrowMode.BothArrow) p.CustomStartCap = new AdjustableArrowCap(4, 4);
                g.DrawLine(p, (float)_startPoint.X, (float)_startPoint.Y, (float)_endPoint.X, (float)_endPoint.Y);
            }
            if (_labelWithLength)
            {
                PointXY m = GetMiddlePoint();
                using (Font f = new Font(FontFamily.GenericSansSerif, 12 / scale, GraphicsUnit.Pixel))
                using (Brush b = new SolidBrush(_color))
                {
                    g.DrawString(Math.Round(_length, MassPercision).ToString(), f, b, (float)m.X, (float)m.Y);
                }
            }
        }

        public override PointXY GetMiddlePoint()
        {
            return new PointXY(_startPoint.X + 0.5 * (_endPoint.X - _startPoint.X),
                _startPoint.Y + 0.5 * (_endPoint.Y - _startPoint.Y));
        }

        /// <summary>
        /// Linear interpolation: t = 0 gives the start, t = 1 the end, and t = 0.3 the point 30
        /// percent of the way along; values outside 0 to 1 extend past the ends.
        /// </summary>
        public override PointXY Evaluate(double t)
        {
            return new PointXY(_startPoint.X + t * (_endPoint.X - _startPoint.X),
                _startPoint.Y + t * (_endPoint.Y - _startPoint.Y));
        }

        /// <summary>
        /// Returns 1, -1 or 0 from the cross product of this line's direction and the vector from
        /// start to point. Example: line (0,0) to (1,0) and point (0,1) give 1·1 − 0·0 = 1.
        /// </summary>
        public override double GetSide(PointXY point)
        {
            return GetRotationDirection(new Line(_startPoint, point));
        }

        /// <summary>
        /// Ellipse test with the end points as foci: the point is inside when its two distances
        /// exceed the length by less than twice the buffer. Example: line (0,0) to (10,0), point
        /// (5,1): 2·√26 ≈ 10.198, excess 0.198, which is inside for a buffer of 0.5.
        /// </summary>
        public override bool IsPointInBuffer(PointXY pt, double bufferSize)
        {
            return ((_startPoint.Distance(pt) + _endPoint.Distance(pt) - _length) < bufferSize * 2);
        }

        public override PointXY GetDirection()
        {
            // Unit vector from start to end; null for a zero-length line, because Normalize
            // returns null then.
            return (_endPoint.Subtract(_startPoint)).Normalize();
        }

        /// <summary>
        /// Difference of the two direction angles, wrapped into [−180, 180]. Example: this line at
        /// 350° and the segment at 10° give −340, which becomes +20.
        /// </summary>
        public override double GetRotationAngle(Curve segment)
        {
            double d11 = (EndPoint.X - StartPoint.X);
            double d12 = (EndPoint.Y - StartPoint.Y);
            double d21 = (segment.EndPoint.X - segment.StartPoint.X);
            double d22 = (segment.EndPoint.Y - segment.StartPoint.Y);
            double theta = new PointXY(d21, d22).GetAngle() - new PointXY(d11, d12).GetAngle();
            if (theta > 180)
            {
                theta = theta - 360;
            }
            else if (theta < (-180))
            {
                theta = theta + 360;
            }
            return theta;
        }

        public override int GetRotationDirection(Curve segment)
        {
            double d11 = (EndPoint.X - StartPoint.X);
            double d12 = (EndPoint.Y - StartPoint.Y);
            double d21 = (segment.EndPoint.X - segment.StartPoint.X);
            double d22 = (segment.EndPoint.Y - segment.StartPoint.Y);
            double v = d11 * d22 - d21 * d12;
            if (v > 0)
            {
                return 1;
            }
            else if (v < 0)
            {
                return -1;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Non-lines are never parallel. When the x or y components have opposite signs, beyond
        /// 1e-6, the first direction is flipped, so opposite-pointing lines also count as parallel.
        /// Example: (1,0) against (−2,0) gives the unit vectors (−1,0) and (−1,0), so the result is
        /// true.
        /// </summary>
        public override bool IsParallel(Curve segment)
        {
            if ((segment is Line) == false)
            {
                return (false);
            }
            double d11 = (EndPoint.X - StartPoint.X);
            double d21 = (segment.EndPoint.X - segment.StartPoint.X);
            double d12 = (EndPoint.Y - StartPoint.Y);
            double d22 = (segment.EndPoint.Y - segment.StartPoint.Y);
            double len1 = Math.Sqrt(d11 * d11 + d12 * d12);
            double len2 = Math.Sqrt(d21 * d21 + d22 * d22);
            if ((Math.Abs(d11 * d21) > 1e-6) & ((d11 * d21) < 0.0) | (Math.Abs(d12 * d22) > 1e-6) & ((d12 * d22) < 0.0))
            {
                d11 *= -1;
                d12 *= -1;
            }
            d11 /= len1;
            d12 /= len1;
            d21 /= len2;
            d22 /= len2;
            return (((Math.Abs(d11 - d21) + Math.Abs(d12 - d22)) < 1E-6) ? true : false);
        }

        public override ProjectResult Project(PointXY pt)
        {
            ProjectResult rel = new ProjectResult();
            // Parameter is the dot product of (pt − start) and (end − start) over length squared;
            // Distance is the perpendicular distance to the infinite line. Example: line (0,0) to
            // (10,0), pt (3,4) gives 0.3 and 4.
            rel.Parameter = ((_startPoint.Y - pt.Y) * (_startPoint.Y - _endPoint.Y) - (_startPoint.X - pt.X) * (_endPoint.X - _startPoint.X)) / (_length * _length);
            rel.Distance = Math.Abs((_startPoint.Y - pt.Y) * (_endPoint.X - _startPoint.X)
                - (_startPoint.X - pt.X) * (_endPoint.Y - _startPoint.Y)) / _length;
            return rel;
        }

        /// <summary>
        /// Straight edges add nothing beyond the node polygon in CurvePolygon.GetArea.
        /// </summary>
        public override double GetSegmentArea()
        {
            return (0);
        }

        /// <summary>
        /// Intersects the infinite lines, so the point may lie outside both segments; parallel or
        /// collinear lines give null. Example: (0,0) to (2,2) with (0,2) to (2,0) gives delta1 = −4
        /// / −8 = 0.5, so the result is (1,1).
        /// </summary>
        public PointXY Intersect(Line line)
        {
            if (IsParallel(line)) return null;
            double x11 = this.StartPoint.X;
            double x12 = this.EndPoint.X;
            double x21 = line.StartPoint.X;
            double x22 = line.EndPoint.X;
            double y11 = this.StartPoint.Y;
            double y12 = this.EndPoint.Y;
            double y21 = line.StartPoint.Y;
            double y22 = line.EndPoint.Y;
            double delta1 = ((x22 - x21) * (y11 - y21) - (y22 - y21) * (x11 - x21))
                / ((y22 - y21) * (x12 - x11) - (x22 - x21) * (y12 - y11));
            double xIntersect = x11 + delta1 * (x12 - x11);
            double yIntersect = y11 + delta1 * (y12 - y11);
            return (new PointXY(xIntersect, yIntersect));
        }

        public enum ShowArrowMode
        {
            None = 0,
            DirectionArrow = 1,
            BothArrow = 2,
        }
    }
}
