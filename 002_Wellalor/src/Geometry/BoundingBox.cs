/*
 * Holds an axis-aligned box as normalized minimum and maximum corners and offers containment,
 * union and overlap; Boundary uses Union to combine polygon extents.
 */
using System;
using System.Drawing;

using Rectangle = Wellalor.Geometry.Rectangle;

namespace Wellalor.Geometry
{

    public class BoundingBox : Geometry
    {
        private PointXY _minPoint;
        private PointXY _maxPoint;

        /// <summary>
        /// The corners are rebuilt component-wise, so (5,1) and (2,4) give min (2,1) and max (5,4).
        /// Because they are new points, Translate never moves the caller's points. The box serves
        /// as its own bounding box.
        /// </summary>
        public BoundingBox(PointXY point1, PointXY point2)
        {
            _minPoint = new PointXY(Math.Min(point1.X, point2.X), Math.Min(point1.Y, point2.Y));
            _maxPoint = new PointXY(Math.Max(point1.X, point2.X), Math.Max(point1.Y, point2.Y));
            _boundingBox = this;
        }

        public PointXY MinPoint
        {
            get { return _minPoint; }
        }

        public PointXY MaxPoint
        {
            get { return _maxPoint; }
        }

        public double Height
        {
            get { return _maxPoint.Y - _minPoint.Y; }
        }

        public double Width
        {
            get { return _maxPoint.X - _minPoint.X; }
        }

        public override void Translate(double dx, double dy)
        {
            _minPoint.Translate(dx, dy);
            _maxPoint.Translate(dx, dy);
        }

        public override void OnPaint(Graphics graphics)
        {
            Rectangle rect = new Rectangle(_minPoint, _maxPoint);
            rect.OnPaint(graphics);
        }

        /// <summary>
        /// Points on the edges count as inside; there is no tolerance.
        /// </summary>
        public bool ContainsPoint(PointXY point)
        {
            return (point.X >= _minPoint.X) & (point.X <= _maxPoint.X) & (point.Y >= _minPoint.Y) & (point.Y <= _maxPoint.Y);
        }

        /// <summary>
        /// Returns a new box covering both boxes; neither input changes.
        /// </summary>
        public BoundingBox Union(BoundingBox bb)
        {
            PointXY min = new PointXY(Math.Min(_minPoint.X, bb.MinPoint.X), Math.Min(_minPoint.Y, bb.MinPoint.Y));
            PointXY max = new PointXY(Math.Max(_maxPoint.X, bb.MaxPoint.X), Math.Max(_maxPoint.Y, bb.MaxPoint.Y));
            return new BoundingBox(min, max);
        }

        private bool IsIntersect(BoundingBox boundingbox)
        {
            return ((boundingbox.MaxPoint.X + 0.000001) >= MinPoint.X) & ((boundingbox.MaxPoint.Y + 0.000001) >= MinPoint.Y) & ((MaxPoint.X + 0.000001) >= boundingbox.MinPoint.X) &
                   ((MaxPoint.Y + 0.000001) >= boundingbox.MinPoint.Y);
        }

        public BoundingBox Intersect(BoundingBox boundingbox)
        {
            PointXY min = new PointXY();
            PointXY max = new PointXY();

            // Overlap test with 0.000001 of slack, so boxes that touch or lie closer than that
            // count as overlapping.
            if ((((boundingbox.MaxPoint.X + 0.000001) >= MinPoint.X) & ((boundingbox.MaxPoint.Y + 0.000001) >= MinPoint.Y) &
                 ((MaxPoint.X + 0.000001) >= boundingbox.MinPoint.X) & ((MaxPoint.Y + 0.000001) >= boundingbox.MinPoint.Y)) == true)
            {
                // The overlap takes the larger minimums and the smaller maximums, so [0,2]×[0,2]
                // and [1,3]×[1,3] give [1,2]×[1,2]. For boxes apart but within the slack, min
                // exceeds max and the constructor swaps them; max X 1 and min X 1.0000005 give a
                // width of 0.0000005.
                min.X = Math.Max(MinPoint.X, boundingbox.MinPoint.X);
                min.Y = Math.Max(MinPoint.Y, boundingbox.MinPoint.Y);
                max.X = Math.Min(MaxPoint.X, boundingbox.MaxPoint.X);
                max.Y = Math.Min(MaxPoint.Y, boundingbox.MaxPoint.Y);
                return new BoundingBox(min, max);
            }
            // With no overlap the result is null, so callers must check for it.
            return null;
        }

    }

}
