/*
 * Pulls solids, faces and 2D boundaries out of Revit element geometry and works out where the
 * faces of two elements touch. GetSolids walks element geometry and nested instances, and the
 * face, bounding-box and split-face helpers build on its result. GetBoundaryFromFace projects each
 * edge loop into UV space, hands the points to the Wellalor.Geometry types and then orients outer
 * loops and holes. The cut checks run solid pairs through a bounding-box test, keep face pairs of
 * one type that lie on the same surface and face each other, and intersect their outlines with
 * Clipper on an integer grid scaled by 100000. A separate group chains loose curves end to end
 * into closed loops, reversing and merging them as needed.
 */
using Autodesk.Revit.DB;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using ClipperLib;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Geometry;
using Curve = Autodesk.Revit.DB.Curve;
using Line = Autodesk.Revit.DB.Line;
using Arc = Autodesk.Revit.DB.Arc;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// Holds only static helpers and declares no fields, so calls share no state and may be made in
    /// any order.
    /// </summary>
    public  class GeomUtil
    {

        /// <summary>
        /// Get the xyz point of solid's bounding box
        /// </summary>
        /// <param name="elem">Any element in revit</param>
        /// <param name="includeNegativeVolume">Facade family contains solid with negitave volume, pass true when processing facade family</param>
        /// <returns>XYZ point of solid's bounding box</returns>
        public static BoundingBoxXYZ GetSolidBoundingBox(Element elem, bool includeNegativeVolume = false, bool includeInvisibleGeomatry = false)
        {
            // Stays null until the first solid that passes the filters in GetSolids is seen, so an
            // element with no such solid yields null rather than an empty box.
            BoundingBoxXYZ box = null;
            foreach (var solid in GetSolids(elem, includeNegativeVolume, includeInvisibleGeomatry))
            {
                var boxtmp = solid.GetBoundingBox();
                // Transform xyz points from solid's instance transform to model transform. 
                var boxtmp1 = new BoundingBoxXYZ();

                // Only the Min and Max corners are mapped through the solid box's transform. The
                // new box keeps the default identity transform, so MergeBoundingBox can compare
                // the coordinates directly.
                boxtmp1.Min = boxtmp.Transform.OfPoint(boxtmp.Min);
                boxtmp1.Max = boxtmp.Transform.OfPoint(boxtmp.Max);
                boxtmp = boxtmp1;
                if ((box == null))
                {
                    box = boxtmp;
                }
                else
                {
                    // Each further solid widens the running box, so the result spans every solid
                    // of the element.
                    box = MergeBoundingBox(box, boxtmp);
                }
            }
            return box;
        }

        /// <summary>
        /// Takes the per-axis minimum of the two Min corners and the per-axis maximum of the two
        /// Max corners. A null on either side returns the other box unchanged, and two nulls return
        /// null. Example: Min (0,0,0)/Max (1,1,1) merged with Min (-1,0.5,0)/Max (0.5,2,1) gives
        /// Min (-1,0,0)/Max (1,2,1).
        /// </summary>
        private static BoundingBoxXYZ MergeBoundingBox(BoundingBoxXYZ box1, BoundingBoxXYZ box2)
        {
            BoundingBoxXYZ mergedBox;
            if ((box1 == null))
            {
                mergedBox = box2;
            }
            else if ((box2 != null))
            {
                mergedBox = new BoundingBoxXYZ();
                mergedBox.Min = new XYZ(Math.Min(box1.Min.X, box2.Min.X), Math.Min(box1.Min.Y, box2.Min.Y), Math.Min(box1.Min.Z, box2.Min.Z));
                mergedBox.Max = new XYZ(Math.Max(box1.Max.X, box2.Max.X), Math.Max(box1.Max.Y, box2.Max.Y), Math.Max(box1.Max.Z, box2.Max.Z));
            }
            else
            {
                mergedBox = box1;
            }

            return mergedBox;
        }

        /// <summary>
        /// Reads the element geometry with default Options, adding non-visible objects only when
        /// asked, and passes it to the GeometryElement overload. That overload returns an empty
        /// list when get_Geometry yields null.
        /// </summary>
        public static List<Solid> GetSolids(Element elem, bool includeNegativeVolume = false, bool includeInvisibleGeomatry = false)
        {
            Options gopt = new Options();
            if (includeInvisibleGeomatry)
            {
                gopt.IncludeNonVisibleObjects = true;
            }
            return GetSolids(elem.get_Geometry(gopt), includeNegativeVolume);
        }

        public static List<Solid> GetSolids(GeometryElement ge, bool includeNegativeVolume = false)
        {
            // A new list is returned on each call. It is empty when ge is null or when no object
            // passes the filters.
            var solidList = new List<Solid>();
            if (ge is not null)
            {
              using (IEnumerator<GeometryObject> geoObjIt = ge.GetEnumerator())
              {
              while (( geoObjIt.MoveNext()))               {
                GeometryObject geoObj = geoObjIt.Current;
                // Only Solid and GeometryInstance objects are considered. Curves, meshes, points
                // and other geometry objects are skipped without error.
                if (geoObj is Solid)
                {
                  Solid solid = (Solid)(geoObj);
                  // Solids with no faces, and those Revit cannot tessellate, are dropped before
                  // the volume test.
                  if (solid.Faces.Size > 0 && SolidUtils.IsValidForTessellation(solid))
                  {
                    // With includeNegativeVolume every remaining solid is kept, including those of
                    // zero volume. Without it, only solids with strictly positive volume are kept.
                    if (includeNegativeVolume)
                      solidList.Add(solid);
                    else if (solid.Volume > 0d)
                      solidList.Add(solid);
                  }
                }
                else if (geoObj is GeometryInstance)
                {
                  GeometryInstance geomInstance = (GeometryInstance)(geoObj);
                  // Instance geometry comes back in model coordinates. It is searched with the
                  // same includeNegativeVolume flag as the outer geometry.
                  solidList.AddRange(GetSolids(geomInstance.GetInstanceGeometry(), includeNegativeVolume));
                }
              }
              }
            }
            return solidList;
        }

        /// <summary>
        /// Collects every face of every positive-volume solid of the element, read with default
        /// Options, into one list in solid order.
        /// </summary>
        public static List<Face> GetFaces(Element elem)
        {
            var faces = new List<Face>();
            foreach (var sld in GetSolids(elem))
            {
                faces.AddRange(sld.Faces.Cast<Face>());
            }
            return faces;
        }

        public static List<Face> GetFaces(Element elem, Material material)
        {
            var retFaces = new List<Face>();
            foreach (var face in GetFaces(elem))
            {
                // Compares element id integers, so only faces whose own material id equals the
                // given material's id are returned. Faces of any other material are dropped.
                if (face.MaterialElementId.IntegerValue == material.Id.IntegerValue)
                    retFaces.Add(face);
            }
            return retFaces;
        }

        /// <summary>
        /// Follows the same path as GetSolids(Element) and then flattens the faces, but lets the
        /// caller choose both the negative-volume and the invisible-geometry options.
        /// </summary>
        public static List<Face> GetFaces(Element elem, bool includeNegativeVolume, bool includeInvisibleGeomatry)
        {
            var faces = new List<Face>();
            Options gopt = new Options();
            if (includeInvisibleGeomatry)
            {
                gopt.IncludeNonVisibleObjects = true;
            }
            GeometryElement ge = elem.get_Geometry(gopt);
            foreach (var sld in GetSolids(ge, includeNegativeVolume))
            {
                faces.AddRange(sld.Faces.Cast<Face>());
            }
            return faces;
        }

        /// <summary>
        /// Split a face if it is related to multiple materials.
        /// </summary>
        /// <param name="elem">Any element in revit</param>
        /// <param name="material">Select a face from an element connected to specific material</param>
        public static List<Face> GetSplitFaces(Element elem, Material material)
        {
            var retFaces = new List<Face>();
            // Filters the split regions returned by GetSplitFaces(elem) with the same material-id
            // comparison that GetFaces(elem, material) uses.
            foreach (var face in GetSplitFaces(elem))
            {
                if (face.MaterialElementId.IntegerValue == material.Id.IntegerValue)
                    retFaces.Add(face);
            }
            return retFaces;
        }

        /// <summary>
        /// Split a face if it is related to multiple materials.
        /// </summary>
        /// <param name="elem">Any element in revit</param>
        public static List<Face> GetSplitFaces(Element elem)
        {
            var splitFaces = new List<Face>();
            foreach (Face face in GetFaces(elem))
            {
                // GetRegions supplies the sub-regions of each face, so one face may contribute
                // several entries.
                splitFaces.AddRange(face.GetRegions());
            }
            return splitFaces;
        }


        public static CurveArray RepairCurveArray(CurveArray curvearray)
        {
            // Null or empty input is rejected before conversion, and the exception names the
            // parameter curvelist.
            if (curvearray == null || curvearray.Size == 0)
            {
                throw new ArgumentException("Can't be empty", "curvelist");
            }
            // Copying into a new list leaves the input array untouched, because the list overload
            // removes curves from the list it receives.
            var curvelist = RepairCurveArray(curvearray.Cast<Curve>().ToList());
            var newcurvearray = new CurveArray();
            // The repaired curves are appended in chain order, so the returned array runs as one
            // connected sequence.
            curvelist.ForEach(delegate (Curve it) { newcurvearray.Append(it); });
            return newcurvearray;
        }

        /// <summary>
        /// Builds a chain greedily. The first curve is kept; then each step takes the first
        /// remaining curve with an end within 1e-5 of the chain's current end point, flips it if
        /// needed, and merges it into the previous line when both run the same way. The caller's
        /// list is consumed because matched curves are removed from it. After chaining, JointCurves
        /// adjusts the ends, and the loop must test closed or ApplicationException is thrown.
        /// </summary>
        public static List<Curve> RepairCurveArray(List<Curve> curvelist)
        {
            if (curvelist is not null && curvelist.Count > 0)
            {
                List<Curve> curvelistout = new List<Curve>();
                // The tolerance of 1e-5 is in Revit internal length units and is converted to
                // double at each comparison.
                object tolerance = 1.0E-05;
                curvelistout.Add(curvelist[0]);
                curvelist.RemoveAt(0);
                while (curvelist.Count > 0)
                {
                    var lastcurve = curvelistout.Last();
                    // Either end of a candidate may touch the chain's end, and the first match in
                    // list order wins. Both comparisons are evaluated because of the
                    // non-short-circuit OR.
                    Curve c = curvelist.FirstOrDefault((it) => (it.GetEndPoint(0).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance)) | it.GetEndPoint(1).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance))));
                    if (c is null)
                        throw new ApplicationException("Curvelist isn't closed");
                    curvelist.Remove(c);
                    // If the candidate touches with its end point, it is reversed so that it
                    // starts where the chain ends. Example: with the chain ending at (1,0,0), the
                    // candidate (2,0,0)->(1,0,0) becomes (1,0,0)->(2,0,0). A candidate that
                    // already starts there is cloned as it is.
                    if (c.GetEndPoint(1).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance)))
                    {
                        c = c.CreateReversed();
                    }
                    else
                    {
                        c = c.Clone();
                    }

                    // Consecutive lines with almost equal directions collapse into one line from
                    // the earlier start to the later end. For example, (0,0,0)->(1,0,0) plus
                    // (1,0,0)->(3,0,0) becomes (0,0,0)->(3,0,0). Directions are compared as they
                    // are, without negation.
                    if (lastcurve is Line && c is Line && ((Line)lastcurve).Direction.IsAlmostEqualTo(((Line)c).Direction))
                    {
                        curvelistout.Remove(lastcurve);
                        curvelistout.Add(Line.CreateBound(lastcurve.GetEndPoint(0), c.GetEndPoint(1)));
                    }
                    else
                    {
                        curvelistout.Add(c);
                    }
                }
                // JointCurves works on the first and last curves of the chain. A second pass runs
                // only when the loop still tests open, and a loop that is still open after that
                // pass throws.
                JointCurves(curvelistout, 0);
                if ((CurveLoop.Create(curvelistout).IsOpen()))
                {
                    JointCurves(curvelistout, 0);
                    if ((CurveLoop.Create(curvelistout).IsOpen()))
                        throw new ApplicationException("Curvelist isn't closed");
                }
                return curvelistout;
            }
            else
            {
                throw new ArgumentException("Can't be empty", nameof(curvelist));
            }
        }

        /// <summary>
        /// Chains the curves in the same greedy way as RepairCurveArray, reversing or cloning each
        /// match, but it neither merges lines nor adjusts ends, and it builds a CurveLoop from the
        /// result. Matched curves are removed from the caller's list, so the argument must be a
        /// modifiable list, and it ends up empty on success.
        /// </summary>
        public static CurveLoop CreateCurveLoop(IList<Curve> curvelist)
        {
            if (curvelist is not null && curvelist.Count > 0)
            {
                List<Curve> curvelist1 = new List<Curve>();
                object tolerance = 0.00001;
                curvelist1.Add(curvelist[0]);
                curvelist.RemoveAt(0);
                while (curvelist.Count > 0)
                {
                    var lastcurve = curvelist1.Last();
                    // Takes the first remaining curve with either end within 1e-5 of the chain's
                    // end; if none is found, ApplicationException is thrown.
                    Curve c = curvelist.FirstOrDefault((it) => (it.GetEndPoint(0).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance)) | it.GetEndPoint(1).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance))));
                    if (c is null)
                        throw new ApplicationException("Curvelist isn't closed");
                    curvelist.Remove(c);
                    // A candidate that touches with its end point is added reversed and any other
                    // is added as a clone, so each added curve starts where the previous one ends.
                    if (c.GetEndPoint(1).IsAlmostEqualTo(lastcurve.GetEndPoint(1), Conversions.ToDouble(tolerance)))
                    {
                        curvelist1.Add(c.CreateReversed());
                    }
                    else
                    {
                        curvelist1.Add(c.Clone());
                    }
                }
                // Closure is not checked here; CurveLoop.Create receives the order and orientation
                // built above.
                return CurveLoop.Create(curvelist1);
            }
            else
            {
                throw new ArgumentException("Can't be empty", nameof(curvelist));
            }
        }

        /// <param name="index">Decide which end of curve1 to caculate distance to curve2, 0, start point; 1, endpoint</param>
        public static double CalcDistanceBetweenCurve(Curve curve1, Curve curve2, int index = 0)
        {
            // Only 0 (start point) and 1 (end point) are accepted. The bitwise OR evaluates both
            // tests.
            if (!(index == 0 | index == 1))
                throw new ArgumentException("Index must be 0 or 1");
            double functionReturnValue;
            XYZ pnt;
            XYZ pntprj;
            // Measures from the chosen end of curve1 to curve2. When the foot of that projection
            // is exactly an end of curve2, the measurement is redone from that end of curve2 back
            // onto curve1. The result is -1 when a projection fails, or when the reverse
            // projection lands on curve1's other end.
            pnt = curve1.GetEndPoint(index);
            // Write all xyz point to same plane

            {
                // The point's Z is replaced with the Z of curve2's matching end, so the height
                // difference between the curves does not count when curve2 is level.
                pntprj = new XYZ(pnt.X, pnt.Y, curve2.GetEndPoint(index).Z);
            }
            var capsuleReturnEntity = curve2.Project(pntprj);
            if (capsuleReturnEntity is null)
            {
                functionReturnValue = -1.0d;
                return functionReturnValue;
            }
            double distance = capsuleReturnEntity.Distance;
            double indexprj = capsuleReturnEntity.Parameter;
            pnt = null;
            // These are exact parameter equality tests, so the reverse measurement happens only
            // when Revit returns an end parameter exactly.
            if (indexprj == curve2.GetEndParameter(0))
            {
                pnt = curve2.GetEndPoint(0);
            }
            else if (indexprj == curve2.GetEndParameter(1))
            {
                pnt = curve2.GetEndPoint(1);
            }
            // Example: curve1 (0,0,3)->(10,0,3), curve2 (0,5,0)->(10,5,0), index 0. The point
            // (0,0,0) projects onto curve2's start (0,5,0). That end, lifted to (0,5,3), projects
            // onto curve1's start, which is the chosen end, so 5 is returned.
            if ((pnt is not null))
            {
                pntprj = new XYZ(pnt.X, pnt.Y, curve1.GetEndPoint(index).Z);
                var ret = curve1.Project(pntprj) as IntersectionResult;
                if (ret is null)
                {
                    functionReturnValue = -1;
                    return functionReturnValue;
                }
                distance = ret.Distance;
                indexprj = ret.Parameter;
                // Returns -1 when the reverse foot is an end parameter of curve1 other than the
                // chosen one.
                if ((indexprj != curve1.GetEndParameter(index)) & (indexprj == curve1.GetEndParameter(0) | indexprj == curve1.GetEndParameter(1)))
                {
                    functionReturnValue = -1;
                    return functionReturnValue;
                }
            }
            functionReturnValue = distance;
            return functionReturnValue;
        }

        /// <summary>
        /// Compares two curves of the same runtime type: lines by their plan (X,Y) direction and
        /// arcs by their centers. Any other type throws NotSupportedException, and curves of
        /// different types are never parallel.
        /// </summary>
        public static bool AreCurveParallel(Curve curve1, Curve curve2)
        {
            bool functionReturnValue;
            if (curve1 is null | curve2 is null)
                throw new ArgumentNullException("Curve1 or Curve2 may not be nothing");
            if (!(string.Compare(curve1.GetType().FullName, curve2.GetType().FullName, false) == 0))
            {
                functionReturnValue = false;
                return functionReturnValue;
            }
            if (curve1 is Line)
            {
                double a;
                double b;
                double c;
                double d;
                double lena;
                double lenc;
                // Only the X and Y deltas are used, so Z is ignored. A purely vertical line has
                // zero plan length; the division below then yields NaN and the result is false.
                a = curve1.GetEndPoint(1).X - curve1.GetEndPoint(0).X;
                c = curve2.GetEndPoint(1).X - curve2.GetEndPoint(0).X;
                b = curve1.GetEndPoint(1).Y - curve1.GetEndPoint(0).Y;
                d = curve2.GetEndPoint(1).Y - curve2.GetEndPoint(0).Y;
                lena = Math.Sqrt(a * a + b * b);
                lenc = Math.Sqrt(c * c + d * d);
                // AND binds tighter than OR here. curve1 is flipped when its X or Y component
                // clearly has the opposite sign to curve2's, so lines pointing in opposite
                // directions still compare equal. Example: (0,0)->(2,0) against (5,1)->(1,1) gives
                // a*c = -8, so a becomes -2. Both then normalize to (-1,0), the sum of differences
                // is 0, and the result is true.
                if (Math.Abs(a * c) > Constants.DOUBLE_TOLERANCE & a * c < 0.0d | Math.Abs(b * d) > Constants.DOUBLE_TOLERANCE & b * d < 0.0d)
                {
                    a *= -1.0d;
                    b *= -1.0d;
                }
                a /= lena;
                b /= lena;
                c /= lenc;
                d /= lenc;
                functionReturnValue = Math.Abs(a - c) + Math.Abs(b - d) < Constants.DOUBLE_TOLERANCE;
                return functionReturnValue;
            }
            if (curve1 is Arc)
            {
                var arc1 = (Arc)curve1;
                var arc2 = (Arc)curve2;
                // Arcs count as parallel when their centers coincide within Revit's default
                // tolerance. Radii and extents are not compared.
                functionReturnValue = arc1.Center.IsAlmostEqualTo(arc2.Center);
                return functionReturnValue;
            }
            else
            {
                throw new NotSupportedException("Not support checking the parallelism of two curves (neither arc nor line)");
            }
        }


        /// <summary>
        /// Builds the face's 2D boundary from Revit's own face UVs, takes the point returned by
        /// Boundary.GetPointInside and evaluates the face there. No unit type is passed, so those
        /// UVs stay in internal units.
        /// </summary>
        public static XYZ GetPointInFace(Face Face)
        {
            var pt = GetBoundaryFromFace(Face).GetPointInside();
            return Face.Evaluate(new UV(pt.X, pt.Y));
        }

        /// <summary>
        /// Determine whether two box are intersected under some limits
        /// </summary>
        /// <param name="box1">Bounding box</param>
        /// <param name="box2">Bounding box</param>
        /// <param name="tolerance">xyz direction tolerance, distance in which can thought as intersect</param>
        public static bool BoxIntersect(BoundingBoxXYZ box1, BoundingBoxXYZ box2, double tolerance = 0.001)
        {
            // Both boxes are grown by the tolerance on every axis before their corners are mapped
            // to model space. The per-axis overlap test then runs, so boxes up to twice the
            // tolerance apart still count. Example with tolerance 0.001: X ranges 0..1 and
            // 1.0015..2 grow to -0.001..1.001 and 1.0005..2.001, which overlap.
            var p1 = new XYZ(tolerance, tolerance, tolerance);
            var a = box1.Transform.OfPoint(box1.Min.Subtract(p1));
            var b = box1.Transform.OfPoint(box1.Max.Add(p1));
            var c = box2.Transform.OfPoint(box2.Min.Subtract(p1));
            var d = box2.Transform.OfPoint(box2.Max.Add(p1));
            // On each axis, box1's start must not pass box2's end and box2's start must not pass
            // box1's end, within DOUBLE_TOLERANCE. All six tests are evaluated because of the
            // non-short-circuit AND.
            if (a.X - d.X <= Constants.DOUBLE_TOLERANCE & c.X - b.X <= Constants.DOUBLE_TOLERANCE & a.Y - d.Y <= Constants.DOUBLE_TOLERANCE & c.Y - b.Y <= Constants.DOUBLE_TOLERANCE & a.Z - d.Z <= Constants.DOUBLE_TOLERANCE & c.Z - b.Z <= Constants.DOUBLE_TOLERANCE)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Checking two element are cut
        /// </summary>
        /// <param name="element1">Element maybe cut</param>
        /// <param name="element2">Element maybe cut</param>
        /// <param name="cutresult">CutResult(CutFace, CutBoundary, CutArea)</param>
        public static bool ElementCutRoomOrSpace(Element element1, Element element2, ref List<CutResult> cutresult)
        {
            // The list is cleared first, so any false return leaves it null. A true return leaves
            // the non-empty list that AreGeometrysCut built.
            cutresult = null;
            GeometryElement roomgeom = null;
            // Only rooms and spaces supply a closed shell; for any other element2 the method
            // returns false.
            if (element2 is Autodesk.Revit.DB.Architecture.Room)
            {
                var room = element2 as Autodesk.Revit.DB.Architecture.Room;
                roomgeom = room.ClosedShell;
            }
            else if (element2 is Autodesk.Revit.DB.Mechanical.Space)
            {
                var space = element2 as Autodesk.Revit.DB.Mechanical.Space;
                roomgeom = space.ClosedShell;
            }
            if ((roomgeom is not null))
            {
                // element1 is read with default Options, so non-visible geometry is not included.
                var geom1 = element1.get_Geometry(new Options());
                if (geom1 is null)
                    return false;
                cutresult = AreGeometrysCut(geom1, roomgeom);
                return !(cutresult is null);
            }
            return false;
        }

        /// <summary>
        /// Checking two element are cut
        /// </summary>
        /// <param name="element1">Element maybe cut</param>
        /// <param name="element2">Element maybe cut</param>
        /// <param name="result">CutResult(CutFace, CutBoundary, CutArea)</param>
        public static bool AreElementsCut(Element element1, Element element2, ref List<CutResult> result)
        {
            // Unlike ElementCutRoomOrSpace, this method does not clear result. Cuts from every
            // pair of positive-volume solids are appended to any list the caller passes, and the
            // return value reflects that list's total count, earlier entries included.
            foreach (var sld in GetSolids(element1))
            {
                foreach (var sld1 in GetSolids(element2))
                {
                    var ret = AreSolidsCut(sld, sld1);
                    if (ret is not null && ret.Count > 0)
                    {
                        if (result is null)
                            result = new List<CutResult>();
                        result.AddRange(ret);
                    }
                }
            }

            if (result is not null)
            {
                return result.Count > 0;
            }
            else
            {
                return false;
            }
        }

        /// <param name="localFace">From a family floor, usually a top planar face</param>
        /// <param name="projectionFace">Possibly a sloped room face, projecting family floor face to this face for generating geometry data</param>
        public static Boundary GetBoundaryFromFace(Face localFace, Face projectionFace, ForgeTypeId unitType = null)
        {
            // Maps localFace's edges into projectionFace's coordinates with the analytic
            // projection in ProjectFromXYZToFace, not with Revit's Face.Project.
            return GetBoundaryOfFaceToFace(localFace, projectionFace, false, unitType);
        }

        public static Boundary GetBoundaryFromFace(Face localFace, ForgeTypeId unitType = null)
        {
            // Uses the face as its own target and takes its UVs from Revit's Face.Project.
            return GetBoundaryOfFaceToFace(localFace, localFace, true, unitType);
        }

        /// <summary>
        /// For each edge loop, every edge is tessellated, its points are oriented and projected to
        /// UV on projectionFace, units are optionally converted, and the edge becomes a 2D line or
        /// polyline. The segments are then ordered into a polygon and added to the boundary, and
        /// RedirectBoundaryFromRevit orients outer loops and holes. Any point that fails to project
        /// makes the whole result null.
        /// </summary>
        private static Boundary GetBoundaryOfFaceToFace(Face localFace, Face projectionFace, bool defaultProjection, ForgeTypeId unitType)
        {
            var boundary = new Boundary();
            foreach (EdgeArray edgeArray in localFace.EdgeLoops)
            {
                List<Wellalor.Geometry.Curve> edgeList = new List<Wellalor.Geometry.Curve>();
                foreach (Edge edge in edgeArray)
                {
                    List<PointXY> pointList = new List<PointXY>();
                    IList<XYZ> xyzList = edge.Tessellate();
                    // xyzList已经是根据 edge.GetCurve().Reference为face的坐标,当face相反时 skipi
                    if (!(string.Compare(localFace.GetType().FullName, edge.GetFace(0).GetType().FullName, false) == 0) || !AreFacesCoincident(localFace, edge.GetFace(0)))
                    {
                        xyzList = xyzList.Reverse().ToList();
                    }
                    foreach (var xyz in xyzList)
                    {
                        var uv = ProjectFromXYZToFace(xyz, projectionFace, defaultProjection);
                        if (uv is null)
                        {
                            // Returning here drops the whole boundary, not just this loop.
                            return null;
                        }
                        // No unit id (the default) or UnitTypeId.Fixed keeps internal feet; any other
                        // unit id converts each coordinate.
                        if (unitType == null || unitType == UnitTypeId.Fixed)
                            pointList.Add(new PointXY(uv.U, uv.V));
                        else
                        {
                            pointList.Add(new PointXY(UnitUtils.ConvertFromInternalUnits( uv.U, unitType),                                              UnitUtils.ConvertFromInternalUnits(uv.V, unitType)));
                        }
                    }
                    // Exactly two tessellated points give a Line; any other count gives a
                    // Polyline.
                    if (pointList.Count == 2)
                    {
                        edgeList.Add(new Wellalor.Geometry.Line(pointList[0], pointList[1]));
                    }
                    else
                    {
                        edgeList.Add(new Wellalor.Geometry.Polyline(pointList));
                    }
                }
#region " Fix the face not closed "
                // Segments are reordered with a gap tolerance of 0.001 in the output units. When
                // no order comes back, the loop is left out of the boundary without error.
                var correctedEdgeList = Wellalor.Geometry.GeomUtil.SortSegementList(edgeList, 0.001);
                if (correctedEdgeList is not null)
                {
                    var polygon = CurvePolygon.Create(correctedEdgeList);
                    polygon.Normalize();
                    var pg = polygon.Boundary;
                    pg.Normalize();
                    boundary.AddPolygon(pg);
                }
#endregion
            }

            // Runs once, after all loops are collected, because hole detection compares every
            // polygon with the others.
            RedirectBoundaryFromRevit(ref boundary);
            return boundary;
        }

        /// <summary>
        /// Scales UV by 100000 onto Clipper's integer grid, so detail finer than 1e-5 internal
        /// units is lost; for example, U = 1.234567 becomes about 123456. A null UV maps to the
        /// origin.
        /// </summary>
        private static IntPoint GetIntPointYFromUV(UV uv)
        {
            
            if ((uv is not null))
            {
                return new ClipperLib.IntPoint(uv.U * 100000, uv.V * 100000);
            }
            else
            {
                return new ClipperLib.IntPoint();
            }
        }

        /// <summary>
        /// Divides by 100000.0 as a double, so integer points give back fractional UVs; for
        /// example, 123456 becomes 1.23456.
        /// </summary>
        private static UV GetUVFromIntPointY(IntPoint pt)
        {      
                return new UV(pt.X / 100000.0, pt.Y / 100000.0);
        }

        /// <returns>uv => 1mm</returns>
        private static List<List<IntPoint>> GetPolygonsFromFace(Face face, Face projectingFace)
        {
            // Builds one integer polygon per edge loop of the face, projecting every point
            // analytically onto projectingFace. It returns null as soon as any point fails to
            // project.
            var polygons = new List<List<IntPoint>>();
            foreach (EdgeArray edgearray in face.EdgeLoops)
            {
                var pointlist = new List<IntPoint>();
                var edgnum = edgearray.Size - 1;
                for (int i = 0, loopTo = edgnum; i <= loopTo; i++)
                {
                    var curr = edgearray[i]. AsCurve();
                    // The modulo wraps the last edge back to the first, so every edge has a
                    // neighbour that decides its direction.
                    var next = edgearray[(i + 1) % edgearray.Size]. AsCurve();
                    var isreverval = false;
                    // If the current edge's start touches the next edge, the edge runs against the
                    // loop and its points are reversed. Example: the current edge (1,0)->(0,0) and
                    // the next edge (1,0)->(1,1) share (1,0) at the current edge's start, so the
                    // current edge is walked as (0,0)->(1,0).
                    if (curr.GetEndPoint(0).IsAlmostEqualTo(next.GetEndPoint(0)) | curr.GetEndPoint(0).IsAlmostEqualTo(next.GetEndPoint(1)))
                    {
                        isreverval = true;
                    }
                    var xyzs = (List<XYZ>) curr.Tessellate();
                    if (isreverval)
                    {
                        xyzs.Reverse();
                    }

                    // The last point of each edge is skipped because the next edge starts there.
                    // Shared vertices therefore appear once, and Clipper receives a ring that is
                    // closed implicitly.
                    foreach (var pt in xyzs.GetRange(0, xyzs.Count - 1))
                    {
                        
                        var uv1 = ProjectFromXYZToFace(pt, projectingFace, false);
                        if (uv1 is null)
                        {
                            return null;
                        }
                        pointlist.Add(GetIntPointYFromUV(uv1));
                    }
                }
                polygons.Add(pointlist);
            }
            return polygons;
        }

        private static Curve ReverseCurve(Curve curve)
        {
            if (curve is Line)
            {
                return Line.CreateBound(curve.GetEndPoint(1), curve.GetEndPoint(0));
            }
            if (curve is Arc)
            {
                return Arc.Create(curve.GetEndPoint(1), curve.GetEndPoint(0), curve.Evaluate(0.5, true));
            }
            if (curve is NurbSpline)
            {
                var spline = (NurbSpline) curve;
                return NurbSpline.CreateCurve(spline.CtrlPoints.Reverse().ToList(), spline.Weights.Cast<double>().Reverse().ToList());
            }

            if (curve is HermiteSpline)
            {
                var spline = (HermiteSpline) curve;
                return HermiteSpline.Create(spline.ControlPoints.Reverse().ToList(), spline.IsPeriodic);
            }
            else
            {
                return curve.Clone();
            }
        }

        /// <summary>
        /// First makes every polygon turn the same way by reversing those with a negative
        /// RotateDirection. Each polygon is then compared with the ones after it. A later polygon
        /// whose first point lies inside it is reversed into a hole and moved to the end of the
        /// list. If the current polygon lies inside a later one, it is reversed itself and the
        /// inner scan stops.
        /// </summary>
        private static void RedirectBoundaryFromRevit(ref Boundary boundary)
        {
            foreach (var curvepolygon in boundary.Polygons)
            {
                if (curvepolygon.RotateDirection < 0)
                {
                    curvepolygon.Reverse();
                }
            }


            var curvepolygonList = new List<CurvePolygon>();
            // Polygons.Count is read on each pass, so the removals below shorten the outer loop.
            for (int i = 0; i < boundary.Polygons.Count - 1; i++)
            {
                var masterpolygon = boundary.Polygons[i];
                var tocutlist = new List<CurvePolygon>();
                for (int j = i + 1, loopTo1 = boundary.Polygons.Count - 1; j <= loopTo1; j++)
                {
                    var slavepolygon = boundary.Polygons[j];
                    if (masterpolygon.ContainsPoint(slavepolygon.Segments[0].StartPoint) > 0)
                    {
                        slavepolygon.Reverse();
                        tocutlist.Add(slavepolygon);
                    }
                    else if (slavepolygon.ContainsPoint(masterpolygon.Segments[0].StartPoint) > 0)
                    {
                        masterpolygon.Reverse();
                        break;
                    }
                }

                curvepolygonList.AddRange(tocutlist);

                // remove since boundary不允许多個匹配的polygon隶属
                foreach (var tocutpolygon in tocutlist)
                {
                    // Holes are taken out here and appended again after the loop, so later passes
                    // neither compare against them nor reverse them again.
                    boundary.Polygons.Remove(tocutpolygon);
                }
            }

            boundary.Polygons.AddRange(curvepolygonList);
        }

        /// <param name="revitFace">From a family floor, usually a top planar face</param>
        private static XYZ EvaluateUVOnFace(UV uv, Face revitFace)
        {
            // Reverses the analytic UV mapping of ProjectFromXYZToFace for planar and cylindrical
            // faces; every other face type uses Revit's Evaluate.
            if ((revitFace is PlanarFace))
            {
                var planarFace = (PlanarFace)revitFace;
                // The point is the origin, plus U along XVector, plus V along YVector.
                return planarFace.Origin + uv.U * planarFace.XVector+ uv.V * planarFace.YVector;

            }
            else if ((revitFace is CylindricalFace))
            {
                var cylindricalFace = (CylindricalFace)revitFace;
                // U is an arc length, so dividing it by the length of the radius vector gives the
                // angle. Example: radius 2 and U = π give an angle of π/2, so the point is Origin
                // + Radius(1) + Axis·V.
                var vv = uv.U / cylindricalFace.get_Radius(0).GetLength();
                return cylindricalFace.Origin + cylindricalFace.get_Radius(0) * Math.Cos(vv) + cylindricalFace.get_Radius(1) * Math.Sin(vv) + cylindricalFace.Axis * uv.V;
            }
           return revitFace.Evaluate(uv);
        }

        /// <param name="defaultProjection">whether use revit default way</param>
        private static UV ProjectFromXYZToFace(XYZ xyz, Face revitFace, bool defaultProjection)
        {
            // With defaultProjection, Revit's Face.Project supplies the UV, or null when it cannot
            // project. Otherwise planar, cylindrical and line-profiled revolved faces use the
            // formulas below, and every other face type returns null.
            UV uv = null;
           if ((defaultProjection)){
                if (revitFace.Project(xyz) is null)
                {
                    return null;
                }
                else
                {
                    return revitFace.Project(xyz).UVPoint;
                }
            }
            // 注意：关于圆形面和转折面的运算拖拉机灌香肠，不要动！！
            if ((revitFace is PlanarFace))
            {
                var planarFace = (PlanarFace)revitFace;
                // Takes dot products with XVector and YVector from the face origin, so any offset
                // along the normal is dropped.
                uv = new UV((xyz - planarFace.Origin).DotProduct(planarFace.XVector), (xyz - planarFace.Origin).DotProduct(planarFace.YVector));
            }
            else if ((revitFace is CylindricalFace))
            {
                var cylindricalFace = (CylindricalFace)(revitFace);
                // canonical coordinate system
                var inv = Transform.CreateTranslation(cylindricalFace.Origin).Inverse;
                var trsf = inv;
                // Axis、Z vector为零时无需rotate
                if (!(cylindricalFace.Axis.IsAlmostEqualTo(new XYZ(0, 0, 1)) || cylindricalFace.Axis.IsAlmostEqualTo(new XYZ(0, 0, -1))))
                {
                    // rotate
                    var z = new XYZ(0, 0, 1);
                    // The acos of the axis's Z component is the tilt angle, and rotating about
                    // Axis × Z by that angle turns the axis onto +Z.
                    var cosz = Math.Acos(cylindricalFace.Axis.DotProduct(z));
                    var rot = Transform.CreateRotation(cylindricalFace.Axis.CrossProduct(new XYZ(0, 0, 1)), cosz);
                    trsf = rot.Multiply(inv);
                }
                var p1 = trsf.OfPoint(xyz);
                var r = Math.Sqrt(p1.X * p1.X + p1.Y * p1.Y);
                // The angle is measured from +X in [0, 2π): acos covers 0..π and the sign of Y
                // picks the lower half. Example: p1 = (0,2,5) gives r = 2 and angle π/2, so U = π
                // (the arc length) and V = 5.
                var v = Math.Acos(p1.X / r);
                v = p1.Y >= 0 ? v : 2 * Math.PI - v;
                var u = r * v;
                var v_z = p1.Z;
                uv = new UV(u, v_z);
            }
            else if ((revitFace is RevolvedFace))
            {
                var revolvedFace = (RevolvedFace)(revitFace);
                // Only revolved faces with a line profile are handled; for any other profile uv
                // stays null.
                if ((revolvedFace.Curve is Line))
                {
                    var line = (Line)(revolvedFace.Curve);
                    var tempp = line.GetEndParameter(0);
                    var tempq = line.GetEndParameter(1);
                    // The profile is unbound only to find where it meets the axis, then bounded
                    // again with its saved end parameters before it is used further.
                    line.MakeUnbound();
                    var axis = Line.CreateUnbound(revolvedFace.Origin, revolvedFace.Axis);
                    var ri = new IntersectionResultArray();
                    line.Intersect(axis, out ri);
                    line.MakeBound(tempp, tempq);
                    // If the profile does not meet the axis, uv stays null.
                    if (ri.Size > 0)
                    {
                        var u = ri[0].XYZPoint.DistanceTo(xyz);
                        var p = axis.Project(line.GetEndPoint(0)).Parameter;
                        var q = axis.Project(line.GetEndPoint(1)).Parameter;
                        var w = axis.Project(xyz).Parameter;
                        var pw = line.GetEndPoint(0) + line.Length * (w - p) / (q - p) * (line.GetEndPoint(1) - line.GetEndPoint(0)).Normalize();
                        var width = pw.DistanceTo(xyz);
                        var distance = u - Math.Sqrt(u * u - width / 2 * (width / 2));
                        var a = Math.Atan(2 * distance / width) * (4 * distance * distance + width * width) / (2 * distance);
                        uv = new UV(u * Math.Cos(a / u), u * Math.Sin(a / u));
                    }
                }
            }
            return uv;
        }

        /// <param name="localFace">from family</param>
        /// <param name="projectionFace">to actual room</param>
        /// <param name="unitType">Which measurement should use</param>
        private static Wellalor.Geometry.Curve ProjectEdgeOnFace(Edge edge, Face localFace, Face projectionFace, ForgeTypeId unitType)
        {
            List<PointXY> pointList = new List<PointXY>();
            IList<XYZ> xyzList = edge.Tessellate();
            if (!(string.Compare(localFace.GetType().FullName, edge.GetFace(0).GetType().FullName, false) == 0) || !AreFacesCoincident(localFace, edge.GetFace(0)))
            {
                xyzList = xyzList.Reverse().ToList();
            }
            foreach (var xyz in xyzList)
            {
                var uv = ProjectFromXYZToFace(xyz, projectionFace, false);
                if (unitType == null || unitType == UnitTypeId.Fixed)
                {
                    pointList.Add(new PointXY(uv.U, uv.V));
                }
                else
                {
                    pointList.Add(new PointXY(Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(uv.U, unitType), Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(uv.V, unitType)));
                }
            }
            Wellalor.Geometry.Curve edgeResult;
            if (pointList.Count == 2)
            {
                edgeResult = new Wellalor.Geometry.Line(pointList[0], pointList[1]);
            }
            else
            {
                edgeResult = new Wellalor.Geometry.Polyline(pointList);
            }
            return edgeResult;
        }

        /// Determine whether two revit solids are cut
        private static List<CutResult> AreGeometrysCut(GeometryElement geomElement1, GeometryElement geomElement2)
        {
            // Tests every positive-volume solid of the first geometry against every one of the
            // second and gathers all cuts. The result is null when none are found, never an empty
            // list.
            List<CutResult> result = null;
            foreach (var solid in GetSolids(geomElement1))
            {
                foreach (var solid1 in GetSolids(geomElement2))
                {
                    var resulttmp = AreSolidsCut(solid, solid1);
                    if ((resulttmp is not null))
                    {
                        if ((result is null))
                            result = new List<CutResult>();
                        result.AddRange(resulttmp);
                    }
                }
            }

            return result;
        }
        /// Determine two solid wether they intersect
        public static List<CutResult> AreSolidsCut(Solid solid1, Solid solid2)
        {
            // Returns null at once for solids without faces, or when their bounding boxes do not
            // meet under BoxIntersect's default tolerance. Otherwise each face pair that
            // AreFacesCut reports is kept only when the two faces face each other. Null is
            // returned when no pair survives.
            List<CutResult> result;
            if ((solid1.Faces.Size > 0 & solid2.Faces.Size > 0))
            {
                if (BoxIntersect(solid1.GetBoundingBox(), solid2.GetBoundingBox()))
                {
                    result = null;
                    foreach (Face face2 in solid2.Faces)
                    {
                        foreach (Face face1 in solid1.Faces)
                        {
                            CutResult rs = AreFacesCut(face1, face2);
                            if (rs is not null)
                            {
                                // The first point of the first cut polygon is projected onto both
                                // faces so that each face's normal can be read there.
                                var pnt = rs.Boundary[0][0];
                                var normal1 = face1.ComputeNormal(face1.Project(pnt).UVPoint);
                                var normal2 = face2.ComputeNormal(face2.Project(pnt).UVPoint);
                                // The normal of a solid with negative volume is flipped before the
                                // comparison.
                                if (solid1.Volume < 0)
                                    normal1 = normal1.Negate();
                                if (solid2.Volume < 0)
                                    normal2 = normal2.Negate();
                                // Only opposite normals count, meaning faces that touch back to
                                // back. Example: a wall face with normal +X against a room face
                                // with normal -X is kept, while two faces that both face +X are
                                // not.
                                if (normal1.IsAlmostEqualTo(normal2.Negate()))
                                {
                                    if (result is null)
                                        result = new List<CutResult>();
                                    result.Add(rs);
                                }
                            }
                        }
                    }
                }
                else
                {
                    result = null;
                }
            }
            else
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Revit save area dot using a projected area which cannot generate office360 data.
        /// The area is different between projected area and true area.
        /// </summary>
        private static CutResult AreFacesIntersect(Face face1, Face face2)
        {
            // Round corners cause an approximate projected area that less than true area.
            // round cone, spline : Projected area less than face area
            // 圆顶天花和平面剪切
            var polygon1 = GetPolygonsFromFace(face2, face1);
            // Both outlines go into face1's UV space. polygon1 is face2's loops projected onto
            // face1, and polygon2 is face1 projected onto itself. Both use the analytic
            // projection, so they share one frame.
            var polygon2 = GetPolygonsFromFace(face1, face1);
            if ((polygon1 is null) || (polygon2 is null))
            {
                return null;
            }
            var clipper = new ClipperLib.Clipper();
            clipper.AddPaths(polygon1, ClipperLib.PolyType.ptSubject, true);
            // face2's outline is the subject and face1's is the clip; only their overlap is
            // requested.
            clipper.AddPaths(polygon2, ClipperLib.PolyType.ptClip, true);
            
            var resultpolygon = new List<List<IntPoint>>();
            // If the Clipper run fails, the method returns null.
            if (!clipper.Execute(ClipType.ctIntersection, resultpolygon))
            {
                return null;
            }
            var result = new List<List<XYZ>>();
            double resarea = 0;

            foreach (var polyresult in resultpolygon)
            {
                // Clipper.Area is signed by ring orientation, so holes subtract from the sum.
                resarea += Clipper.Area(polyresult);
                var polypt = new List<XYZ>();
                foreach (var pt in polyresult)
                {
                    // For Feet
                    var uv = GetUVFromIntPointY(pt);
                    // Each grid point is turned back into a UV and then into a model point on
                    // face1.
                    polypt.Add(EvaluateUVOnFace(uv, face1));
                }
                if ((polypt.Count > 0))
                {
                    // The first point is repeated so that each 3D polygon is explicitly closed.
                    polypt.Add(polypt[0]);
                }
                result.Add(polypt);
            }
            if (resarea != 0)
            {
                // Area scales with the square of 100000. For example, a 1 by 1 overlap measures
                // 1e10 on the integer grid and 1.0 after this division.
                resarea = resarea / (100000.0 * 100000.0); //'for Feet
            }
            else
            {
                // A total area of zero, including no overlap at all, gives null.
                return null;
            }

            var cutres = new CutResult(face1, result, resarea);
            return cutres;
        }

        private static XYZ Calc3DLineIntersection(XYZ startpt1, XYZ direction1, XYZ startpt2, XYZ direction2)
        {
            double x1 = startpt1.X;
            double y1 = startpt1.Y;
            double z1 = startpt1.Z;
            double m1 = direction1.X;
            double n1 = direction1.Y;
            double p1 = direction1.Z;
            // 注意使下面这些表达式不能等于零的小技巧……
            var a = x1 + y1;
            var b = y1 + z1;
            var m = m1 + n1;
            var q = n1 + p1;
            double x2 = startpt2.X;
            double y2 = startpt2.Y;
            double z2 = startpt2.Z;
            double m2 = direction2.X;
            double n2 = direction2.Y;
            double p2 = direction2.Z;
            // 注意使下面这些表达式不能等于零的小技巧……
            var c = x2 + y2;
            var d = y2 + z2;
            var o = m2 + n2;
            var r = n2 + p2;
            // When two lines are parallel return nothing
            double divisor = o * q - m * r;
            if (Math.Abs(divisor) < 0.000001d)
            {
                return null;
            }
            var y = (a * q - c * q - (m * b - m * d)) / divisor;
            double x;
            if (Math.Abs(m) > 0.000001d)
            {
                x = (c + o * y - a) / m;
            }
            else
            {
                x = (d + r * y - b) / q;
            }

            // The intersection may be virtual when two 3d lines pass the same plane at the same xy coordinate
            if ((startpt1 + x * direction1).IsAlmostEqualTo(startpt2 + y * direction2))
            {
                return startpt1 + x * direction1;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// function: 
        /// 1. judge the end point of a curve that whether contact with another curve;
        /// 2. if contact then extend it to insert ot split
        /// </summary>
        private static void JointCurves(List<Curve> list, int depth)
        {
            // Only the first and last curves of the list are examined, each through an unbound
            // copy. Depending on how the copies meet, curve1 is rebounded, both curves are trimmed
            // at their first intersection, or curve1 is moved to start at curve2's end and the
            // check repeats. Recursion stops once depth exceeds the list count.
            if (depth <= list.Count)
            {
                var curve1 = list.First();
                var curve1binf = curve1.Clone();
                curve1binf.MakeUnbound();

                var curve2 = list.Last();
                var curve2binf = curve2.Clone();
                curve2binf.MakeUnbound();
                IntersectionResultArray ri = null;
                // 判断端点相交关系
                var rs = curve1binf.Intersect(curve2binf, out ri);
                if (rs == SetComparisonResult.Disjoint)
                {
                    // insert
                    // 原端点重合则不插入直接合并
                    if (curve1.GetEndParameter(0) != curve2.GetEndParameter(1))
                    {
                        // MakeBound changes the curve objects held in the list in place. When
                        // curve1's start parameter differs from curve2's end parameter, curve2 is
                        // also removed from the list.
                        curve1.MakeBound(curve1.GetEndParameter(0), curve2.GetEndParameter(1));
                        list.Remove(curve2);
                    }
                    else
                    {
                        curve1.MakeBound(curve1.GetEndParameter(0), curve2.GetEndParameter(0));
                    }
                }
                else if (rs == SetComparisonResult.Subset || (rs == SetComparisonResult.Overlap && !curve1.GetEndPoint(0).IsAlmostEqualTo(curve2.GetEndPoint(1))))
                {
                    // Both curves are cut back to the first intersection point: curve1 keeps the
                    // part from that point to its end, and curve2 keeps the part from its start to
                    // that point.
                    var res = ri[0];
                    // split
                    curve1.MakeBound(curve1binf.Project(res.XYZPoint).Parameter, curve1.GetEndParameter(1));
                    curve2.MakeBound(curve2.GetEndParameter(0), curve2binf.Project(res.XYZPoint).Parameter);
                }
                else if (rs == SetComparisonResult.RightEmpty)
                {
                    // curve1 is replaced by a copy translated so that its start sits on curve2's
                    // end. The copy goes to the end of the list, and the check repeats one level
                    // deeper.
                    list.Remove(curve1);
                    curve1 = curve1.CreateTransformed(Transform.CreateTranslation(curve2.GetEndPoint(1).Subtract(curve1.GetEndPoint(0))));
                    list.Add(curve1);
                    JointCurves(list, depth + 1);
                }
            }
        }

        /// <summary>
        /// The two faces must share a runtime type and lie on the same surface before their
        /// outlines are intersected; any other pair gives null.
        /// </summary>
        public static CutResult AreFacesCut(Face roofFace, Face roomFace)
        {
            CutResult result;
            if ((string.Compare(roofFace.GetType().FullName, roomFace.GetType().FullName, false) == 0))
            {
                if (AreFacesCoincident(roofFace, roomFace))
                {
                    result = AreFacesIntersect(roofFace, roomFace);
                }
                else
                {
                    result = null;
                }
            }
            else
            {
                result = null;
            }
            return result;
        }


        /// <summary>
        /// Dispatches on the first face's type and casts the second with as, so callers compare the
        /// two types first. Any face type other than these six throws.
        /// </summary>
        private static bool AreFacesCoincident(Face roofFace, Face roomFace)
        {
            bool result;
            if (roofFace is PlanarFace)
            {
                result = PlanarFacesCoincident(roofFace as PlanarFace, roomFace as PlanarFace);
            }
            else if (roofFace is ConicalFace)
            {
                result = ConicalFacesCoincident(roofFace as ConicalFace, roomFace as ConicalFace);
            }
            else if (roofFace is CylindricalFace)
            {
                result = CylindricalFacesCoincident(roofFace as CylindricalFace, roomFace as CylindricalFace);
            }
            else if (roofFace is RevolvedFace)
            {
                result = RevolvedFacesCoincident(roofFace as RevolvedFace, roomFace as RevolvedFace);
            }
            else if (roofFace is HermiteFace)
            {
                result = HermiteFacesCoincident(roofFace as HermiteFace, roomFace as HermiteFace);
            }
            else if (roofFace is RuledFace)
            {
                result = RuledFacesCoincident(roofFace as RuledFace, roomFace as RuledFace);
            }

            else
            {
                throw new Exception("Not supported face type: " + roofFace.GetType().Name);
            }
            return result;
        }

        /// <summary>
        /// Both faces must have equal defining points and coincident defining curves, matched slot
        /// by slot.
        /// </summary>
        private static bool RuledFacesCoincident(RuledFace f1, RuledFace f2)
        {
            var c1 = f1.get_Curve(0);
            var c2 = f1.get_Curve(1);
            var p1 = f1.get_Point(0);
            var p2 = f1.get_Point(1);
            var c3 = f2.get_Curve(0);
            var c4 = f2.get_Curve(1);
            var p3 = f2.get_Point(0);
            var p4 = f2.get_Point(1);
            if (p1.IsAlmostEqualTo(p3) && p2.IsAlmostEqualTo(p4) && AreCurvesCoincident(c1, c3) && AreCurvesCoincident(c2, c4))
            {
                Trace.WriteLine("[Ruled face coincident found]");
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Two nulls count as coincident; one null, or differing runtime types, do not. Otherwise
        /// both curves are tessellated, must give the same number of points and must match point by
        /// point, either in order or with one list reversed. Example: (0,0,0)-&gt;(1,0,0) and
        /// (1,0,0)-&gt;(0,0,0) fail the forward test but match backward, so they are coincident.
        /// </summary>
        private static bool AreCurvesCoincident(Curve c1, Curve c2)
        {
            bool functionReturnValue;
            if (c1 is null &  c2 is null)
            {
                functionReturnValue = true;
            }
            else if (c1 is null ^c2 is null)
            {
                functionReturnValue = false;
            }
            else if (!(string.Compare(c1.GetType().FullName, c2.GetType().FullName, false) == 0))
            {
                functionReturnValue = false;
            }
            else
            {
                var xyzs1 = (List<XYZ>)(c1.Tessellate());
                var xyzs2 = (List<XYZ>)(c2.Tessellate());

                if (xyzs1.Count != xyzs2.Count)
                {
                    functionReturnValue = false;
                }
                else
                {
                    bool canequalforward;
                    bool canequalbackward;
                    canequalforward = true;
                    canequalbackward = true;
                    // Same direction array
                    {

                        var loopTo = xyzs1.Count - 1;
                        int i = 0;
                        while (i <= loopTo)
                        {
                            if (xyzs1[i].IsAlmostEqualTo(xyzs2[i]) == false)
                            {
                                canequalforward = false;
                                break;
                            }
                            i += 1;
                        }
                    }
                    if (!canequalforward)
                    {
                        var loopTo1 = xyzs1.Count - 1;
                        int j = 0;
                        while (j <= loopTo1)
                        {
                            if ((xyzs1[j].IsAlmostEqualTo(xyzs2[xyzs1.Count - j - 1]) == false))
                            {
                                canequalbackward = false;
                                break;
                            }
                            j += 1;
                        }
                    }
                    functionReturnValue = canequalforward == true ? true : canequalbackward;
                }
            }

            return functionReturnValue;
        }

        /// <remarks>Hermite faces fill during the roof modeling</remarks>
        private static bool HermiteFacesCoincident(HermiteFace f1, HermiteFace f2)
        {
            // Control points and mixed derivatives must match in count and then element by element
            // in the same order; no reversed match is tried.
            if (f1.Points.Count == f2.Points.Count && f1.MixedDerivs.Count == f2.MixedDerivs.Count)
            {
                {
                    var loopTo = f1.Points.Count - 1;
                    for (int i = 0; i <= loopTo; i++)
                    {
                        if (!f1.Points[i].IsAlmostEqualTo(f2.Points[i]))
                        {
                            return false;
                        }
                    }
                }
                {
                    var loopTo1 = f1.MixedDerivs.Count - 1;
                    for (int i = 0; i <= loopTo1; i++)
                    {
                        if (!f1.MixedDerivs[i].IsAlmostEqualTo(f2.MixedDerivs[i]))
                        {
                            return false;
                        }
                    }
                }
                Trace.WriteLine("[Hermite faces coincident found]");
                return true;
            }
            return false;
        }

        private static bool RevolvedFacesCoincident(RevolvedFace f1, RevolvedFace f2)
        {
            // Axis and origin must match directly, without allowing opposite axes, and the profile
            // curves must coincide in either direction.
            if (f1.Axis.IsAlmostEqualTo(f2.Axis) && f1.Origin.IsAlmostEqualTo(f2.Origin))
            {
                if (AreCurvesCoincident(f1.Curve, f2.Curve))
                {
                    Trace.WriteLine("[Revolved face coincident found]");
                    return true;
                }
            }
            return false;
        }

        private static bool CylindricalFacesCoincident(CylindricalFace f1, CylindricalFace f2)
        {
            // | binds tighter than && here, so four groups must all hold. The axes must be equal
            // or opposite; the origins must be equal or offset along an axis direction; the first
            // radius vectors must be equal or opposite; and the second radius vectors must be
            // equal or opposite.
            if (f1.Axis.IsAlmostEqualTo(f2.Axis) | f1.Axis.IsAlmostEqualTo(-f2.Axis) && f1.Origin.IsAlmostEqualTo(f2.Origin) | (f1.Origin - f2.Origin).Normalize().IsAlmostEqualTo(f1.Axis) | (f1.Origin - f2.Origin).Normalize().IsAlmostEqualTo(f2.Axis) | (f1.Origin - f2.Origin).Normalize().IsAlmostEqualTo(-f1.Axis) && f1.get_Radius(0).IsAlmostEqualTo(f2.get_Radius(0)) | f1.get_Radius(0).IsAlmostEqualTo(-f2.get_Radius(0)) && f1.get_Radius(1).IsAlmostEqualTo(f2.get_Radius(1)) | f1.get_Radius(1).IsAlmostEqualTo(-f2.get_Radius(1)))
            {
                Trace.WriteLine("[Cylindrical faces coincident found]");
                return true;
            }
            return false;
        }

        private static bool ConicalFacesCoincident(ConicalFace f1, ConicalFace f2)
        {
            // Every parameter must match directly: axis, origin, both radius vectors, and half
            // angle within DOUBLE_TOLERANCE. Opposite axes do not match.
            if (f1.Axis.IsAlmostEqualTo(f2.Axis) && f1.Origin.IsAlmostEqualTo(f2.Origin) && f1.get_Radius(0).IsAlmostEqualTo(f2.get_Radius(0)) && f1.get_Radius(1).IsAlmostEqualTo(f2.get_Radius(1)) && Math.Abs(f1.HalfAngle - f2.HalfAngle) < Constants.DOUBLE_TOLERANCE)
            {
                Trace.WriteLine("[Conical faces coincident found]");
                return true;
            }
            return false;
        }

        private static bool PlanarFacesCoincident(PlanarFace f1, PlanarFace f2)
        {
            // The same origin and the same normal give an immediate match.
            if (f1.Origin.IsAlmostEqualTo(f2.Origin) && f1.FaceNormal.IsAlmostEqualTo(f2.FaceNormal))
            {
                Trace.WriteLine("[Planar faces coincident found]");
                return true;
            }
            else if (f1.FaceNormal.IsAlmostEqualTo(f2.FaceNormal) || f1.FaceNormal.IsAlmostEqualTo(-f2.FaceNormal))
            {
                // For parallel or opposite normals, the point at parameter 0 on the first edge of
                // f2's first loop is tested against f1's plane, and its distance along f1's normal
                // must be below DOUBLE_TOLERANCE. Example: f1 at the origin with normal +Z and f2
                // with normal -Z match when that edge starts at (3,4,0), but not when it starts at
                // (3,4,0.5).
                var projectedPointOnF1FaceNormal = f2.EdgeLoops[0][0].Evaluate(0.0d);

                if (Math.Abs(f1.FaceNormal.DotProduct(projectedPointOnF1FaceNormal - f1.Origin)) < Constants.DOUBLE_TOLERANCE)
                {
                    Trace.WriteLine("[Planar faces coincident found]");
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                // Planes whose normals are neither parallel nor opposite never coincide.
                return false;
            }
        }
    }
}
