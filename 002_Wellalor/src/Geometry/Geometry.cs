/*
 * Common base for every drawable shape and for points: it keeps an ID from a shared static
 * counter, the outline colour, a bounding box that derived types fill in, selection flags, a tag
 * and the mass-display flag. Derived types must paint and translate themselves.
 */
using System;
using System.Drawing;
using Wellalor.Geometry.Enums;

namespace Wellalor.Geometry
{
    public abstract class Geometry
    {
        #region Instance Fields
        public bool MassShowEnabled;
        private Int32 _id;
        protected Color _color;
        protected BoundingBox _boundingBox;
        private Object _tag = null;
        private Boolean _Selectable;
        private Boolean _Selected;
        #endregion

        #region Constructors
        public Boolean Selectable
        {
            get
            {
                return _Selectable;
            }
            set
            {
                _Selectable = value;
            }
        }
        public Boolean Selected
        {
            get
            {
                return _Selected;
            }
            set
            {
                _Selected = value;
            }
        }

        /// <summary>
        /// Each new object, points included, takes the counter's value as its ID and advances it,
        /// so objects made in sequence get 0, 1, 2 and so on.
        /// </summary>
        public Geometry()
        {
            MassShowEnabled = false;
            Selectable = false;
            Selected = false;
            _color = Color.Black; //create/change object colors
            _id = GeometryID;
            ++GeometryID;
        }
    	#endregion

        public Color Color
        {
            get { return _color; }
            set { _color = value; }
        }

        public Int32 ID
        {
            get { return _id; }
            set
            {
                _id = value;
                // Assigning an ID at or above the counter moves the counter past it. Example: with
                // the counter at 3, setting ID 3 makes the next new object get 4.
                if (value >= GeometryID) GeometryID = value + 1;
            }
        }

        public Object Tag
        {
            get { return _tag; }
            set { _tag = value; }
        }

        public BoundingBox BoundingBox
        {
            get { return _boundingBox; }
        }

        public abstract void OnPaint(Graphics graphics);
        public abstract void Translate(double dx, double dy);

        public static bool Debugging = false;
        /// <summary>
        /// Number of decimals used when rounding areas and printed line lengths.
        /// </summary>
        public static int MassPercision = 4;
        public static WindingOrder WindingOrder = WindingOrder.Clockwise;
        private static int GeometryID = 0;
    }
}
