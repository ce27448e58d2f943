/*
 * Exposes an element id's numeric value as a long.
 */
using Autodesk.Revit.DB;

namespace Wellalor.Tables.RevitAddin.Extensions
{
    internal static class ElementIdExtensions
    {
        public static long GetValue(this ElementId elemid) => elemid.Value;
    }
}
