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

            this._boundary.Translate(dx, dy);
            this._boundingBox.Translate(dx, dy);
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
