namespace Wellalor.Geometry
{
    using Wellalor.Geometry.Enums;
    using System;
    using System.Collections.Generic;
    using System.Drawing;

    /// <summary>
    /// class rectangle
    /// </summary>
    public class Rectangle : Quadrangle
    {
        /// <summary>
        /// width of rectangle
        /// </summary>
        private double _width;

        /// <summary>
        /// height of rectangle
        /// </summary>
        private double _height;

        /// <summary>
        /// constructor for class rectangle
        /// </summary>
        /// <param name="points">given points</param>
        /// <exception cref="ArgumentException">value exception</exception>
        public Rectangle(ICollection<PointXY> points)
            : base(points)
        {
            if (!this.CheckType(QuadrangleType.Rechtangle))
            {
                throw new ArgumentException("Invalid points for a rechtangle");
            }

            // Width is side 0 and height is side 1 in point order, not by axis.
            _width = this.Segments[0].Length;
            _height = this.Segments[1].Length;
        }

        /// <summary>
        /// constructor for class rectangle
        /// </summary>
        /// <param name="minPt">min value point</param>
        /// <param name="maxPt">max value point</param>
        /// <exception cref="ArgumentException">value exception</exception>
        public Rectangle(PointXY minPt, PointXY maxPt)
        {
            // minPt must be strictly left of and below maxPt, so zero width or height throws.
            if (minPt == null | maxPt == null || !(minPt.X < maxPt.X & minPt.Y < maxPt.Y))
            {
                throw new ArgumentException("Invalid Parameter");
            }

            // Nodes go min, (max.X, min.Y), max, (min.X, max.Y). Example: (0,0),(4,3) gives width
            // 4, height 3, area 12 and formula "4 * 3".
            _nodes.Add(minPt);
            _nodes.Add(new PointXY(maxPt.X, minPt.Y));
            _nodes.Add(maxPt);
            _nodes.Add(new PointXY(minPt.X, maxPt.Y));

            _width = maxPt.X - minPt.X;
            _height = maxPt.Y - minPt.Y;

            this.Update();
        }

        /// <summary>
        /// get width of rectangle
        /// </summary>
        public double Width { get => _width; }

        /// <summary>
        /// get height of rectangle
        /// </summary>
        public double Height { get => _height; }

        /// <summary>
        /// overridden the area getter method
        /// </summary>
        /// <returns>double value</returns>
        public override double GetArea()
        {
            return Math.Round(_width * _height, Geometry.MassPercision);
        }

        /// <summary>
        /// overridden the area formula method
        /// </summary>
        /// <returns>formula string</returns>
        public override string GetAreaFormula()
        {
            // The sides are rounded before formatting, so the printed product can differ from
            // GetArea in the last digit.
            return string.Format("{0:g} * {1:g}", Math.Round(_width, Geometry.MassPercision), Math.Round(_height, Geometry.MassPercision));
        }

        /// <summary>
        /// overridden method for display the segment
        /// </summary>
        /// <param name="g">graphic instance</param>
        public override void OnPaint(Graphics g)
        {
            // Only two adjacent sides get length labels, one for each factor in the formula.
            Segments[0].LabelWithLength = MassShowEnabled;
            Segments[1].LabelWithLength = MassShowEnabled;
            base.OnPaint(g);
        }
    }
}
