/*
 * Builds a circular arc through a start, middle and end point, and works out its circle, start
 * angle and signed sweep in degrees. Length, segment area and bounding box are computed once in
 * the constructor. Evaluate walks the sweep with a parameter t, and IsPointInBuffer checks the
 * distance from the circle and then the angular span. Reverse moves the start to the old end and
 * negates the sweep and area.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;


namespace Wellalor.Geometry
{
	public class Arc : Curve
	{
		private PointXY _center;
		private double _radius;
		private double _startAngle;
		private double _sweepAngle;
		private double _area;
		
		public Arc(PointXY startpt, PointXY endpt, PointXY middlept)
		{
			_startPoint = startpt;
			_endPoint = endpt;
			_crossings = new List<Crossing>();
			
			// If the circle cannot be found (radius 0 or center null), the constructor throws
			// ArgumentException.
			CalCenterAndRadius(startpt, middlept, endpt, ref _radius, ref _center);
			if (!(_radius == 0 | _center == null))
			{
				double angle;
				PointXY vecStart;
				PointXY vec2;
				
				vecStart = new PointXY(_startPoint.X - _center.X, _startPoint.Y - _center.Y);
				vec2 = new PointXY(_endPoint.X - _center.X, _endPoint.Y - _center.Y);
				PointXY vecMid = new PointXY(middlept.X - _center.X, middlept.Y - _center.Y);
				
				angle = vecStart.GetAngle();
				double a2 = vec2.GetAngle();
				double m = vecMid.GetAngle();
				// This is the counterclockwise sweep from the start to the end, raised by 360 when
				// it is negative.
				_sweepAngle = a2 - angle;
				if (_sweepAngle < 0)
				{
					_sweepAngle += 360;
				}
				_startAngle = angle;
				
				// If the middle point's angle m is not inside that counterclockwise span, directly
				// or past 360, the arc runs clockwise and the sweep turns negative. Example: start
				// 0, end 90, mid 200 fails both tests, so the sweep becomes -270.
				if (!(_startAngle + _sweepAngle > 360 + m | _startAngle < m & _startAngle + _sweepAngle > m))
				{
					_sweepAngle = -360 + _sweepAngle;
				}
				_length = Math.Abs((_radius * _sweepAngle * Math.PI) / 180);
				// Circular segment area r²/2·(θ − sin θ), with θ in radians, so it carries the
				// sign of the sweep.
				_area = _radius * _radius * 0.5 * (_sweepAngle * Math.PI / 180 - Math.Sin(_sweepAngle * Math.PI / 180));
				
				// calculate bounding box
				double a;
				
				// For a clockwise arc, the scan starts at the end angle with a positive span, so
				// the counterclockwise tests below still apply.
				a = _sweepAngle;
				if (_sweepAngle < 0)
				{
					angle = a2;
					a = -_sweepAngle;
				}
				
				// The box starts from the endpoints and adds each circle extreme (0°, 90°, 180°,
				// 270°) that the span crosses, including wrap-around past 360.
				_boundingBox = new BoundingBox(new PointXY(Math.Min(startpt.X, endpt.X), Math.Min(startpt.Y, endpt.Y)), new PointXY(Math.Max(startpt.X, endpt.X), Math.Max(startpt.Y, endpt.Y)));
				PointXY v_l, v_r, v_b, v_t;
				
				v_r = new PointXY(_center.X + _radius, _center.Y);
				v_b = new PointXY(_center.X, _center.Y - _radius);
				v_l = new PointXY(_center.X - _radius, _center.Y);
				v_t = new PointXY(_center.X, _center.Y + _radius);
				// The right extreme at 0° can only be reached by wrapping past 360.
				if (angle + a > 360)
				{
					_boundingBox = _boundingBox.Union(new BoundingBox(v_r, v_r));
				}
				if (angle + a > 360 + 90 | angle < 90 & angle + a > 90)
				{
					_boundingBox = _boundingBox.Union(new BoundingBox(v_t, v_t));
				}
				if (angle + a > 360 + 180 | angle < 180 & angle + a > 180)
				{
					_boundingBox = _boundingBox.Union(new BoundingBox(v_l, v_l));
				}
				if (angle + a > 360 + 270 | angle < 270 & angle + a > 270)
				{
					_boundingBox = _boundingBox.Union(new BoundingBox(v_b, v_b));
				}
			}
			else
			{
				throw new ArgumentException("Invalid Arguments");
			}
		}
		
		
		public PointXY Center
		{
			get
			{
				return _center;
			}
		}
		public double Radius
		{
			get
			{
				return _radius;
			}
		}
		
		internal double StartAngle
		{
			get
			{
				return _startAngle;
			}
		}
		
		internal double SweepAngle
		{
			get
			{
				return _sweepAngle;
			}
		}
		
		public override void Translate(double dx, double dy)
		{
			_startPoint.Translate(dx, dy);
			_endPoint.Translate(dx, dy);
			_center.Translate(dx, dy);
			_boundingBox.Translate(dx, dy);
		}
		
		public override PointXY GetMiddlePoint()
		{
			return Evaluate(0.5);
		}
		
		/// <summary>
		/// t = 0 gives the start point and t = 1 the end; with start 0 and sweep -270, t = 0.5
		/// lands at -135°.
		/// </summary>
		public override PointXY Evaluate(double t)
		{
			double a = (_startAngle + t * _sweepAngle) * Math.PI / 180;
			
			return new PointXY(_center.X + _radius * Math.Cos(a), _center.Y + _radius * Math.Sin(a));
		}
		
		public override double GetSide(PointXY point)
		{
			return 0;
		}
		
		public override bool IsPointInBuffer(PointXY pt, double bufferSize)
		{
			// The point must lie within bufferSize of the circle, then within the arc's angular
			// span.
			if (Math.Abs(_center.Distance(pt) - _radius) < bufferSize)
			{
				double a = new PointXY(pt.X - _center.X, pt.Y - _center.Y).GetAngle();
				double s = _startAngle;
				double w = _sweepAngle;
				if (w < 0)
				{
					// A clockwise span is rewritten as a counterclockwise one starting at its end;
					// start 0, sweep -270 becomes start 90, sweep 270.
					s = (s + w + 360) % 360;
					w = -w;
				}

				return s + w > 360 + a | (s < a & s + w > a);
			}
			return false;
		}
		
		public override void OnPaint(Graphics g)
		{
			// Sweeps of 0.1 degree or less are not drawn.
			if (Math.Abs(_sweepAngle) > 0.1)
			{
				RectangleF r = new RectangleF((float)(_center.X - _radius), (float)(_center.Y - _radius), (float)(2 * _radius), (float)(2 * _radius));

				// The width is divided by the transform's first element, so under a pure scale the
				// stroke stays about 2 device units wide.
				Pen pen = new Pen(_color, 2 / g.Transform.Elements[0]);
				try
				{
					g.DrawArc(pen, r, (float)_startAngle, (float)_sweepAngle);
				}
				finally
				{
					if (pen != null)
						((IDisposable)pen).Dispose();
				}
			}
		}
		
		public override double GetRotationAngle(Curve segment)
		{
			double num = default;
			return num;
		}
		
		public override int GetRotationDirection(Curve segment)
		{
			return 0;
		}
		
		
		public override PointXY GetDirection()
		{
			throw new InvalidOperationException("");
		}
		
		public override ProjectResult Project(PointXY pt)
		{
			throw new NotSupportedException();
		}
		
		public override bool IsParallel(Curve segment)
		{
			if (!(segment is Arc))
				return false;
			return false;
		}
		public override double GetSegmentArea()
		{
			return _area;
		}
		public override void Reverse()
		{
			base.Reverse();
			// The new start is the old end angle; start 350, sweep 30 becomes start 20, sweep -30.
			_startAngle = (_startAngle + _sweepAngle + 360) % 360;
			_sweepAngle = -_sweepAngle;
			_area = -_area;
		}
		
		
		
		/// <summary>
		/// Solves x² + y² − d·x − c·y + e = 0 through the three points, giving center (d/2, c/2)
		/// and radius √(d²/4 + c²/4 − e).
		/// </summary>
		private void CalCenterAndRadius(PointXY pt1, PointXY pt2, PointXY pt3, ref double radius, ref PointXY center)
		{
			double x_delta_a = pt3.X - pt1.X;
			double x_delta_b = pt2.X - pt1.X;
			double y_delta_a = pt2.Y - pt1.Y;
			double y_delta_b = pt3.Y - pt1.Y;
			
			
			double aSqr = pt1.X * pt1.X + pt1.Y * pt1.Y;
			double bSqr = pt2.X * pt2.X + pt2.Y * pt2.Y;
			double cSqr = pt3.X * pt3.X + pt3.Y * pt3.Y;

			try
			{

				// Collinear points make this denominator zero, which produces an infinite or NaN
				// result that the check below catches.
				double c = ((bSqr - aSqr) * x_delta_a - (cSqr - aSqr) * x_delta_b) / (y_delta_a * x_delta_a - y_delta_b * x_delta_b);
				
				// Uses whichever equation has a nonzero X difference, so start and middle may
				// share an X.
				double d = x_delta_b != 0 ? (bSqr - aSqr - c * y_delta_a) / (x_delta_b) : (cSqr - aSqr - c * y_delta_b) / (x_delta_a);
				
				double e = -aSqr + d * pt1.X + c * pt1.Y;
				
				center = new PointXY(d / 2, c / 2);
			
				radius = Math.Sqrt(d * d / 4 + c * c / 4 - e);
				if (double.IsNaN(radius) || double.IsInfinity(radius))
				{
					center = null;
					radius = 0;
				}
			}
			catch (Exception ex)
			{
				// On failure the error is recorded and cleared, and center null with radius 0
				// makes the constructor throw.
				ProjectData.SetProjectError(ex);
				center = null;
				radius = 0;
				
				ProjectData.ClearProjectError();
			}
		}
	}
}
