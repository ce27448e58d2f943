namespace Wellalor.Geometry
{
    using System;
    using System.Drawing;

    /// <summary>
    /// class ray
    /// </summary>
    public class Ray : Geometry
    {
        /// <summary>
        /// start point
        /// </summary>
        private PointXY _startPoint;

        /// <summary>
        /// directional point
        /// </summary>
        private PointXY _direction;

        /// <summary>
        /// get start point of the ray
        /// </summary>
        public PointXY StartPoint { get => _startPoint; set => _startPoint = value; }

        /// <summary>
        /// get direction point of the ray
        /// </summary>
        public PointXY Direction { get => _direction; set => _direction = value; }

        /// <summary>
        /// constructor for class ray
        /// </summary>
        /// <param name="startpt">given start point</param>
        /// <param name="direction">direction point</param>
        public Ray(PointXY startpt, PointXY direction)
        {
            if (startpt == null || direction == null)
            {
                throw new ArgumentException("Invalid Parameter");
            }
            _startPoint = startpt;
            _direction = direction;
        }

        /// <summary>
        /// translate the points by fixed x and y values
        /// </summary>
        /// <param name="dx">x value</param>
        /// <param name="dy">y value</param>
        public override void Translate(double dx, double dy)
        {
            // Only the start moves, because the direction is a vector.
            _startPoint.Translate(dx, dy);
        }

        /// <summary>
        /// A ray has no end, so it is drawn past the far side of the visible area.
        /// </summary>
        /// <param name="g">graphic instance</param>
        public override void OnPaint(Graphics g)
        {
            RectangleF r = g.VisibleClipBounds;
            double reach = Math.Abs(_startPoint.X - r.X) + Math.Abs(_startPoint.Y - r.Y) + r.Width + r.Height;
            PointXY end = _startPoint.Add(_direction.Multiply(reach / _direction.GetLength()));
            using (Pen p = new Pen(_color, 2 / g.Transform.Elements[0]))
            {
                g.DrawLine(p, (float)_startPoint.X, (float)_startPoint.Y, (float)end.X, (float)end.Y);
            }
        }

        /// <summary>
        /// get intersection point of the ray and a line segment
        /// </summary>
        /// <param name="linesegment">line segment</param>
        /// <returns>intersection point in PointXY</returns>
        public PointXY Intersect(Line linesegment)
        {
            // The ray is cut to a finite line reaching as far as the farther end of the segment.
            // With a unit direction, no point of the segment lies beyond it.
            Line tempLine = new Line(_startPoint, _startPoint.Add(_direction.Multiply(Math.Max(linesegment.StartPoint.Distance(_startPoint),
                                            linesegment.EndPoint.Distance(_startPoint)))));

            Curve templine1 = tempLine;
            Curve templine2 = linesegment;

            // GetCrossing takes both curves by ref, so they are passed through Curve variables and
            // cast back.
            Crossing i = GeomUtil.GetCrossing(ref templine1, ref templine2, Wellalor.Geometry.Enums.BooleanOperator.Intersection);

            linesegment = (Line)templine2;
            tempLine = (Line)templine1;

            return i;
        }
    }
}
