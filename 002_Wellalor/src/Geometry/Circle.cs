/*
 * Represents a circle as a closed curve polygon of two arcs, keeping its centre and radius for
 * containment, area and a printable area formula. Both constructors fill the segment list before
 * calling Update.
 */
using System;
using System.Collections.Generic;

namespace Wellalor.Geometry
{

    public class Circle : CurvePolygon
    {

        private PointXY _center;
        private Double _radius;

        public PointXY Center
        {
            get { return _center; }
        }

        public Double Radius
        {
            get { return _radius; }
        }

        public Circle(Arc arc1, Arc arc2)
        {
            if ((arc1 == null || arc2 == null))
            {
                throw new ArgumentNullException();
            }

            // Radii must differ by under 0.1% of arc1's radius, and the sweeps must total ±360°
            // within 0.1%; 180° and 180.3° pass. The centre is a copy of arc1's, so Translate
            // moves each of the two once.
            if ((Math.Abs(arc1.Radius - arc2.Radius) / arc1.Radius >= 0.001) || (Math.Abs(Math.Abs(arc1.SweepAngle + arc2.SweepAngle) - 360) / 360 >= 0.001))
            {
                throw new ArgumentException("Invalid Arguments");
            }
            _center = new PointXY(arc1.Center.X, arc1.Center.Y);
            _radius = arc1.Radius;
            _segments.Add(arc1);
            _segments.Add(arc2);
            Update();
        }

        /// <summary>
        /// Builds the upper half from (cx - r, cy) to (cx + r, cy) through (cx, cy + r), then the
        /// lower half back through (cx, cy - r). A radius of 0 or less throws.
        /// </summary>
        public Circle(PointXY center, double radius)
        {
            if (center == null)
            {
                throw new ArgumentNullException();
            }

            if (radius <= 0)
            {
                throw new ArgumentException("Invalid radius");
            }
            // Keeps the caller's point object, so Translate moves that point as well; the arcs get
            // their own new points.
            _center = center;
            _radius = radius;

            _segments.Add(new Arc(new PointXY(_center.X - _radius, _center.Y), new PointXY(_center.X + _radius, _center.Y),
                                    new PointXY(_center.X, _center.Y + _radius)));
            _segments.Add(new Arc(new PointXY(_center.X + _radius, _center.Y), new PointXY(_center.X - _radius, _center.Y),
                                    new PointXY(_center.X, _center.Y - _radius)));
            Update();
        }

        public override void Translate(double dx, double dy)
        {
            _center.Translate(dx, dy);
            base.Translate(dx, dy);
        }

        /// <summary>
        /// Distances within GeomUtil.AlmostEqual of the radius give 0. Otherwise the sign is scaled
        /// by _rotateDirection: for centre (0,0) and radius 2, the point (3,0) gives
        /// -_rotateDirection and (1,0) gives _rotateDirection.
        /// </summary>
        public override int ContainsPoint(PointXY pt)
        {
            double distance = pt.Distance(_center);
            if (!(GeomUtil.AlmostEqual(distance, _radius)))
            {
                if (distance > _radius)
                    return -1 * _rotateDirection;
                else
                    return 1 * _rotateDirection;
            }
            else
                return 0;
        }

        public override double GetArea()
        {
            // Rounded to MassPercision decimal places, the same rounding GetAreaFormula uses.
            return Math.Round(Math.PI * _radius * _radius, MassPercision);
        }

        public override string GetAreaFormula()
        {
            // With MassPercision 2 and radius 1.5, this prints "3.14 * 1.5 ^ 2".
            return (string.Format("{0:g} * {1:g} ^ 2", Math.Round(Math.PI, MassPercision), Math.Round(_radius, MassPercision)));
        }

        /// <summary>
        /// A circle is not split further; it comes back as a one-item list holding itself.
        /// </summary>
        public override List<CurvePolygon> Fractionalise()
        {
            List<CurvePolygon> polygons = new List<CurvePolygon>();
            polygons.Add(this);
            return polygons;
        }
    }
}
