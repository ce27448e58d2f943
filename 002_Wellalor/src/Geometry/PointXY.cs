/*
 * A mutable 2D point that also serves as a vector for differences, sums, scaling, rotation and
 * angles in degrees. Arithmetic methods return new points, while Translate and the X and Y setters
 * change this one, which moves every curve holding the same instance. As a Geometry, each point
 * takes an ID from the shared counter.
 */
using System;
using System.Drawing;

namespace Wellalor.Geometry
{
    public class PointXY : Geometry
    {
        public PointXY(double x, double y)
        {
            _x = x;
            _y = y;
        }

        public double X
        {
            get { return _x; }
            set { _x = value; }
        }

        public double Y
        {
            get { return _y; }
            set { _y = value; }
        }

        public double GetLength()
        {
            return (Math.Sqrt(_x * _x + _y * _y));
        }

        public double GetAngle()
        {
            return (GetAngle(_x, _y));
        }

        public override void Translate(double dx, double dy)
        {
            _x += dx;
            _y += dy;
        }

        public PointXY Subtract(PointXY pt)
        {
            return (new PointXY(_x - pt.X, _y - pt.Y));
        }

        public PointXY Add(PointXY pt)
        {
            return (new PointXY(_x + pt.X, _y + pt.Y));
        }

        public PointXY Add(double delta)
        {
            return (new PointXY(_x + delta, _y + delta));
        }

        public PointXY Multiply(double delta)
        {
            return (new PointXY(_x * delta, _y * delta));
        }

        /// <summary>
        /// Rotates about the origin, turning from +x toward +y for positive angles and keeping the
        /// length. Example: (1,0) rotated by 90 gives about (0,1), with a tiny x left by Math.Cos
        /// rounding.
        /// </summary>
        public PointXY Rotate(double angle)
        {
            double mainAngle = GetAngle(_x, _y);
            double actualAngle = (mainAngle + angle) * Math.PI / 180;
            double mainLength = GetLength();
            return new PointXY(mainLength * Math.Cos(actualAngle), mainLength * Math.Sin(actualAngle));
        }

        public double Distance(PointXY pt)
        {
            return Math.Sqrt(Math.Pow(_x - pt.X, 2) + Math.Pow(_y - pt.Y, 2));
        }

        public PointXY Normalize()
        {
            double length = GetLength();
            if (length > 0)
            {
                return new PointXY(_x / length, _y / length);
            }
            else
            {
                return null;
            }
        }

        public PointXY(PointXY pt) : this(pt.X, pt.Y) { }

        /// <summary>
        /// Returns the direction in degrees within [0, 360), handling the axes first so there is no
        /// division by zero; the origin gives 0. Example: (1,−1) gives −45, which becomes 315, and
        /// (−1,−1) gives 45 + 180 = 225.
        /// </summary>
        private double GetAngle(double x, double y)
        {
            if (x == 0)
            {
                if (y == 0)
                {
                    return 0;
                }
                else if (y > 0)
                {
                    return 90;
                }
                else
                {
                    return 270;
                }
            }
            double theta = Math.Atan(y / x) * 180 / Math.PI;
            if ((x > 0) & (theta < 0))
            {
                theta += 360;
            }
            else if (x < 0)
            {
                theta += 180;
            }
            return theta;
        }

        public PointXY() { }

        public override void OnPaint(Graphics g) { }

        /// <summary>
        /// Equal when both coordinates differ by less than 1e-6; anything that is not a PointXY,
        /// null included, is unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is PointXY))
            {
                return (false);
            }
            if (obj == null)
            {
                return (false);
            }
            PointXY pt = (PointXY)obj;
            return (Math.Abs(pt.X - _x) < 1e-6) & (Math.Abs(pt.Y - _y) < 1e-6);
        }

        /// <summary>
        /// Same test as Equals, but with a tolerance the caller chooses, strict on each axis.
        /// </summary>
        public bool AlmostEquals(PointXY pt, double tolerance)
        {
            return (Math.Abs(pt.X - _x) < tolerance) & (Math.Abs(pt.Y - _y) < tolerance);
        }

        public override string ToString()
        {
            return (string.Format("({0},{1})", _x, _y));
        }

        private double _x;
        private double _y;
    }
}
