namespace Wellalor.Geometry
{
    using Wellalor.Geometry.Enums;
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// class quadrangle
    /// </summary>
    public class Quadrangle : Polygon
    {
        /// <summary>
        /// protected constructor for class quadrangle
        /// </summary>
        protected Quadrangle()
        {
        }

        /// <summary>
        /// constructor for class quadrangle
        /// </summary>
        /// <param name="points">polygon points of the quadrangle</param>
        /// <exception cref="ArgumentException">value exception</exception>
        public Quadrangle(ICollection<PointXY> points)
            : base(points)
        {
            // This checks the given count. Duplicates dropped by Update show up only in
            // CheckType's segment count.
            if (points.Count != 4)
            {
                throw new ArgumentException("Invalid point number for a quadrangle");
            }
        }

        /// <summary>
        /// check the type of quadrangle
        /// </summary>
        /// <param name="type">quadrangle type</param>
        /// <returns>boolean value</returns>
        /// <exception cref="Exception">value exception</exception>
        public bool CheckType(QuadrangleType type)
        {
            if (this.Segments.Count != 4)
            {
                throw new Exception("Invalid Quadrangle");
            }

            // True when both pairs of opposite sides are parallel and the first corner is a right
            // angle.
            if (type == QuadrangleType.Rechtangle)
            {
                return this.Segments[0].IsParallel(this.Segments[2]) & this.Segments[1].IsParallel(this.Segments[3]) & GeomUtil.AlmostEqual(Math.Abs(this.Segments[0].GetRotationAngle(this.Segments[1])), 90);
            }
            else if (type == QuadrangleType.Trapez)
            {
                return this.Segments[0].IsParallel(this.Segments[2]) | this.Segments[1].IsParallel(this.Segments[3]);
            }
            else
            {
                return true;
            }
        }
    }
}
