/*
 * Marks a point where two polygon outlines meet, recording for each of the two sides the polygon,
 * the segment and a numeric position. Curve keeps these in its crossing list.
 */
using System.Drawing;

namespace Wellalor.Geometry
{
    public class Crossing : PointXY
    {
        private CurvePolygon _forwardPolygon;
        /// <summary>
        /// Both segment fields are typed Line, so only straight segments can be recorded.
        /// </summary>
        private Line _forwardSegment;
        private double _forwardPos;

        private CurvePolygon _backwardPolygon;
        private Line _backwardSegment;
        private double _backwardPos;

        public Crossing() : base() { }
        public Crossing(double x, double y) : base(x, y) { }

        public CurvePolygon ForwardPolygon
        {
            get { return _forwardPolygon; }
            set { _forwardPolygon = value; }
        }

        public CurvePolygon BackwardPolygon
        {
            get { return _backwardPolygon; }
            set { _backwardPolygon = value; }
        }

        public Line ForwardSegment
        {
            get { return _forwardSegment; }
            set { _forwardSegment = value; }
        }

        public double ForwardPos
        {
            get { return _forwardPos; }
            set { _forwardPos = value; }
        }

        public Line BackwardSegment
        {
            get { return _backwardSegment; }
            set { _backwardSegment = value; }
        }

        public double BackwardPos
        {
            get { return _backwardPos; }
            set { _backwardPos = value; }
        }

        /// <summary>
        /// Painting does nothing, so crossings never show up in drawings even though they are
        /// points.
        /// </summary>
        public override void OnPaint(Graphics graphics) { }
    }

}
