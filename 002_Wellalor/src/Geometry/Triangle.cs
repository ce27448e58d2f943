namespace Wellalor.Geometry
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;

    /// <summary>
    /// class triangle
    /// </summary>
    public class Triangle : Polygon
    {
        /// <summary>
        /// height segment
        /// </summary>
        private Line _heightSegment;

        /// <summary>
        /// bottom segment
        /// </summary>
        private Line _bottomSegement;

        /// <summary>
        /// constructor for class triangle
        /// </summary>
        /// <param name="points">given points for triangle</param>
        /// <exception cref="ArgumentException">value exception</exception>
        public Triangle(ICollection<PointXY> points)
            : base(points)
        {
            // Polygon already rejects fewer than three points, so this rejects more than three.
            if (points.Count != 3)
            {
                throw new ArgumentException("Too many points given for a triangle");
            }

            _heightSegment = this.GetHeightSegment();
            _bottomSegement = this.GetBottomSegment();
        }

        /// <summary>
        /// overridden the area getter method
        /// </summary>
        /// <returns>double value</returns>
        public override double GetArea()
        {
            // Heron's formula from the side lengths, independent of the bottom and height used in
            // the formula string. The two can differ after rounding.
            double side1 = this.Segments[0].Length;
            double side2 = this.Segments[1].Length;
            double side3 = this.Segments[2].Length;
            double p = (side1 + side2 + side3) / 2;
            return Math.Round(Math.Sqrt(Math.Abs(p * (p - side1) * (p - side2) * (p - side3))), Geometry.MassPercision);
        }

        /// <summary>
        /// overridden the area formula method
        /// </summary>
        /// <returns>formula string</returns>
        public override string GetAreaFormula()
        {
            return string.Format("{0:g} * {1:g} / 2", Math.Round(_bottomSegement.Length, Geometry.MassPercision), Math.Round(_heightSegment.Length, Geometry.MassPercision));
        }

        /// <summary>
        /// get the bottom segment of the triangle
        /// </summary>
        /// <returns>bottom line</returns>
        public Line GetBottomSegment()
        {
            // Tracks the smallest absolute turning angle between consecutive segments.
            double maxangle = double.MaxValue;
            int index = 0;
            for (int i = 0; i <= this.Segments.Count - 1; i++)
            {
                int j = (i + 1) % this.Segments.Count;
                double talc = Math.Abs(this.Segments[i].GetRotationAngle(this.Segments[j]));
                if (talc < maxangle)
                {
                    maxangle = talc;
                    index = i;
                }
            }

            // Segment (index + 2) mod 3 is the side opposite the vertex where segments index and
            // index + 1 meet.
            return (Line)this.Segments[(index + 2) % 3];
        }

        /// <summary>
        /// get the height segment of the triangle
        /// </summary>
        /// <returns>height line</returns>
        public Line GetHeightSegment()
        {
            // The end of the segment after the bottom is the vertex opposite it. Its projection
            // gives the foot. Example: bottom (0,0)-(4,0) with apex (1,3) gives foot (1,0), height
            // 3 and formula "4 * 3 / 2".
            PointXY pt1 = this.Segments[(this.Segments.IndexOf(this.GetBottomSegment()) + 1) % 3].EndPoint;
            PointXY pt2 = this.GetBottomSegment().Evaluate(this.GetBottomSegment().Project(pt1).Parameter);
            Line tempLine = new Line(pt1, pt2);
            tempLine.Color = Color.Yellow;
            tempLine.LabelWithLength = true;
            tempLine.MassShowEnabled = true;
            return tempLine;
        }

        /// <summary>
        /// overridden method for display the segment
        /// </summary>
        /// <param name="g">graphic instance</param>
        public override void OnPaint(Graphics g)
        {
            // The bottom gets its label and the height line is drawn only while MassShowEnabled.
            _bottomSegement.LabelWithLength = MassShowEnabled;
            if (MassShowEnabled)
            {
                _heightSegment.OnPaint(g);
            }

            base.OnPaint(g);
        }
    }
}
