/*
 * Extends Revit categories with a parent-prefixed display name and their built-in category value.
 */
using Autodesk.Revit.DB;

namespace Wellalor.Tables.RevitAddin.Extensions
{
    internal static class CategoryExtensions
    {
        public static string GetFullName(this Category cat)
        {
            // Skips the prefix when the name already starts with the parent's name and " - ", so
            // it is never doubled.
            if (cat.Parent != null && !cat.Name.StartsWith(cat.Parent.Name + " - "))
                return cat.Parent.Name + " - " + cat.Name;
            return cat.Name;
        }

        public static BuiltInCategory GetBuiltinCategory(this Category cat) => cat.BuiltInCategory;
    }
}
