/*
 * Extension methods that query a Revit document's elements through FilteredElementCollector and
 * read, write or remove string data kept in extensible storage. The collector-based GetElements
 * overloads are the base: the name lookups and GetAllViews build on them, and the category
 * overload sends text-note and dimension type requests to class filtering instead. Storage calls
 * turn a SchemaData into its Schema through GetSimpleScheme, and the typed writes serialize the
 * value to XML text before handing it to DataStorageHelper.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;
using Microsoft.VisualBasic.CompilerServices;

namespace Wellalor.RevitUtilities.Extensions
{
    /// <summary>
    /// Provides the extension methods of Autodesk.Revit.DB.Document.
    /// </summary>
    public static class RevitDocumentExtensions
    {
        /// <summary>
        /// The Cast succeeds because OfClass(typeof(T)) only returns elements of class T.
        /// </summary>
        public static List<T> GetElements<T>(this Document doc) where T : Element
        {
            using (var collector = new FilteredElementCollector(doc))
            {
                return collector.OfClass(typeof(T)).ToElements().Cast<T>().ToList();
            }
        }

        public static List<Element> GetElements(this Document doc, Type type)
        {
            using (var collector = new FilteredElementCollector(doc))
            {
                return collector.OfClass(type).ToList();
            }
        }

        public static List<Element> GetElements(this Document doc, Workset workset)
        {
            using (var collector = new FilteredElementCollector(doc))
            {
                return collector.WherePasses(new ElementWorksetFilter(workset.Id)).ToList();
            }
        }

        /// <summary>
        /// When isInstance is true the result holds placed instances of the category; when false it
        /// holds the category's element types.
        /// </summary>
        public static List<Element> GetElements(this Document doc, BuiltInCategory category, bool isInstance)
        {
            // For these two categories the type request is answered by class (TextNoteType,
            // DimensionType) rather than by the category filter below.
            if (category == BuiltInCategory.OST_TextNotes && !isInstance)
                return doc.GetElements(typeof(TextNoteType));
            else if (category == BuiltInCategory.OST_Dimensions && !isInstance)
                return doc.GetElements(typeof(DimensionType));

            using (var collector = new FilteredElementCollector(doc))
            {
                // ElementIsElementTypeFilter with inverted set to isInstance keeps non-type
                // elements when true and element types when false.
                return collector.OfCategory(category).WherePasses(new ElementIsElementTypeFilter(isInstance)).ToList();
            }
        }

        public static T GetElementFromName<T>(this Document doc, string name) where T : Element
        {
            // Matches Name ignoring case; returns null when nothing matches and the first element
            // in collector order when several do.
            return doc.GetElements<T>().ToList().FirstOrDefault(it => it.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase));
        }

        public static ElementType GetElementTypeFromName(this Document doc, BuiltInCategory category, string name)
        {
            return GetElementTypeFromName(doc.GetElements(category, false).Cast<ElementType>().ToList(), name);
        }

        public static ElementType GetElementTypeFromName<T>(this Document doc, string name) where T : ElementType
        {
            return GetElementTypeFromName(doc.GetElements<T>().Cast<ElementType>().ToList(), name);
        }

        /// <summary>
        /// Null or empty name returns null rather than throwing, before the separator check runs.
        /// </summary>
        private static ElementType GetElementTypeFromName(List<ElementType> alltypes, string name)
        {
            if (String.IsNullOrEmpty(name))
                return null;

            // The name must read "Family:Type"; for example "Desk : 1200" splits at the first
            // colon into family "Desk" and type "1200" after trimming, while a missing colon or a
            // leading one throws.
            var index = name.IndexOf(":");
            if (index <= 0)
                throw new ArgumentException("name should contain a seperator", "name");

            var familyname = name.Substring(0, index).Trim();
            var typename = name.Substring(index + 1).Trim();
            // The family is compared through the ALL_MODEL_FAMILY_NAME parameter and the type
            // through Name, both case-sensitively, unlike GetElementFromName.
            return alltypes.FirstOrDefault(it => ((Element)it).get_Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString() == familyname && it.Name == typename);
        }

        public static List<View> GetAllViews(this Document revitdoc, bool istemplate)
        {
            // Views are fetched as OST_Views instances; istemplate selects either view templates
            // or ordinary views.
            return revitdoc.GetElements(BuiltInCategory.OST_Views, true).Cast<View>().Where(it => it.IsTemplate == istemplate).ToList();
        }

        public static string GetData(this Document revitdoc, Guid guid)
        {
            return DataStorageHelper.ReadDataFromStorage(revitdoc, guid);
        }

        public static T GetData<T>(this Document revitdoc, Guid guid)
        {
            return DataStorageHelper.ReadDataFromStorage<T>(revitdoc, guid);
        }

        public static void SetData(this Document revitdoc, SchemaData sd, string data)
        {
            // A null SchemaData passes a null schema on to DataStorageHelper.
            DataStorageHelper.WriteDataToStorage(revitdoc, sd == null ? null : sd.GetSimpleScheme(), data);
        }

        public static void SetData<T>(this Document revitdoc, SchemaData sd, T data)
        {
            DataStorageHelper.WriteDataToStorage(revitdoc, sd == null ? null : sd.GetSimpleScheme(), XMLSerializationHelper.SerializeToString(data));
        }

        /// <summary>
        /// Returns false when no schema with this Guid is registered in the session; otherwise the
        /// result comes from DataStorageHelper.RemoveDataFromStorage with includeDS passed through.
        /// </summary>
        public static bool RemoveData(this Document revitdoc, Guid guid, bool includeDS)
        {
            var schema = Schema.Lookup(guid);
            return schema == null ? false : DataStorageHelper.RemoveDataFromStorage(revitdoc, schema, includeDS);
        }
    }
}
