namespace Wellalor.Geometry.Enums
{
    /// <summary>
    /// Operation applied to two boundaries; Exclusion keeps what lies in one but not both.
    /// </summary>
    public enum BooleanOperator
    {
        Intersection,
        Union,
        Exclusion
    }

    /// <summary>
    /// Orientation that counts as positive (outer outline) for polygons.
    /// </summary>
    public enum WindingOrder
    {
        Clockwise,
        CounterClockwise
    }

    public enum QuadrangleType
    {
        Rechtangle,
        Trapez
    }
}
