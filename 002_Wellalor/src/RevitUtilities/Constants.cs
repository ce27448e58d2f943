/*
 * Holds two shared static tolerances, one for general double comparisons and a looser one for
 * areas.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

namespace Wellalor.RevitUtilities
{
    public class Constants
    {
        public static readonly double DOUBLE_TOLERANCE = 0.000000001;
        public static readonly double AREA_TOLERANCE = 0.001;
    }
}
