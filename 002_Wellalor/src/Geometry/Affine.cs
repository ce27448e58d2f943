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
	}
}
