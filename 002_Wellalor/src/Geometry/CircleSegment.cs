/*
 * Models the region between an arc and its chord: the arc plus a closing line from its end back to
 * its start. Area and formula are taken from the arc.
 */
using System;
using System.Drawing;

namespace Wellalor.Geometry
{
    public class CircleSegment : CurvePolygon
    {
        Arc _arc;

        public CircleSegment(Arc arc)
        {
            if (arc == null)
            {
                throw new ArgumentNullException();
            }

            _segments.Add(arc);
            _segments.Add(new Line(arc.EndPoint, arc.StartPoint));
            _arc = arc;
            Update();
        }

        public override int ContainsPoint(PointXY pt)
        {
            return base.ContainsPoint(pt);
        }

        public override double GetArea()
        {
            return Math.Round(Math.Abs(_arc.GetSegmentArea()), MassPercision);
        }

        public override string GetAreaFormula()
        {
            // With radius 2, a 90° sweep and MassPercision 4, this prints "2^2 * (1.5708 -
            // sin1.5708) / 2".
            return (string.Format("{0:g}^2 * ({1:g} - sin{1:g}) / 2", Math.Round(_arc.Radius, MassPercision),
                                    Math.Round(Math.Abs(_arc.SweepAngle) * Math.PI / 180, MassPercision)));
        }

        public override void OnPaint(Graphics g)
        {
            base.OnPaint(g);
        }
    }
}
