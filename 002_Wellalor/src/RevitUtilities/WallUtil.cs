/*
 * Finds walls that sit against a given wall. Candidates are walls in the same view or document
 * whose height range overlaps it and whose location curves are lines or arcs that GeomUtil judges
 * parallel and close. A candidate whose curve distance equals half the sum of the two widths is
 * joined directly; other close parallel walls are kept as probable. Unless justNext is set,
 * probable walls are then chained outward round by round from the directly joined ones, using the
 * same width rule.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// Wall utilities which is not provided as api.
    /// </summary>
    public class WallUtil
    {
        /// <summary>
        /// This is the largest curve distance at which a wall is a candidate at all, in the units
        /// CalcDistanceBetweenCurve returns. It limits the search and is not the join test itself.
        /// </summary>
        public static readonly double JOINED_WALL_DISTANCE_TOLERANCE = 5d;

        /// <summary>
        /// Get Wall joined with checking wall. checking Wall does not have to be joined
        /// </summary>
        /// <param name="revitView">document view</param>
        /// <param name="checkingwall">wall which needs to check</param>
        /// <param name="justNext">Wall connected directly to checking wall or Wall connected indirectly to checking wall</param>
        public static List<Wall> GetJoinedWalls(View revitView, Wall checkingwall, bool justNext = false)
        {
            List<Wall> connectedWalls = new List<Wall>();
            List<Wall> probableWalls = new List<Wall>();
            Document doc = checkingwall.Document;
            LocationCurve objLocationCurve = checkingwall.Location as LocationCurve;
            BoundingBoxXYZ XYZWallBoundingBox = checkingwall.get_BoundingBox(null);
            // A wall without a location curve or bounding box yields an empty list.
            if (objLocationCurve != null && XYZWallBoundingBox != null)
            {
                FilteredElementCollector wallCollector;
                // With a view, only walls collected for that view are checked; a null view
                // searches the whole document.
                if (revitView != null)
                {
                    wallCollector = new FilteredElementCollector(doc, revitView.Id);
                }
                else
                {
                    wallCollector = new FilteredElementCollector(doc);
                }
                foreach (var element in wallCollector.OfClass(typeof(Wall)).WhereElementIsNotElementType().ToElements())
                {
                    Wall wall = element as Wall;
                    if (wall.Id.IntegerValue != checkingwall.Id.IntegerValue)
                    {
                        BoundingBoxXYZ XYZTWallBoundingBox = wall.get_BoundingBox(null);
                        // Walls whose height ranges do not overlap are skipped; ranges that just
                        // touch still count.
                        if (XYZTWallBoundingBox != null && !(XYZTWallBoundingBox.Min.Z > XYZWallBoundingBox.Max.Z | XYZTWallBoundingBox.Max.Z < XYZWallBoundingBox.Min.Z))
                        {
                            LocationCurve objLocationCurveCompare = wall.Location as LocationCurve;
                            if ((objLocationCurveCompare.Curve is Line | objLocationCurveCompare.Curve is Arc) && GeomUtil.AreCurveParallel(objLocationCurveCompare.Curve, objLocationCurve.Curve))
                            {
                                double distance = GeomUtil.CalcDistanceBetweenCurve(objLocationCurve.Curve, objLocationCurveCompare.Curve);
                                // A negative distance is rejected, as well as one above the
                                // tolerance.
                                if (!(distance > JOINED_WALL_DISTANCE_TOLERANCE | distance < 0d))
                                {
                                    // The distance is computed again with argument 1. Both results
                                    // must be within the tolerance and equal to each other within
                                    // Constants.DOUBLE_TOLERANCE.
                                    double distanceFlip = GeomUtil.CalcDistanceBetweenCurve(objLocationCurve.Curve, objLocationCurveCompare.Curve, 1);
                                    if (!(distanceFlip > JOINED_WALL_DISTANCE_TOLERANCE | distanceFlip < 0d)
                                        && !(System.Math.Abs(distance - distanceFlip) > Constants.DOUBLE_TOLERANCE))
                                    {
                                        double warpDistance = checkingwall.Width;
                                        // Directly joined means the curves are half the sum of the
                                        // widths apart, so the faces meet: widths 0.5 and 0.3 need
                                        // a distance of 0.4.
                                        if (System.Math.Abs(distance - (warpDistance + wall.Width) / 2d) < Constants.DOUBLE_TOLERANCE)
                                        {
                                            connectedWalls.Add(wall);
                                        }
                                        else
                                        {
                                            probableWalls.Add(wall);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // From probable wall surrounds right connected wall
                if (!justNext)
                {
                    List<Wall> newbaseWalls = new List<Wall>(connectedWalls);
                    // connectedWalls only grows, so the loop ends through the break when a round
                    // finds nothing. With no direct walls it never runs and the result is empty.
                    while (connectedWalls.Count > 0)
                    {
                        List<Wall> freshedWalls = new List<Wall>();
                        int i;
                        var loopTo = probableWalls.Count - 1;
                        // Each round tests the remaining probable walls only against the walls
                        // found in the previous round (the direct ones in the first round). The
                        // distance must be above zero and follow the same half-width-sum rule.
                        for (i = 0; i <= loopTo; i++)
                        {
                            Wall probableWall = probableWalls[i];
                            foreach (Wall baseWall in newbaseWalls)
                            {
                                double dist = GeomUtil.CalcDistanceBetweenCurve((probableWall.Location as LocationCurve).Curve, (baseWall.Location as LocationCurve).Curve);
                                if (dist > 0d & System.Math.Abs(dist - (baseWall.Width + probableWall.Width) / 2d) < Constants.DOUBLE_TOLERANCE)
                                {
                                    connectedWalls.Add(probableWall);
                                    freshedWalls.Add(probableWall);
                                    // Found once, so the round's other base walls are not tested.
                                    break;
                                }
                            }
                        }
                        if (freshedWalls.Count == 0)
                        {
                            break;
                        }
                        foreach (Wall freshWall in freshedWalls)
                        {
                            // Found walls leave the probable list so none is added twice, and each
                            // round's finds become the next round's bases. For example, wall C,
                            // touching B, which touches the checked wall, is found in round one.
                            probableWalls.Remove(freshWall);
                        }
                        newbaseWalls.Clear();
                        newbaseWalls.AddRange(freshedWalls);
                    }
                }

                return connectedWalls;
            }
            else
            {
                return connectedWalls;
            }
        }
    }
}
