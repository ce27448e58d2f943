/*
 * Extends Revit elements with reflection-based property checks, display names for elements and
 * their types, a per-element instance count and host lookup. The count lives in a static
 * dictionary keyed by the numeric element id. Host lookup checks the element's kind, and
 * analytical elements go through the document's analytical-to-physical association manager.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Wellalor.Tables.Exceptions;
using Wellalor.Tables.Utils;
using ElementId = Autodesk.Revit.DB.ElementId;

namespace Wellalor.Tables.RevitAddin.Extensions
{
    internal static class ElementExtensions
    {
        /// <summary>
        /// Static, so it is shared by all calls and documents; ids with the same numeric value in
        /// different documents share one entry.
        /// </summary>
        private static readonly Dictionary<long, int> _extensionFieldCountOfInstance = new Dictionary<long, int>();

        /// <summary>
        /// Matches the runtime type's public property names, ignoring case.
        /// </summary>
        public static bool ContainProperty(this Element elem, string name)
            => elem.GetType().GetProperties().Where(it => it.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase)).Count() > 0;

        public static string GetFullTypeName(this Element elem)
        {
            var elemTypeId = elem.GetTypeId();
            var elemType = elem.Document.GetElement(elemTypeId);
            // Returns an empty string when the type id resolves to no element in the document.
            if (elemType != null)
                return GetFullName(elemType);
            else
                return "";
        }

        public static string GetFullName(this Element elem)
        {
            // Types give "Family: Name", non-template views give "ViewFamily:Name" with no space,
            // and anything else gives just its name.
            if (elem is ElementType)
                return $"{(elem as ElementType).FamilyName}: {elem.Name}";
            else if (elem is View && !(elem as View).IsTemplate)
                return $"{elem.get_Parameter(BuiltInParameter.VIEW_FAMILY).AsString()}:{elem.Name}";
            else
                return elem.Name;
        }

        /// <summary>
        /// Null means no count has been set for this id.
        /// </summary>
        public static int? GetCountOfInstance(this Element elem)
            => _extensionFieldCountOfInstance.TryGetValue(ElementIdExtensions.GetValue(elem.Id), out int result) ? result : (int?)null;

        public static void SetCountOfInstance(this Element elem, int value)
        {
            // Inserts a new entry or overwrites the existing one.
            if (!_extensionFieldCountOfInstance.ContainsKey(ElementIdExtensions.GetValue(elem.Id)))
                _extensionFieldCountOfInstance.Add(ElementIdExtensions.GetValue(elem.Id), value);
            else
                _extensionFieldCountOfInstance[ElementIdExtensions.GetValue(elem.Id)] = value;
        }

        public static Element GetHost(this Element elem)
        {
            // Known host-bearing classes are checked first; any other element falls back to
            // reading a property named Host through Helper.GetProperty.
            if (elem is Rebar)
                return elem.Document.GetElement((elem as Rebar).GetHostId());
            else if (elem is LoadBase)
                return elem.Document.GetElement((elem as LoadBase).HostElementId);
            else if (elem is AnalyticalElement)
                return GetAnayticalAssociatedElement(elem);
            else if (elem is Autodesk.Revit.DB.InsulationLiningBase)
                return elem.Document.GetElement((elem as InsulationLiningBase).HostElementId);
            else
                return Helper.GetProperty<Element>(elem, "Host");
        }

        public static Element GetAnayticalAssociatedElement(this Element elem)
        {
            var m = Autodesk.Revit.DB.Structure.AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(elem.Document);
            // Throws instead of returning null when the document has no association manager.
            if (m == null)
                throw new Wellalor.Tables.Exceptions.InvalidArgumentException("No AnalyticalToPhysicalAssociationManager found");

            var id = m.GetAssociatedElementId(elem.Id);

            if (id != null)
                return elem.Document.GetElement(id);
            else
                return null;
        }
    }
}
