/*
 * Abstract base for a single outline segment: it stores start and end points, a length and a list
 * of crossings. Geometric queries such as direction, projection and segment area are left to
 * subclasses.
 */
using Wellalor.Geometry.Enums;
using System.Collections.Generic;

namespace Wellalor.Geometry
{
    public abstract class Curve : Geometry
    {
        protected PointXY _startPoint;
        protected PointXY _endPoint;

        protected double _length;
        protected bool _labelWithLength;

        /// <summary>
        /// The list is not created here, so AddCrossing throws a NullReferenceException until a
        /// subclass assigns it.
        /// </summary>
        protected List<Crossing> _crossings;

        public abstract PointXY GetMiddlePoint();

        public abstract PointXY Evaluate(double t);

        public abstract bool IsPointInBuffer(PointXY point, double bufferSize);

        public abstract bool IsParallel(Curve segment);

        public abstract double GetSide(PointXY point);

        public abstract PointXY GetDirection();

        public abstract double GetRotationAngle(Curve segment);

        public abstract int GetRotationDirection(Curve segment);

        public abstract ProjectResult Project(PointXY pt);

        public abstract double GetSegmentArea();

        protected Curve()
        {
            _labelWithLength = false;
        }

        public bool LabelWithLength
        {
            get { return _labelWithLength; }
            set { _labelWithLength = value; }
        }

        /// <summary>
        /// Returns the protected field as a subclass set it; this class never computes the length.
        /// </summary>
        public double Length
        {
            get { return _length; }
        }

        public List<Crossing> Crossings
        {
            get { return _crossings; }
        }

        public PointXY StartPoint
        {
            get { return _startPoint; }
        }

        public PointXY EndPoint
        {
            get { return _endPoint; }
        }

        public void AddCrossing(Crossing crossing)
        {
            _crossings.Add(crossing);
        }

        /// <summary>
        /// Swaps only the two endpoint references and leaves Length and the crossings as they were.
        /// </summary>
        public virtual void Reverse()
        {
            PointXY tempPoint = _startPoint;
            _startPoint = _endPoint;
            _endPoint = tempPoint;
        }
    }
}
