/*
 * Declares the option enumerations of a polygon clipping library: boolean operation kind, edge
 * direction and side, line end and path kinds, corner joins, fill rules and operand role.
 * Direction and EdgeSide are internal to the assembly; all others are public.
 */
namespace ClipperLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime;

    public enum ClipType
    {
        ctIntersection,
        ctUnion,
        ctDifference,
        ctXor
    }

    internal enum Direction
    {
        dRightToLeft,
        dLeftToRight
    }

    internal enum EdgeSide
    {
        esLeft,
        esRight
    }

    public enum EndType
    {
        etClosed,
        etButt,
        etSquare,
        etRound
    }

    public enum PathType
    {
        etClosedPolygon,
        etClosedLine,
        etOpenButt,
        etOpenSquare,
        etOpenRound
    }

    public enum JoinType
    {
        jtSquare,
        jtRound,
        jtMiter
    }

    /// <summary>
    /// The standard rules for deciding which regions count as inside a polygon from edge winding.
    /// </summary>
    public enum FillRule
    {
        pftEvenOdd,
        pftNonZero,
        pftPositive,
        pftNegative
    }

    public enum PolyType2
    {
        ptSubject,
        ptClip
    }
}
