namespace Wellalor.Geometry
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;

    /// <summary>
    /// class polyline
    /// </summary>
    public class Polyline : Curve
    {
        private List<PointXY> _points;
        private Polygon _boundary;

        /// <summary>
        /// constructor for class polyline
        /// </summary>
        /// <param name="points">given points to linearize the polyline</param>
        public Polyline(List<PointXY> points)
        {
            _points = new List<PointXY>();
            if (points != null && points.Count >= 2)
            {
                _startPoint = points.First();
                _endPoint = points.Last();
                _points.AddRange(points);
                // The points are also closed into a polygon, whose constructor throws for fewer
                // than three points.
                _boundary = new Polygon(_points);
                _boundingBox = _boundary.BoundingBox;
                // The length is the open path and leaves out the closing edge. Example:
                // (0,0),(3,0),(3,4) gives 3 + 4 = 7.
                _length = 0;
                for (int p = 0; p <= _points.Count - 2; p++)
                {
                    _length += _points[p].Distance(_points[p + 1]);
                }
            }
            else
            {
                throw new ArgumentException("Invalid Argument for a new polyline segment");
            }
        }

        /// <summary>
        /// get points of polyline
        /// </summary>
        public List<PointXY> Points { get => _points; }

        /// <summary>
        /// translate with a x,y pair
        /// </summary>
        /// <param name="dx">x</param>
        /// <param name="dy">y</param>
        public override void Translate(double dx, double dy)
        {
            foreach (PointXY pt in _points)
            {
                pt.Translate(dx, dy);
            }

            // The boundary runs through these same points, so it is rebuilt, not moved again.
            this._boundary.Update();
            this._boundingBox = this._boundary.BoundingBox;
        }

        /// <summary>
        /// get segment area for polyline
        /// </summary>
        /// <returns>double value</returns>
        public override double GetSegmentArea()
        {
            // Signed by the boundary's rotate direction, so the same points traversed in reverse
            // give the opposite sign.
            return _boundary.RotateDirection * _boundary.GetArea();
        }

        /// <summary>
        /// Point at t of the path length, as on a line: 0 at the start, 1 at the end. Beyond them
        /// the first or the last piece is extended.
        /// </summary>
        public override PointXY Evaluate(double t)
        {
            List<Line> pieces = GetPieces();
            double d = t * _length;
            int i = 0;
            while (i < pieces.Count - 1 && d > pieces[i].Length)
            {
                d -= pieces[i].Length;
                i++;
            }
            return pieces[i].Evaluate(d / pieces[i].Length);
        }

        public override PointXY GetMiddlePoint()
        {
            return Evaluate(0.5);
        }

        public override bool IsPointInBuffer(PointXY point, double bufferSize)
        {
            return GetPieces().Exists(piece => piece.IsPointInBuffer(point, bufferSize));
        }

        /// <summary>
        /// Parallel only when every piece is, which means the chain runs straight.
        /// </summary>
        public override bool IsParallel(Curve segment)
        {
            return GetPieces().TrueForAll(piece => piece.IsParallel(segment));
        }

        /// <summary>
        /// The side of the piece nearest to the point.
        /// </summary>
        public override double GetSide(PointXY point)
        {
            return GetNearestPiece(point, out double before).GetSide(point);
        }

        /// <summary>
        /// Direction, rotation angle and rotation direction use the chord from start to end point,
        /// as a line reads any other curve.
        /// </summary>
        public override PointXY GetDirection()
        {
            return _endPoint.Subtract(_startPoint).Normalize();
        }

        public override double GetRotationAngle(Curve segment)
        {
            return new Line(_startPoint, _endPoint).GetRotationAngle(segment);
        }

        public override int GetRotationDirection(Curve segment)
        {
            return new Line(_startPoint, _endPoint).GetRotationDirection(segment);
        }

        /// <summary>
        /// Foot point on the nearest piece: Parameter is its share of the path length, so Evaluate
        /// of it gives the foot point back, and Distance is the distance to it.
        /// </summary>
        public override ProjectResult Project(PointXY pt)
        {
            Line piece = GetNearestPiece(pt, out double before);
            double t = Math.Max(0, Math.Min(1, piece.Project(pt).Parameter));
            ProjectResult rel = new ProjectResult();
            rel.Parameter = (before + t * piece.Length) / _length;
            rel.Distance = piece.Evaluate(t).Distance(pt);
            return rel;
        }

        /// <summary>
        /// The straight pieces between consecutive points; a repeated point gives no piece.
        /// </summary>
        private List<Line> GetPieces()
        {
            List<Line> pieces = new List<Line>();
            for (int i = 0; i <= _points.Count - 2; i++)
            {
                if (_points[i].Distance(_points[i + 1]) > 0) pieces.Add(new Line(_points[i], _points[i + 1]));
            }
            return pieces;
        }

        private Line GetNearestPiece(PointXY pt, out double before)
        {
            Line nearest = null;
            double best = double.MaxValue;
            double length = 0;
            before = 0;
            foreach (Line piece in GetPieces())
            {
                double distance = piece.Evaluate(Math.Max(0, Math.Min(1, piece.Project(pt).Parameter))).Distance(pt);
                if (distance < best)
                {
                    best = distance;
                    nearest = piece;
                    before = length;
                }
                length += piece.Length;
            }
            return nearest;
        }

        /// <summary>
        /// overridden method for display the segment
        /// </summary>
        /// <param name="g">graphic instance</param>
        public override void OnPaint(Graphics g)
        {
            // Dividing by the transform's x scale keeps the pen about 2 device units wide at any
            // zoom.
            using (Pen p = new Pen(_color, 2 / g.Transform.Elements[0]))
            {
                for (int i = 0; i <= _points.Count - 2; i++)
                {
                    g.DrawLine(p, (float)_points[i].X, (float)_points[i].Y, (float)_points[i + 1].X, (float)_points[i + 1].Y);
                }
            }
        }

        /// <summary>
        /// reverse overridden
        /// </summary>
        public override void Reverse()
        {
            // Base state, point list and boundary are reversed together so they stay in step.
            base.Reverse();
            _points.Reverse();
            this._boundary.Reverse();
        }
    }
}
