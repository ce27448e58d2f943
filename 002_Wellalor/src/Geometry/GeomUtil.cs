/*
 * Performs boolean operations (intersection, union and exclusion) on boundaries made of polygons
 * of line segments, and builds curves from point lists and chains loose segments end to end.
 * GetIntersection gathers segment crossings through GetCrossings, which marks each crossing with a
 * forward and a backward segment and polygon. CalcIntersectionFromCrossings then walks from
 * crossing to crossing along forward segments to trace the result polygons, and polygons with no
 * crossings are kept or dropped by point containment and rotation direction. The Crossings list on
 * each segment is shared mutable state: it is cleared and refilled right before tracing reads it.
 * Exclusion is computed as the union intersected with the reversed intersection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Geometry.Enums;

namespace Wellalor.Geometry
{
	[StandardModule]
	[HideModuleName]
	public sealed class GeomUtil
	{
		/// <summary>
		/// Absolute tolerance of one millionth; the methods below write this value as a literal
		/// instead of reading the constant.
		/// </summary>
		public const double TOLERANCE = 0.000001;

		/// <summary>
		/// The comparison is absolute and strict: 1.0 and 1.0000005 are equal, while 1.0 and
		/// 1.000002 are not.
		/// </summary>
		public static bool AlmostEqual(double value1, double value2)
		{
			return Math.Abs(value1 - value2) < 0.000001;
		}

		/// <summary>
		/// Returns null when the bounding boxes do not meet, the lines are parallel, or the meeting
		/// point lies outside either segment; otherwise it returns the point with its position
		/// (0..1) along each segment. Flipping any one of these swaps which segment becomes
		/// forward: the sign of the rotation angle, clockwise winding, or the Union operator.
		/// </summary>
		public static Crossing GetCrossing(ref Curve segment1, ref Curve segment2, BooleanOperator boolOperator)
		{
			if (segment1.BoundingBox.Intersect(segment2.BoundingBox) == null)
			{
				return null;
			}
			// The non-short-circuit Or evaluates both type tests; any non-line pair whose boxes
			// overlap throws.
			if (!(segment1 is Line) | !(segment2 is Line))
			{
				throw new ApplicationException("Sorry, This Library still doesn't support the intersection calcaulation about two non-line segments");
			}
			Line line = (Line)segment1;
			Line line2 = (Line)segment2;
			// The denominator below is zero for parallel direction vectors, so parallel lines must
			// return before it.
			if (line.IsParallel(line2))
			{
				return null;
			}
			Crossing result = new Crossing();
			double dx1 = line.EndPoint.X - line.StartPoint.X;
			double dx2 = line2.EndPoint.X - line2.StartPoint.X;
			double dy1 = line.EndPoint.Y - line.StartPoint.Y;
			double dy2 = line2.EndPoint.Y - line2.StartPoint.Y;
			// Solves start1 + t*d1 = start2 + s*d2 for s on line2 with cross products. For
			// (0,0)-(2,0) against (1,-1)-(1,1): (0*(-1) - 2*1) / (0*0 - 2*2) = 0.5.
			double pos2 = (dy1 * (line.StartPoint.X - line2.StartPoint.X) - dx1 * (line.StartPoint.Y - line2.StartPoint.Y)) / (dy1 * dx2 - dx1 * dy2);
			// The tolerance lets a crossing exactly at an endpoint count, so vertex touches are
			// reported.
			if (pos2 + 0.000001 >= 0.0 && pos2 - 1.0 <= 0.000001)
			{
				double pos1;
				// pos1 is recovered from whichever component of line1 is not near zero. In the
				// example dy1 is 0, so pos1 = (0 - (0-1)) / 2 = 0.5, which gives the point (1,0).
				if (Math.Abs(dy1) > 0.000001)
				{
					pos1 = (pos2 * dy2 - (line.StartPoint.Y - line2.StartPoint.Y)) / dy1;
				}
				else
				{
					pos1 = (pos2 * dx2 - (line.StartPoint.X - line2.StartPoint.X)) / dx1;
				}
				if (pos1 + 0.000001 >= 0.0 && pos1 - 1.0 <= 0.000001)
				{
					result = new Crossing(line.StartPoint.X + pos1 * dx1, line.StartPoint.Y + pos1 * dy1);
					if (!(line.GetRotationAngle(line2) < 0.0 ^ ((Geometry.WindingOrder == WindingOrder.Clockwise) ^ (boolOperator == BooleanOperator.Union))))
					{
						result.ForwardPos = pos2;
						result.ForwardSegment = line2;
						result.BackwardPos = pos1;
						result.BackwardSegment = line;
					}
					else
					{
						result.ForwardPos = pos1;
						result.ForwardSegment = line;
						result.BackwardPos = pos2;
						result.BackwardSegment = line2;
					}
					return result;
				}
			}
			return null;
		}

		/// <summary>
		/// Tests every pair of segments from the two polygons. It attaches the polygons to each
		/// crossing in the same forward/backward roles as its segments.
		/// </summary>
		public static List<Crossing> GetCrossings(ref CurvePolygon polygon1, ref CurvePolygon polygon2, BooleanOperator boolOperator = BooleanOperator.Intersection)
		{
			List<Crossing> list = new List<Crossing>();
			if (polygon1.BoundingBox.Intersect(polygon2.BoundingBox) == null)
			{
				return list;
			}
			for (int index1 = 0; index1 <= polygon1.Segments.Count - 1; index1++)
			{
				for (int index2 = 0; index2 <= polygon2.Segments.Count - 1; index2++)
				{
					Curve segment = polygon1.Segments[index1];
					Curve segment2 = polygon2.Segments[index2];
					Crossing crossing = GetCrossing(ref segment, ref segment2, boolOperator);
					if (crossing != null)
					{
						// ForwardSegment is one of the two input segments, so an ID match tells
						// which polygon owns it.
						if (crossing.ForwardSegment.ID == segment2.ID)
						{
							crossing.ForwardPolygon = polygon2;
							crossing.BackwardPolygon = polygon1;
						}
						else
						{
							crossing.BackwardPolygon = polygon2;
							crossing.ForwardPolygon = polygon1;
						}
						bool skip = false;
						// For intersection and union, a crossing at an endpoint of both segments
						// is dropped when a neighbour of each segment runs in the other segment's
						// direction. This keeps such corner contacts out of tracing.
						if ((boolOperator == BooleanOperator.Intersection || boolOperator == BooleanOperator.Union)
							&& (AlmostEqual(crossing.ForwardPos, 1.0) || AlmostEqual(crossing.ForwardPos, 0.0))
							&& (AlmostEqual(crossing.BackwardPos, 0.0) || AlmostEqual(crossing.BackwardPos, 1.0)))
						{
							CurvePolygon backwardPolygon = crossing.BackwardPolygon;
							CurvePolygon forwardPolygon = crossing.ForwardPolygon;
							// Neighbours wrap around the closed polygon: with 4 segments, the
							// previous of index 0 is (0-1+4)%4 = 3.
							Curve nextBackward = backwardPolygon.Segments[(backwardPolygon.Segments.IndexOf(crossing.BackwardSegment) + 1) % backwardPolygon.Segments.Count];
							Curve previousBackward = backwardPolygon.Segments[(backwardPolygon.Segments.IndexOf(crossing.BackwardSegment) - 1 + backwardPolygon.Segments.Count) % backwardPolygon.Segments.Count];
							Curve previousForward = forwardPolygon.Segments[(forwardPolygon.Segments.IndexOf(crossing.ForwardSegment) - 1 + forwardPolygon.Segments.Count) % forwardPolygon.Segments.Count];
							Curve nextForward = forwardPolygon.Segments[(forwardPolygon.Segments.IndexOf(crossing.ForwardSegment) + 1) % forwardPolygon.Segments.Count];
							if ((nextBackward.GetDirection().Equals(crossing.ForwardSegment.GetDirection()) | previousBackward.GetDirection().Equals(crossing.ForwardSegment.GetDirection())) && (previousForward.GetDirection().Equals(crossing.BackwardSegment.GetDirection()) | nextForward.GetDirection().Equals(crossing.BackwardSegment.GetDirection())))
							{
								skip = true;
							}
						}
						if (!skip)
						{
							list.Add(crossing);
						}
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Clears Crossings on every segment of both boundaries, then returns an empty list as soon
		/// as a non-line segment is met. Any segments already cleared stay cleared.
		/// </summary>
		public static List<Crossing> GetCrossings(ref Boundary boundary1, ref Boundary boundary2, BooleanOperator boolOperator = BooleanOperator.Intersection)
		{
			List<Crossing> list = new List<Crossing>();
			foreach (CurvePolygon polygon in boundary1.Polygons)
			{
				foreach (Curve segment in polygon.Segments)
				{
					if (!(segment is Line))
					{
						return list;
					}
					segment.Crossings.Clear();
				}
			}
			foreach (CurvePolygon polygon in boundary2.Polygons)
			{
				foreach (Curve segment in polygon.Segments)
				{
					if (!(segment is Line))
					{
						return list;
					}
					segment.Crossings.Clear();
				}
			}
			foreach (CurvePolygon outerPolygon1 in boundary1.Polygons)
			{
				CurvePolygon polygon1 = outerPolygon1;
				foreach (CurvePolygon outerPolygon2 in boundary2.Polygons)
				{
					CurvePolygon polygon2 = outerPolygon2;
					List<Crossing> crossings = GetCrossings(ref polygon1, ref polygon2, boolOperator);
					foreach (Crossing item in crossings)
					{
						bool duplicate = false;
						foreach (Crossing existing in list)
						{
							// A crossing is a duplicate when it Equals one already kept and both
							// its forward and backward segments have the same directions as that
							// one's.
							if (!(item.Equals(existing) && item.ForwardSegment.GetDirection().Equals(existing.ForwardSegment.GetDirection()) && item.BackwardSegment.GetDirection().Equals(existing.BackwardSegment.GetDirection())))
							{
								continue;
							}
							duplicate = true;
							break;
						}
						if (duplicate)
						{
							continue;
						}
						// The crossing is registered only on its backward segment. Tracing looks
						// up candidates on the segment being walked by matching BackwardSegment.
						item.BackwardSegment.AddCrossing(item);
						list.Add(item);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Returns null for null or empty inputs, and also when the result has no polygons.
		/// </summary>
		public static Boundary GetIntersection(Boundary boundary1, Boundary boundary2, BooleanOperator boolOperator = BooleanOperator.Intersection)
		{
			if (boundary1 == null || boundary1.Polygons.Count == 0)
			{
				return null;
			}
			if (boundary2 == null || boundary2.Polygons.Count == 0)
			{
				return null;
			}
			if (boolOperator == BooleanOperator.Exclusion)
			{
				// Exclusion: reversing the intersection turns it into holes, and intersecting the
				// union with them leaves the parts covered by just one boundary.
				Boundary unionBoundary = GetIntersection(boundary1, boundary2, BooleanOperator.Union);
				Boundary intersectionBoundary = GetIntersection(boundary1, boundary2, BooleanOperator.Intersection);
				if (intersectionBoundary == null)
				{
					return unionBoundary;
				}
				intersectionBoundary.Reverse();
				return GetIntersection(unionBoundary, intersectionBoundary, BooleanOperator.Intersection);
			}
			// Copies are taken so that removing crossed polygons does not alter the input
			// boundaries.
			List<CurvePolygon> list = new List<CurvePolygon>(boundary1.Polygons);
			List<CurvePolygon> otherPolygons = new List<CurvePolygon>(boundary2.Polygons);
			List<Crossing> crossings = GetCrossings(ref boundary1, ref boundary2, boolOperator);
			foreach (Crossing item in crossings)
			{
				if (list.Count == 0 & otherPolygons.Count == 0)
				{
					break;
				}
				// Any polygon touched by a crossing is traced through the crossings, so it is
				// removed from the untouched lists.
				list.Remove(item.ForwardPolygon);
				list.Remove(item.BackwardPolygon);
				otherPolygons.Remove(item.ForwardPolygon);
				otherPolygons.Remove(item.BackwardPolygon);
			}
			// This consumes the crossings list, because tracing removes each crossing it visits.
			Boundary result = CalcIntersectionFromCrossings(crossings);
			foreach (CurvePolygon polygon in list)
			{
				// A polygon without crossings lies wholly inside or outside the other boundary, so
				// the midpoint of its first segment decides containment for all of it.
				int containment = boundary2.ContainsPoint(polygon.Segments.First().GetMiddlePoint());
				if (containment > 0 & (boolOperator == BooleanOperator.Intersection))
				{
					result.AddPolygon(polygon);
				}
				else if (polygon.RotateDirection > 0 & (boolOperator == BooleanOperator.Union))
				{
					result.AddPolygon(polygon);
				}
			}
			foreach (CurvePolygon polygon in otherPolygons)
			{
				int containment = boundary1.ContainsPoint(polygon.Segments.First().GetMiddlePoint());
				if (containment > 0 & (boolOperator == BooleanOperator.Intersection))
				{
					result.AddPolygon(polygon);
				}
				else if (containment != 0 && polygon.RotateDirection > 0 & (boolOperator == BooleanOperator.Union))
				{
					result.AddPolygon(polygon);
				}
				else if (containment == 0 && ((polygon.RotateDirection > 0 & (boolOperator == BooleanOperator.Union)) || (polygon.RotateDirection < 0 & (boolOperator == BooleanOperator.Intersection))) && result.ContainsPoint(polygon.Segments.First().GetMiddlePoint()) != 0)
				{
					result.AddPolygon(polygon);
				}
			}
			// Normalize runs before the emptiness check, so the null test sees the normalized
			// polygon count.
			result.Normalize();
			if (result.Polygons.Count == 0)
			{
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Returns null for a null list or fewer than two points; otherwise it returns a line, an
		/// arc or a polyline.
		/// </summary>
		public static Curve GetCurveFromPoints(List<PointXY> points)
		{
			if (points != null && points.Count >= 2)
			{
				// Collinear points within 0.0001 collapse to a single line from the first point to
				// the last.
				if (CheckPointsOnLine(points))
				{
					return new Line(points.First(), points.Last());
				}
				// An arc is tried only for more than 10 points. The third point is at index
				// Math.Round(Count/2), which rounds halves to even: 11 points give 5.5, so index
				// 6.
				if (points.Count > 10)
				{
					try
					{
						Arc arc = new Arc(points.First(), points.Last(), points[Conversions.ToInteger(Math.Round((double)points.Count / 2.0))]);
						bool onArc = true;
						for (int index = 1; index <= points.Count - 1; index++)
						{
							// Every point from index 1 on must lie within 0.001 of the radius.
							if (Math.Abs(points[index].Distance(arc.Center) - arc.Radius) > 0.001)
							{
								onArc = false;
								break;
							}
						}
						if (onArc)
						{
							return arc;
						}
					}
					catch (Exception ex)
					{
						// A failed Arc construction is swallowed, and the points fall through to a
						// polyline.
						ProjectData.SetProjectError(ex);
						ProjectData.ClearProjectError();
					}
				}
				return new Polyline(points);
			}
			return null;
		}

		/// <summary>
		/// The two endpoints define the line, so only the interior points are projected onto it.
		/// </summary>
		private static bool CheckPointsOnLine(List<PointXY> points)
		{
			if (points.Count < 2)
			{
				return false;
			}
			if (points.Count == 2)
			{
				return true;
			}
			Line line = new Line(points.First(), points.Last());
			bool result = true;
			for (int index = 1; index <= points.Count - 2; index++)
			{
				double distance = line.Project(points[index]).Distance;
				if (distance > 0.0001)
				{
					result = false;
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// Repeatedly takes the first remaining crossing and follows forward segments to the next
		/// crossing until it returns to a collected point. Each closed loop becomes a polygon. With
		/// one crossing or none it returns an empty boundary. Any exception is swallowed and the
		/// polygons built so far are returned.
		/// </summary>
		private static Boundary CalcIntersectionFromCrossings(List<Crossing> crossings)
		{
			Boundary result = new Boundary();
			try
			{
				if (crossings.Count > 1)
				{
					do
					{
						Crossing current = crossings[0];
						Crossing start = current;
						List<PointXY> points = new List<PointXY>();
						points.Add(new PointXY(current.X, current.Y));
						while (true)
						{
							bool found = false;
							Crossing next = null;
							// The starting value exceeds any position in 0..1, so the first
							// matching candidate always wins.
							double nextPos = 9999.0;
							foreach (Crossing candidate in current.ForwardSegment.Crossings)
							{
								// Skips the crossing at the current location, which is usually the
								// current crossing itself.
								if (AlmostEqual(current.X, candidate.X) & AlmostEqual(current.Y, candidate.Y))
								{
									continue;
								}
								// Only crossings further along the same segment count, and the
								// nearest one is chosen.
								if (ReferenceEquals(current.ForwardPolygon, candidate.BackwardPolygon) && ReferenceEquals(current.ForwardSegment, candidate.BackwardSegment) && !(candidate.BackwardPos <= current.ForwardPos) && candidate.BackwardPos < nextPos)
								{
									found = true;
									next = candidate;
									nextPos = candidate.BackwardPos;
								}
							}
							if (!found)
							{
								// When the current segment has no further crossing, the walk
								// follows the forward polygon's later segments and collects their
								// end points until one carries a crossing.
								List<Curve> forwardSegments = current.ForwardPolygon.Segments;
								int index = forwardSegments.IndexOf(current.ForwardSegment);
								int startIndex = index;
								next = null;
								nextPos = double.MaxValue;
								do
								{
									points.Add(forwardSegments[index].EndPoint);
									index = (index + 1) % forwardSegments.Count;
									foreach (Crossing candidate in forwardSegments[index].Crossings)
									{
										if (ReferenceEquals(candidate.BackwardPolygon, current.ForwardPolygon) && ReferenceEquals(candidate.BackwardSegment, forwardSegments[index]) && candidate.BackwardPos < nextPos)
										{
											next = candidate;
											nextPos = candidate.BackwardPos;
										}
									}
								}
								while (next == null && index != startIndex);
								// A full lap with no crossing ends this loop.
								if (index == startIndex && next == null)
								{
									break;
								}
							}
							bool visited = false;
							int visitedIndex = 0;
							foreach (PointXY point in points)
							{
								// The last matching point wins. Points before it are cut off so
								// the polygon starts and ends at that crossing.
								if (point.Equals(next))
								{
									visited = true;
									visitedIndex = points.IndexOf(point);
								}
							}
							if (visited)
							{
								points = new List<PointXY>(points.GetRange(visitedIndex, points.Count - visitedIndex));
								break;
							}
							points.Add(new PointXY(next.X, next.Y));
							crossings.Remove(next);
							current = next;
						}
						// The start crossing is removed here, so the outer loop still shrinks the
						// list even when the walk breaks early.
						crossings.Remove(start);
						Polygon polygon = new Polygon(points);
						result.AddPolygon(polygon);
					}
					while (crossings.Count != 0);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Clears the segments' crossings, then tests every pair of segments except neighbours.
		/// Index 0 against the last segment counts as neighbours because the polygon is closed.
		/// Each crossing goes onto both segments' lists. Returns null when there are no crossings.
		/// </summary>
		private static Boundary GetSelfIntersection(ref Polygon polygon, BooleanOperator opr)
		{
			List<Crossing> list = new List<Crossing>();
			foreach (Curve curve in polygon.Segments)
			{
				curve.Crossings.Clear();
			}
			for (int index1 = 0; index1 <= polygon.Segments.Count - 1; index1++)
			{
				for (int index2 = index1 + 1; index2 <= polygon.Segments.Count - 1; index2++)
				{
					if (Math.Abs(index2 - index1) <= 1 || (index1 == 0 && index2 == polygon.Segments.Count - 1))
					{
						continue;
					}
					Curve segment = polygon.Segments[index1];
					Curve segment2 = polygon.Segments[index2];
					Crossing crossing = GetCrossing(ref segment, ref segment2, opr);
					if (crossing != null)
					{
						crossing.ForwardPolygon = polygon;
						crossing.BackwardPolygon = polygon;
						list.Add(crossing);
						segment.Crossings.Add(crossing);
						segment2.Crossings.Add(crossing);
					}
				}
			}
			if (list.Count > 0)
			{
				return CalcIntersectionFromCrossings(list);
			}
			return null;
		}

		/// <summary>
		/// Merges the loops traced for intersection and for union. If there is no self-crossing,
		/// the polygon itself stands in for the intersection part.
		/// </summary>
		public static Boundary RemoveSelfIntersection(Polygon polygon)
		{
			List<CurvePolygon> list = new List<CurvePolygon>();
			Boundary selfIntersection = GetSelfIntersection(ref polygon, BooleanOperator.Intersection);
			if (selfIntersection == null)
			{
				list.Add(polygon);
			}
			else
			{
				list.AddRange(selfIntersection.Polygons);
			}
			Boundary selfUnion = GetSelfIntersection(ref polygon, BooleanOperator.Union);
			if (selfUnion != null)
			{
				list.AddRange(selfUnion.Polygons);
			}
			Boundary boundary = new Boundary(list);
			boundary.Normalize();
			return boundary;
		}

		/// <summary>
		/// Only Polygon instances are split; other CurvePolygons are copied with their same
		/// segments.
		/// </summary>
		public static Boundary RemoveSelfIntersection(Boundary boundary)
		{
			List<CurvePolygon> list = new List<CurvePolygon>();
			foreach (CurvePolygon polygon in boundary.Polygons)
			{
				if (polygon is Polygon simplePolygon)
				{
					list.AddRange(RemoveSelfIntersection(simplePolygon).Polygons);
				}
				else
				{
					list.Add(new CurvePolygon(polygon.Segments));
				}
			}
			Boundary result = new Boundary(list);
			result.Normalize();
			return result;
		}

		/// <summary>
		/// Chains segments greedily from the first one, reversing in place any segment whose end
		/// point meets the current end. The input list is emptied as segments are used. It needs at
		/// least one segment, because segmentlist[0] throws on an empty list.
		/// </summary>
		public static List<Curve> SortSegementList(List<Curve> segmentlist, double tolerance = 1E-06)
		{
			List<Curve> list = new List<Curve>();
			Curve current = segmentlist[0];
			list.Add(current);
			segmentlist.Remove(current);
			while (true)
			{
				if (segmentlist.Count > 0)
				{
					Curve next = null;
					foreach (Curve segment in segmentlist)
					{
						if (segment.StartPoint.AlmostEquals(current.EndPoint, tolerance))
						{
							next = segment;
							break;
						}
						if (segment.EndPoint.AlmostEquals(current.EndPoint, tolerance))
						{
							segment.Reverse();
							next = segment;
							break;
						}
					}
					if (next != null)
					{
						list.Add(next);
						current = next;
						segmentlist.Remove(next);
						continue;
					}
				}
				// Returns the chain once every segment is used, and null when the remaining
				// segments cannot attach.
				if (segmentlist.Count <= 0)
				{
					break;
				}
				return null;
			}
			return list;
		}
	}
}
