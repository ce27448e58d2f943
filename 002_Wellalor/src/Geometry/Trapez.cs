namespace Wellalor.Geometry
{
    using Wellalor.Geometry.Enums;
    using System;
    using System.Collections.Generic;
    using System.Drawing;

    /// <summary>
    /// class trapez
    /// </summary>
    public class Trapez : Quadrangle
    {
        /// <summary>
        /// upper line
        /// </summary>
        private Line _upper;

        /// <summary>
        /// under line
        /// </summary>
        private Line _under;

        /// <summary>
        /// height line
        /// </summary>
        private Line _heightLine;

        /// <summary>
        /// constructor for class trapez
        /// </summary>
        /// <param name="points">given points for constructing the trapez</param>
        /// <exception cref="ArgumentException">value exception</exception>
        public Trapez(ICollection<PointXY> points)
            : base(points)
        {
            if (!this.CheckType(QuadrangleType.Trapez))
            {
                throw new ArgumentException("Invalid points to contruct a trapez");
            }

            // Sides 0 and 2 are taken when parallel, otherwise sides 1 and 3.
            if (this.Segments[0].IsParallel(this.Segments[2]))
            {
                _upper = (Line)this.Segments[0];
                _under = (Line)this.Segments[2];
            }
            else
            {
                _upper = (Line)this.Segments[1];
                _under = (Line)this.Segments[3];
            }

            // _upper always holds the shorter of the parallel pair.
            if (_upper.Length > _under.Length)
            {
                Line templine = _upper;
                _upper = _under;
                _under = templine;
            }

            _heightLine = this.GetHeightSegment();
        }

        /// <summary>
        /// get height line trapez
        /// </summary>
        /// <returns>height line</returns>
        public Line GetHeightSegment()
        {
            // The height runs from the midpoint of the shorter side to its projection on the
            // longer one. Example: parallel sides 2 and 6 at distance 3 give (2 + 6) * 3 / 2 = 12.
            PointXY pt2 = this._under.Evaluate(this._under.Project(this._upper.GetMiddlePoint()).Parameter);
            Line tempLine = new Line(this._upper.GetMiddlePoint(), pt2);
            tempLine.Color = Color.Yellow;
            tempLine.LabelWithLength = true;
            tempLine.MassShowEnabled = true;
            return tempLine;
        }

        /// <summary>
        /// overridden the area getter method
        /// </summary>
        /// <returns>double value</returns>
        public override double GetArea()
        {
            return Math.Round((_upper.Length + _under.Length) * _heightLine.Length / 2, Geometry.MassPercision);
        }

        /// <summary>
        /// overridden the area formula method
        /// </summary>
        /// <returns>formula string</returns>
        public override string GetAreaFormula()
        {
            return string.Format("( {0:g} + {1:g} ) * {2:g} / 2", Math.Round(_upper.Length, Geometry.MassPercision),
                                                     Math.Round(_under.Length, Geometry.MassPercision),
                                                     Math.Round(_heightLine.Length, Geometry.MassPercision));
        }

        /// <summary>
        /// overridden method for display the segment
        /// </summary>
        /// <param name="g">graphic instance</param>
        public override void OnPaint(Graphics g)
        {
            // Labels cover the two parallel sides; the height line, drawn only when enabled, gives
            // the third number of the formula.
            _upper.LabelWithLength = MassShowEnabled;
            _under.LabelWithLength = MassShowEnabled;
            if (MassShowEnabled)
            {
                _heightLine.OnPaint(g);
            }

            base.OnPaint(g);
        }
    }
}
