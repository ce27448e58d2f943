using System;
using System.Drawing.Drawing2D;


namespace Wellalor.Geometry
{
	public partial class Affine
	{
		private Matrix _matrix;
		public float rot;
		public float scalex;
		public float scaley;
		public float shearx;
		public float sheary;
		
		public Single offsetx
		{
			get
			{
				return _matrix.OffsetX;
			}
		}
		public Single offsety
		{
			get
			{
				return _matrix.OffsetY;
			}
		}
		
		public Affine(Matrix m)
		{
			_matrix = m;
			Decompose();
		}
		
		/// <summary>
		/// An identity matrix has unit scale, no shear and no rotation, so no decomposition is
		/// needed.
		/// </summary>
		public Affine()
		{
			_matrix = new Matrix();
			scalex = 1.0f;
			scaley = 1.0f;
			shearx = 0;
			sheary = 0;
			rot = 0;
		}
		
		/// <summary>
		/// Splits the matrix into the scale, x shear and rotation (degrees) that Matrix.Scale,
		/// Shear(shearx, 0) and Rotate, each prepended to the one after it, build back.
		/// </summary>
		private void Decompose()
		{
			float[] m = _matrix.Elements;
			scalex = (float)Math.Sqrt(m[0] * m[0] + m[1] * m[1]);
			scaley = (m[0] * m[3] - m[1] * m[2]) / scalex;
			shearx = (m[0] * m[2] + m[1] * m[3]) / (scalex * scaley);
			sheary = 0;
			rot = (float)(Math.Atan2(m[1], m[0]) * 180 / Math.PI);
		}
	}
}
