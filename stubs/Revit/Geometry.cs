// Stand-in for the Revit API's geometry (Autodesk.Revit.DB): points, transforms, lines/arcs/splines, curve loops, and solids made of planar faces.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public class XYZ
    {
        const double Tol = 1e-9;
        public XYZ() { }
        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public static XYZ Zero => new XYZ(0, 0, 0);
        public static XYZ BasisX => new XYZ(1, 0, 0);
        public static XYZ BasisY => new XYZ(0, 1, 0);
        public static XYZ BasisZ => new XYZ(0, 0, 1);
        public static XYZ operator +(XYZ a, XYZ b) => new XYZ(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        public static XYZ operator -(XYZ a, XYZ b) => new XYZ(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static XYZ operator -(XYZ a) => new XYZ(-a.X, -a.Y, -a.Z);
        public static XYZ operator *(XYZ a, double d) => new XYZ(a.X * d, a.Y * d, a.Z * d);
        public static XYZ operator *(double d, XYZ a) => a * d;
        public static XYZ operator /(XYZ a, double d) => new XYZ(a.X / d, a.Y / d, a.Z / d);
        public XYZ Add(XYZ b) => this + b;
        public XYZ Subtract(XYZ b) => this - b;
        public XYZ Multiply(double d) => this * d;
        public XYZ Divide(double d) => this / d;
        public XYZ Negate() => -this;
        public double GetLength() => Math.Sqrt(X * X + Y * Y + Z * Z);
        public XYZ Normalize() { var l = GetLength(); return l < Tol ? Zero : this / l; }
        public double DistanceTo(XYZ b) => (this - b).GetLength();
        public double DotProduct(XYZ b) => X * b.X + Y * b.Y + Z * b.Z;
        public XYZ CrossProduct(XYZ b) => new XYZ(Y * b.Z - Z * b.Y, Z * b.X - X * b.Z, X * b.Y - Y * b.X);
        public double AngleTo(XYZ b) => Math.Acos(Math.Max(-1, Math.Min(1, Normalize().DotProduct(b.Normalize()))));
        public bool IsAlmostEqualTo(XYZ b) => IsAlmostEqualTo(b, Tol);
        public bool IsAlmostEqualTo(XYZ b, double tol) => !(b is null) && DistanceTo(b) <= tol;
        public bool IsZeroLength() => GetLength() < Tol;
        public bool IsUnitLength() => Math.Abs(GetLength() - 1) < Tol;
        public override string ToString() => $"({X:0.000000000}, {Y:0.000000000}, {Z:0.000000000})";
    }

    public class UV
    {
        public UV() { }
        public UV(double u, double v) { U = u; V = v; }
        public double U { get; }
        public double V { get; }
        public static UV Zero => new UV(0, 0);
        public static UV operator +(UV a, UV b) => new UV(a.U + b.U, a.V + b.V);
        public static UV operator -(UV a, UV b) => new UV(a.U - b.U, a.V - b.V);
        public static UV operator *(UV a, double d) => new UV(a.U * d, a.V * d);
        public UV Add(UV b) => this + b;
        public UV Multiply(double d) => this * d;
        public UV Divide(double d) => this * (1 / d);
        public UV Subtract(UV b) => this - b;
        public double DistanceTo(UV b) => Math.Sqrt((U - b.U) * (U - b.U) + (V - b.V) * (V - b.V));
        public bool IsAlmostEqualTo(UV b) => DistanceTo(b) < 1e-9;
        public override string ToString() => $"({U}, {V})";
    }

    public class Transform
    {
        public Transform(Transform t) { Origin = t.Origin; BasisX = t.BasisX; BasisY = t.BasisY; BasisZ = t.BasisZ; }
        Transform(XYZ o, XYZ x, XYZ y, XYZ z) { Origin = o; BasisX = x; BasisY = y; BasisZ = z; }
        public static Transform Identity => new Transform(XYZ.Zero, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ);
        public XYZ Origin { get; set; }
        public XYZ BasisX { get; set; }
        public XYZ BasisY { get; set; }
        public XYZ BasisZ { get; set; }
        public bool IsIdentity => Origin.IsZeroLength() && BasisX.IsAlmostEqualTo(XYZ.BasisX) && BasisY.IsAlmostEqualTo(XYZ.BasisY) && BasisZ.IsAlmostEqualTo(XYZ.BasisZ);
        public double Scale => BasisX.GetLength();
        public XYZ OfVector(XYZ v) => BasisX * v.X + BasisY * v.Y + BasisZ * v.Z;
        public XYZ OfPoint(XYZ p) => Origin + OfVector(p);
        public static Transform CreateTranslation(XYZ v) { var t = Identity; t.Origin = v; return t; }
        public static Transform CreateRotation(XYZ axis, double angle) => CreateRotationAtPoint(axis, angle, XYZ.Zero);
        public static Transform CreateRotationAtPoint(XYZ axis, double a, XYZ p)
        {
            var k = axis.Normalize();
            XYZ R(XYZ v) => v * Math.Cos(a) + k.CrossProduct(v) * Math.Sin(a) + k * (k.DotProduct(v) * (1 - Math.Cos(a)));
            var t = new Transform(XYZ.Zero, R(XYZ.BasisX), R(XYZ.BasisY), R(XYZ.BasisZ));
            t.Origin = p - t.OfVector(p);
            return t;
        }
        /// <summary>this ∘ right: applies right first.</summary>
        public Transform Multiply(Transform r) => new Transform(OfPoint(r.Origin), OfVector(r.BasisX), OfVector(r.BasisY), OfVector(r.BasisZ));
        public static Transform operator *(Transform a, Transform b) => a.Multiply(b);
        public Transform Inverse
        {
            get
            {
                XYZ a = BasisX, b = BasisY, c = BasisZ;
                var det = a.DotProduct(b.CrossProduct(c));
                if (Math.Abs(det) < 1e-12) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transform can't be inverted.");
                // rows of the inverse of the matrix with columns a, b, c
                var r0 = b.CrossProduct(c) / det; var r1 = c.CrossProduct(a) / det; var r2 = a.CrossProduct(b) / det;
                var t = new Transform(XYZ.Zero, new XYZ(r0.X, r1.X, r2.X), new XYZ(r0.Y, r1.Y, r2.Y), new XYZ(r0.Z, r1.Z, r2.Z));
                t.Origin = -t.OfVector(Origin);
                return t;
            }
        }
    }

    public class BoundingBoxXYZ
    {
        public XYZ Min { get; set; } = XYZ.Zero;
        public XYZ Max { get; set; } = XYZ.Zero;
        public Transform Transform { get; set; } = Transform.Identity;
        public bool Enabled { get; set; } = true;
    }
    public class BoundingBoxUV
    {
        public BoundingBoxUV(double u0, double v0, double u1, double v1) { Min = new UV(u0, v0); Max = new UV(u1, v1); }
        public UV Min { get; }
        public UV Max { get; }
    }

    public class Options
    {
        public bool IncludeNonVisibleObjects { get; set; }
        public bool ComputeReferences { get; set; }
        public View View { get; set; }
    }

    /// <summary>
    /// GraphicsStyleId is always invalid and IsElementGeometry is always true in this stub, unlike
    /// Revit, which reports the graphics style assigned to each object and where the geometry came
    /// from.
    /// </summary>
    public abstract class GeometryObject { public ElementId GraphicsStyleId => ElementId.InvalidElementId; public bool IsElementGeometry => true; }

    public class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        readonly List<GeometryObject> items;
        internal GeometryElement(IEnumerable<GeometryObject> o) { items = o.ToList(); }
        public IEnumerator<GeometryObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        /// <summary>
        /// Only solids are transformed here; curves, instances and other objects pass through
        /// unchanged, unlike Revit, which transforms every object in the element.
        /// </summary>
        public GeometryElement GetTransformed(Transform t) => new GeometryElement(items.Select(o => o is Solid s ? s.Transformed(t) : o));
    }

    public class GeometryInstance : GeometryObject
    {
        readonly GeometryElement symbol;
        internal GeometryInstance(GeometryElement g, Transform t) { symbol = g; Transform = t; }
        public Transform Transform { get; }
        public GeometryElement GetSymbolGeometry() => symbol;
        public GeometryElement GetInstanceGeometry() => symbol.GetTransformed(Transform);
    }

    public class IntersectionResult
    {
        public XYZ XYZPoint { get; internal set; }
        public UV UVPoint { get; internal set; }
        public double Parameter { get; internal set; }
        public double Distance { get; internal set; }
    }
    public class IntersectionResultArray : IEnumerable
    {
        internal readonly List<IntersectionResult> items = new List<IntersectionResult>();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IntersectionResult this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    // ---------------- curves ----------------
    public abstract class Curve : GeometryObject
    {
        internal double p0, p1; internal bool bound = true;
        public bool IsBound => bound;
        public abstract XYZ At(double p);
        public double GetEndParameter(int i) => i == 0 ? p0 : p1;
        public XYZ GetEndPoint(int i) { if (!bound) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The curve is unbound."); return At(i == 0 ? p0 : p1); }
        public XYZ Evaluate(double p, bool normalized) => At(normalized ? p0 + p * (p1 - p0) : p);
        public double ComputeNormalizedParameter(double p) => (p - p0) / (p1 - p0);
        public double ComputeRawParameter(double n) => p0 + n * (p1 - p0);
        /// <summary>
        /// Except for lines and arcs, length here is summed over a fixed tessellation and so only
        /// approximates the curve, unlike Revit, which computes it from the curve itself.
        /// </summary>
        public virtual double Length => bound ? Tessellate().Zip(Tessellate().Skip(1), (a, b) => a.DistanceTo(b)).Sum() : double.PositiveInfinity;
        public double ApproximateLength => Length;
        public void MakeBound(double a, double b) { p0 = a; p1 = b; bound = true; }
        public void MakeUnbound() { bound = false; p0 = -1e6; p1 = 1e6; }
        public Curve Clone() => (Curve)MemberwiseClone();
        public abstract Curve CreateTransformed(Transform t);
        /// <summary>
        /// Curves without an override reverse into a PolyCurve through their tessellated points, so
        /// the result is no longer a spline of the same type, unlike Revit, which keeps the curve
        /// type.
        /// </summary>
        public virtual Curve CreateReversed() => new PolyCurve(Tessellate().AsEnumerable().Reverse().ToList());
        public virtual List<XYZ> Tessellate() => Enumerable.Range(0, 33).Select(i => At(p0 + i * (p1 - p0) / 32)).ToList();

        /// <summary>The nearest point of the (bound) curve; parameters clamp to the ends.</summary>
        public virtual IntersectionResult Project(XYZ p)
        {
            double best = p0, bd = double.MaxValue;
            for (int i = 0; i <= 200; i++) { var t = p0 + i * (p1 - p0) / 200; var d = At(t).DistanceTo(p); if (d < bd) { bd = d; best = t; } }
            var h = (p1 - p0) / 200;
            for (int k = 0; k < 60; k++) { h /= 2; foreach (var t in new[] { best - h, best + h }) if (t >= p0 && t <= p1 && At(t).DistanceTo(p) < bd) { bd = At(t).DistanceTo(p); best = t; } }
            return new IntersectionResult { XYZPoint = At(best), Parameter = best, Distance = bd };
        }
        public SetComparisonResult Intersect(Curve c) => Intersect(c, out _);
        /// <summary>Crossings of the two curves (as polylines unless both are lines); Overlap when they meet in points, Equal when they coincide.</summary>
        public virtual SetComparisonResult Intersect(Curve c, out IntersectionResultArray r)
        {
            r = new IntersectionResultArray();
            var a = Tessellate(); var b = c.Tessellate();
            for (int i = 0; i + 1 < a.Count; i++)
                for (int j = 0; j + 1 < b.Count; j++)
                {
                    var x = Line.SegmentCross(a[i], a[i + 1], b[j], b[j + 1]);
                    if (x != null && !r.items.Any(q => q.XYZPoint.IsAlmostEqualTo(x, 1e-7))) r.items.Add(new IntersectionResult { XYZPoint = x, Parameter = Project(x).Parameter });
                }
            return r.Size > 0 ? SetComparisonResult.Overlap : SetComparisonResult.Disjoint;
        }
    }

    /// <summary>A curve through points (used for splines and reversed curves).</summary>
    internal class PolyCurve : Curve
    {
        internal List<XYZ> pts;
        internal PolyCurve(List<XYZ> p) { pts = p; p0 = 0; p1 = 1; }
        public override XYZ At(double t)
        {
            var n = pts.Count - 1; if (n == 0) return pts[0];
            var x = Math.Max(0, Math.Min(n, t * n)); var i = Math.Min(n - 1, (int)x);
            return pts[i] + (pts[i + 1] - pts[i]) * (x - i);
        }
        public override List<XYZ> Tessellate() => pts.ToList();
        public override Curve CreateTransformed(Transform t) => new PolyCurve(pts.Select(t.OfPoint).ToList());
    }

    public class Line : Curve
    {
        XYZ origin, dir;
        public XYZ Origin => origin;
        public XYZ Direction => dir;
        public override XYZ At(double t) => origin + dir * t;
        public static Line CreateBound(XYZ a, XYZ b)
        {
            if (a.DistanceTo(b) < 1e-6) throw new Autodesk.Revit.Exceptions.ArgumentsInconsistentException("The points are too close to make a line.");
            return new Line { origin = a, dir = (b - a).Normalize(), p0 = 0, p1 = a.DistanceTo(b) };
        }
        public static Line CreateUnbound(XYZ o, XYZ d) { var l = new Line { origin = o, dir = d.Normalize() }; l.MakeUnbound(); return l; }
        public override double Length => bound ? p1 - p0 : double.PositiveInfinity;
        public override List<XYZ> Tessellate() => new List<XYZ> { At(p0), At(p1) };
        public override Curve CreateTransformed(Transform t) => new Line { origin = t.OfPoint(origin), dir = t.OfVector(dir).Normalize(), p0 = p0, p1 = p1, bound = bound };
        public override Curve CreateReversed() => CreateBound(GetEndPoint(1), GetEndPoint(0));
        public override IntersectionResult Project(XYZ p)
        {
            var t = (p - origin).DotProduct(dir);
            if (bound) t = Math.Max(p0, Math.Min(p1, t));
            return new IntersectionResult { XYZPoint = At(t), Parameter = t, Distance = At(t).DistanceTo(p) };
        }
        public override SetComparisonResult Intersect(Curve c, out IntersectionResultArray r)
        {
            if (!(c is Line l)) return base.Intersect(c, out r);
            r = new IntersectionResultArray();
            var n = dir.CrossProduct(l.dir);
            if (n.GetLength() < 1e-9)
            {
                if ((l.origin - origin).CrossProduct(dir).GetLength() > 1e-9) return SetComparisonResult.Disjoint;
                if (!bound || !l.bound) return SetComparisonResult.Equal;
                double a = (l.At(l.p0) - origin).DotProduct(dir), b = (l.At(l.p1) - origin).DotProduct(dir);
                double lo = Math.Max(p0, Math.Min(a, b)), hi = Math.Min(p1, Math.Max(a, b));
                if (hi < lo - 1e-9) return SetComparisonResult.Disjoint;
                return Math.Abs(lo - p0) < 1e-9 && Math.Abs(hi - p1) < 1e-9 && Math.Abs(Math.Min(a, b) - p0) < 1e-9 && Math.Abs(Math.Max(a, b) - p1) < 1e-9 ? SetComparisonResult.Equal : SetComparisonResult.Overlap;
            }
            // closest points of the two carrier lines
            var w = origin - l.origin; double bb = dir.DotProduct(l.dir), d = dir.DotProduct(w), e = l.dir.DotProduct(w), den = 1 - bb * bb;
            double s = (bb * e - d) / den, u = (e - bb * d) / den;
            if (At(s).DistanceTo(l.At(u)) > 1e-7) return SetComparisonResult.Disjoint;
            if (bound && (s < p0 - 1e-9 || s > p1 + 1e-9) || l.bound && (u < l.p0 - 1e-9 || u > l.p1 + 1e-9)) return SetComparisonResult.Disjoint;
            r.items.Add(new IntersectionResult { XYZPoint = At(s), Parameter = s, UVPoint = new UV(s, u) });
            return SetComparisonResult.Overlap;
        }
        /// <summary>Crossing point of two segments, or null.</summary>
        internal static XYZ SegmentCross(XYZ a, XYZ b, XYZ c, XYZ d)
        {
            if (a.DistanceTo(b) < 1e-9 || c.DistanceTo(d) < 1e-9) return null;
            return CreateBound(a, b).Intersect(CreateBound(c, d), out var r) == SetComparisonResult.Overlap && r.Size > 0 ? r[0].XYZPoint : null;
        }
    }

    public class Arc : Curve
    {
        XYZ center, xAxis, yAxis; double radius;
        public XYZ Center => center;
        public double Radius => radius;
        public XYZ XDirection => xAxis;
        public XYZ YDirection => yAxis;
        public XYZ Normal => xAxis.CrossProduct(yAxis);
        public override XYZ At(double a) => center + xAxis * (radius * Math.Cos(a)) + yAxis * (radius * Math.Sin(a));
        public override double Length => bound ? radius * (p1 - p0) : 2 * Math.PI * radius;
        /// <summary>
        /// The axes are only normalized and never checked for being perpendicular, unlike Revit,
        /// which throws when xAxis and yAxis are not unit length and perpendicular.
        /// </summary>
        public static Arc Create(XYZ c, double r, double a0, double a1, XYZ x, XYZ y) => new Arc { center = c, radius = r, xAxis = x.Normalize(), yAxis = y.Normalize(), p0 = a0, p1 = a1 };
        /// <summary>The arc from end0 to end1 through pointOnArc.</summary>
        public static Arc Create(XYZ e0, XYZ e1, XYZ m)
        {
            XYZ a = e1 - e0, b = m - e0, n = a.CrossProduct(b);
            if (n.GetLength() < 1e-9) throw new Autodesk.Revit.Exceptions.ArgumentsInconsistentException("The points are collinear.");
            var c = e0 + (n.CrossProduct(a) * b.DotProduct(b) + b.CrossProduct(n) * a.DotProduct(a)) / (2 * n.DotProduct(n));
            var x = (e0 - c).Normalize(); var y = n.Normalize().CrossProduct(x);
            double Ang(XYZ p) { var v = p - c; var t = Math.Atan2(v.DotProduct(y), v.DotProduct(x)); return t < 0 ? t + 2 * Math.PI : t; }
            if (Ang(m) > Ang(e1)) y = -y; // run from end0 through the middle point
            return new Arc { center = c, radius = e0.DistanceTo(c), xAxis = x, yAxis = y, p0 = 0, p1 = Ang(e1) };
        }
        public override Curve CreateTransformed(Transform t) => new Arc { center = t.OfPoint(center), xAxis = t.OfVector(xAxis), yAxis = t.OfVector(yAxis), radius = radius * t.Scale, p0 = p0, p1 = p1, bound = bound };
        public override Curve CreateReversed() => Create(GetEndPoint(1), GetEndPoint(0), Evaluate(0.5, true));
        public override IntersectionResult Project(XYZ p)
        {
            var v = p - center; var t = Math.Atan2(v.DotProduct(yAxis), v.DotProduct(xAxis));
            while (t < p0) t += 2 * Math.PI;
            if (bound && t > p1) t = At(p0).DistanceTo(p) <= At(p1).DistanceTo(p) ? p0 : p1;
            return new IntersectionResult { XYZPoint = At(t), Parameter = t, Distance = At(t).DistanceTo(p) };
        }
    }

    public class NurbSpline : Curve
    {
        PolyCurve poly;
        public IList<XYZ> CtrlPoints => poly.pts.ToList();
        public DoubleArray Weights { get; private set; }
        /// <summary>
        /// Evaluation runs along straight segments between the control points, and the weights are
        /// stored but never used, so this is not a true NURBS curve, unlike Revit's, which in
        /// general does not pass through interior control points.
        /// </summary>
        public override XYZ At(double t) => poly.At(t);
        public static Curve CreateCurve(IList<XYZ> pts, IList<double> w) => new NurbSpline { poly = new PolyCurve(pts.ToList()), Weights = new DoubleArray(w), p0 = 0, p1 = 1 };
        public override Curve CreateTransformed(Transform t) => new NurbSpline { poly = new PolyCurve(poly.pts.Select(t.OfPoint).ToList()), Weights = Weights, p0 = p0, p1 = p1 };
    }
    public class HermiteSpline : Curve
    {
        PolyCurve poly;
        public IList<XYZ> ControlPoints => poly.pts.ToList();
        public bool IsPeriodic { get; private set; }
        /// <summary>
        /// The points are joined by straight segments, and IsPeriodic is stored but never affects
        /// the shape, unlike Revit, which interpolates a smooth Hermite curve through them.
        /// </summary>
        public override XYZ At(double t) => poly.At(t);
        public static HermiteSpline Create(IList<XYZ> pts, bool periodic) => new HermiteSpline { poly = new PolyCurve(pts.ToList()), IsPeriodic = periodic, p0 = 0, p1 = 1 };
        public override Curve CreateTransformed(Transform t) => new HermiteSpline { poly = new PolyCurve(poly.pts.Select(t.OfPoint).ToList()), IsPeriodic = IsPeriodic, p0 = p0, p1 = p1 };
    }
    public class DoubleArray : IEnumerable
    {
        readonly List<double> items;
        internal DoubleArray(IEnumerable<double> d) { items = d.ToList(); }
        public int Size => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class CurveArray : IEnumerable
    {
        readonly List<Curve> items = new List<Curve>();
        public void Append(Curve c) => items.Add(c);
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public Curve this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class CurveLoop : IEnumerable<Curve>
    {
        readonly List<Curve> items = new List<Curve>();
        /// <summary>
        /// Curves are added without any check that they join end to end, unlike Revit, which throws
        /// when the curves are not contiguous; Append below likewise checks nothing.
        /// </summary>
        public static CurveLoop Create(IList<Curve> c) { var l = new CurveLoop(); l.items.AddRange(c); return l; }
        public void Append(Curve c) => items.Add(c);
        public int NumberOfCurves() => items.Count;
        public double GetExactLength() => items.Sum(c => c.Length);
        /// <summary>Open unless each curve starts where the one before ended and the last ends at the first's start.</summary>
        public bool IsOpen()
        {
            if (items.Count == 0) return true;
            for (int i = 0; i < items.Count; i++)
                if (!items[i].GetEndPoint(1).IsAlmostEqualTo(items[(i + 1) % items.Count].GetEndPoint(0), 1e-5)) return true;
            return false;
        }
        public IEnumerator<Curve> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    // ---------------- solids and faces ----------------
    public class Edge : GeometryObject
    {
        readonly Curve curve; readonly Face face;
        internal Edge(Curve c, Face f) { curve = c; face = f; }
        public Curve AsCurve() => curve;
        /// <summary>
        /// The face argument is ignored and the edge's own curve is returned as is, unlike Revit,
        /// which orients the curve to follow the given face.
        /// </summary>
        public Curve AsCurveFollowingFace(Face f) => curve;
        public List<XYZ> Tessellate() => curve.Tessellate();
        public XYZ Evaluate(double p) => curve.Evaluate(p, true);
        public double ApproximateLength => curve.Length;
        /// <summary>
        /// The index is ignored and the one face that built the edge is returned, unlike Revit,
        /// where an edge borders two faces and the index picks one of them.
        /// </summary>
        public Face GetFace(int i) => face;
    }
    public class EdgeArray : IEnumerable
    {
        internal readonly List<Edge> items = new List<Edge>();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public Edge this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
    public class EdgeArrayArray : IEnumerable
    {
        internal readonly List<EdgeArray> items = new List<EdgeArray>();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public EdgeArray this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
    public class FaceArray : IEnumerable
    {
        internal readonly List<Face> items = new List<Face>();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public Face this[int i] => items[i];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public abstract class Face : GeometryObject
    {
        internal EdgeArrayArray loops = new EdgeArrayArray();
        public EdgeArrayArray EdgeLoops => loops;
        public ElementId MaterialElementId { get; internal set; } = ElementId.InvalidElementId;
        public bool IsTwoSided => false;
        public abstract XYZ Evaluate(UV uv);
        public virtual XYZ ComputeNormal(UV uv)
        {
            const double h = 1e-6;
            var du = Evaluate(new UV(uv.U + h, uv.V)) - Evaluate(uv); var dv = Evaluate(new UV(uv.U, uv.V + h)) - Evaluate(uv);
            return du.CrossProduct(dv).Normalize();
        }
        /// <summary>
        /// Every face type except PlanarFace reports an area of zero in this stub, unlike Revit,
        /// which computes the area of the surface.
        /// </summary>
        public virtual double Area => 0;
        public virtual IList<Face> GetRegions() => new List<Face> { this };
        /// <summary>
        /// Faces without an override report fixed bounds from zero to 2π in U and zero to one in V,
        /// whatever their real extent, unlike Revit, which derives the bounds from the face.
        /// </summary>
        public virtual BoundingBoxUV GetBoundingBox() => new BoundingBoxUV(0, 0, 2 * Math.PI, 1);
        /// <summary>Nearest point of the face (by a parameter search), or null if the face has no extent.</summary>
        public virtual IntersectionResult Project(XYZ p)
        {
            var b = GetBoundingBox(); UV best = null; double bd = double.MaxValue;
            for (int i = 0; i <= 40; i++) for (int j = 0; j <= 40; j++)
                { var uv = new UV(b.Min.U + i * (b.Max.U - b.Min.U) / 40, b.Min.V + j * (b.Max.V - b.Min.V) / 40); var d = Evaluate(uv).DistanceTo(p); if (d < bd) { bd = d; best = uv; } }
            if (best == null) return null;
            return new IntersectionResult { UVPoint = best, XYZPoint = Evaluate(best), Distance = bd };
        }
        public bool IsInside(UV uv) => Project(Evaluate(uv))?.Distance < 1e-6;
    }

    public class PlanarFace : Face
    {
        readonly List<XYZ> outline;
        internal PlanarFace(List<XYZ> pts, XYZ normal, ElementId material)
        {
            outline = pts; Origin = pts[0]; FaceNormal = normal.Normalize(); MaterialElementId = material ?? ElementId.InvalidElementId;
            XVector = (pts[1] - pts[0]).Normalize(); YVector = FaceNormal.CrossProduct(XVector);
            var ea = new EdgeArray();
            for (int i = 0; i < pts.Count; i++) ea.items.Add(new Edge(Line.CreateBound(pts[i], pts[(i + 1) % pts.Count]), this));
            loops.items.Add(ea);
        }
        public XYZ Origin { get; }
        public XYZ FaceNormal { get; }
        public XYZ Normal => FaceNormal;
        public XYZ XVector { get; }
        public XYZ YVector { get; }
        UV ToUV(XYZ p) => new UV((p - Origin).DotProduct(XVector), (p - Origin).DotProduct(YVector));
        public override XYZ Evaluate(UV uv) => Origin + XVector * uv.U + YVector * uv.V;
        public override XYZ ComputeNormal(UV uv) => FaceNormal;
        public override double Area { get { var p = outline.Select(ToUV).ToList(); return Math.Abs(Enumerable.Range(0, p.Count).Sum(i => p[i].U * p[(i + 1) % p.Count].V - p[(i + 1) % p.Count].U * p[i].V)) / 2; } }
        public override BoundingBoxUV GetBoundingBox() { var p = outline.Select(ToUV).ToList(); return new BoundingBoxUV(p.Min(q => q.U), p.Min(q => q.V), p.Max(q => q.U), p.Max(q => q.V)); }
        /// <summary>The nearest point of the face: the foot of the perpendicular, or the nearest boundary point when the foot falls outside.</summary>
        public override IntersectionResult Project(XYZ p)
        {
            var uv = ToUV(p); var poly = outline.Select(ToUV).ToList();
            if (!Inside(poly, uv))
                uv = Enumerable.Range(0, poly.Count).Select(i => Nearest(poly[i], poly[(i + 1) % poly.Count], uv)).OrderBy(q => q.DistanceTo(uv)).First();
            return new IntersectionResult { UVPoint = uv, XYZPoint = Evaluate(uv), Distance = Evaluate(uv).DistanceTo(p) };
        }
        static UV Nearest(UV a, UV b, UV q)
        {
            var d = b - a; var t = ((q.U - a.U) * d.U + (q.V - a.V) * d.V) / (d.U * d.U + d.V * d.V);
            return a + d * Math.Max(0, Math.Min(1, t));
        }
        static bool Inside(List<UV> poly, UV q)
        {
            for (int i = 0; i < poly.Count; i++)
            {
                UV a = poly[i], b = poly[(i + 1) % poly.Count];
                var len = a.DistanceTo(b); var cross = (b.U - a.U) * (q.V - a.V) - (b.V - a.V) * (q.U - a.U);
                var dot = (q.U - a.U) * (b.U - a.U) + (q.V - a.V) * (b.V - a.V);
                if (Math.Abs(cross) / len < 1e-6 && dot >= -1e-6 && dot <= len * len + 1e-6) return true;
            }
            bool c = false;
            for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
                if ((poly[i].V > q.V) != (poly[j].V > q.V) && q.U < (poly[j].U - poly[i].U) * (q.V - poly[i].V) / (poly[j].V - poly[i].V) + poly[i].U) c = !c;
            return c;
        }
    }

    public class CylindricalFace : Face
    {
        public XYZ Origin { get; internal set; }
        public XYZ Axis { get; internal set; }
        internal XYZ r0, r1;
        public XYZ get_Radius(int i) => i == 0 ? r0 : r1;
        public override XYZ Evaluate(UV uv) => Origin + r0 * Math.Cos(uv.U) + r1 * Math.Sin(uv.U) + Axis * uv.V;
    }
    public class ConicalFace : Face
    {
        public XYZ Origin { get; internal set; }
        public XYZ Axis { get; internal set; }
        public double HalfAngle { get; internal set; }
        internal XYZ r0, r1;
        public XYZ get_Radius(int i) => i == 0 ? r0 : r1;
        public override XYZ Evaluate(UV uv) => Origin + (r0 * Math.Cos(uv.U) + r1 * Math.Sin(uv.U)) * (uv.V * Math.Tan(HalfAngle)) + Axis * uv.V;
    }
    public class RevolvedFace : Face
    {
        public XYZ Origin { get; internal set; }
        public XYZ Axis { get; internal set; }
        public Curve Curve { get; internal set; }
        public override XYZ Evaluate(UV uv) => Transform.CreateRotationAtPoint(Axis, uv.U, Origin).OfPoint(Curve.Evaluate(uv.V, true));
    }
    public class RuledFace : Face
    {
        internal Curve c0, c1; internal XYZ q0, q1;
        public Curve get_Curve(int i) => i == 0 ? c0 : c1;
        public XYZ get_Point(int i) => i == 0 ? q0 : q1;
        XYZ Side(int i, double t) => (i == 0 ? c0 : c1)?.Evaluate(t, true) ?? (i == 0 ? q0 : q1);
        public override XYZ Evaluate(UV uv) => Side(0, uv.U) + (Side(1, uv.U) - Side(0, uv.U)) * uv.V;
        public override BoundingBoxUV GetBoundingBox() => new BoundingBoxUV(0, 0, 1, 1);
    }
    public class HermiteFace : Face
    {
        public IList<XYZ> Points { get; internal set; } = new List<XYZ>();
        public IList<XYZ> MixedDerivs { get; internal set; } = new List<XYZ>();
        /// <summary>
        /// Only U is used, to walk a polyline through the points, so V and MixedDerivs have no
        /// effect, unlike a Revit Hermite surface, which varies in both directions.
        /// </summary>
        public override XYZ Evaluate(UV uv) => Points.Count == 0 ? XYZ.Zero : new PolyCurve(Points.ToList()).At(uv.U);
        public override BoundingBoxUV GetBoundingBox() => new BoundingBoxUV(0, 0, 1, 1);
    }

    public class Solid : GeometryObject
    {
        internal readonly FaceArray faces = new FaceArray();
        internal double volume;
        internal XYZ centroid = XYZ.Zero;
        public XYZ ComputeCentroid() => centroid;
        public FaceArray Faces => faces;
        public EdgeArray Edges { get { var a = new EdgeArray(); foreach (Face f in faces) foreach (EdgeArray l in f.EdgeLoops) a.items.AddRange(l.items); return a; } }
        public double Volume => volume;
        public double SurfaceArea => faces.items.Sum(f => f.Area);
        public BoundingBoxXYZ GetBoundingBox()
        {
            var p = faces.items.SelectMany(f => f.EdgeLoops.items.SelectMany(l => l.items.SelectMany(e => e.Tessellate()))).ToList();
            return new BoundingBoxXYZ { Min = new XYZ(p.Min(q => q.X), p.Min(q => q.Y), p.Min(q => q.Z)), Max = new XYZ(p.Max(q => q.X), p.Max(q => q.Y), p.Max(q => q.Z)) };
        }
        internal Solid Transformed(Transform t)
        {
            var s = new Solid { volume = volume * Math.Pow(t.Scale, 3), centroid = t.OfPoint(centroid) };
            // Only planar faces survive the transform, so a solid with cylindrical or other curved
            // faces loses those faces in the copy.
            foreach (PlanarFace f in faces.items.OfType<PlanarFace>())
                s.faces.items.Add(new PlanarFace(f.EdgeLoops[0].items.Select(e => t.OfPoint(e.AsCurve().GetEndPoint(0))).ToList(), t.OfVector(f.FaceNormal), f.MaterialElementId));
            return s;
        }
        /// <summary>A prism over a counter-clockwise base outline, from z0 to z1.</summary>
        internal static Solid Prism(List<XYZ> b, double z0, double z1, ElementId material = null)
        {
            var s = new Solid();
            var lo = b.Select(p => new XYZ(p.X, p.Y, z0)).ToList(); var hi = b.Select(p => new XYZ(p.X, p.Y, z1)).ToList();
            s.faces.items.Add(new PlanarFace(lo.AsEnumerable().Reverse().ToList(), -XYZ.BasisZ, material));
            s.faces.items.Add(new PlanarFace(hi, XYZ.BasisZ, material));
            for (int i = 0; i < b.Count; i++)
            {
                int j = (i + 1) % b.Count;
                var n = (lo[j] - lo[i]).CrossProduct(XYZ.BasisZ);
                s.faces.items.Add(new PlanarFace(new List<XYZ> { lo[i], lo[j], hi[j], hi[i] }, n, material));
            }
            double Cr(int i) => b[i].X * b[(i + 1) % b.Count].Y - b[(i + 1) % b.Count].X * b[i].Y;
            var area = Enumerable.Range(0, b.Count).Sum(Cr) / 2;
            s.volume = Math.Abs(area) * (z1 - z0);
            s.centroid = new XYZ(Enumerable.Range(0, b.Count).Sum(i => (b[i].X + b[(i + 1) % b.Count].X) * Cr(i)) / (6 * area),
                Enumerable.Range(0, b.Count).Sum(i => (b[i].Y + b[(i + 1) % b.Count].Y) * Cr(i)) / (6 * area), (z0 + z1) / 2);
            return s;
        }
        internal static Solid Box(XYZ min, XYZ max) =>
            Prism(new List<XYZ> { min, new XYZ(max.X, min.Y, 0), new XYZ(max.X, max.Y, 0), new XYZ(min.X, max.Y, 0) }, min.Z, max.Z);
        internal static Solid Extrusion(XYZ a, XYZ b, double width, double z0, double z1)
        {
            var d = (b - a).Normalize(); var n = new XYZ(-d.Y, d.X, 0) * (width / 2);
            return Prism(new List<XYZ> { a - n, b - n, b + n, a + n }, z0, z1);
        }
    }

    public static class SolidUtils
    {
        /// <summary>
        /// The solid is accepted whenever it has any face, with no further check of its geometry.
        /// </summary>
        public static bool IsValidForTessellation(Solid s) => s.Faces.Size > 0;
    }
}
