using System;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// Reads and writes string data through extensible storage: on an element, or for the whole
    /// document on a DataStorage element.
    /// </summary>
    public static class DataStorageHelper
    {
        /// <summary>
        /// Name of the one string field of every schema made by SchemaData.
        /// </summary>
        public const string DataParameterName = "Data";

        /// <summary>
        /// Returns null when the schema is unknown or the element holds no data of it.
        /// </summary>
        public static string ReadDataFromElement(Element element, Guid guid)
        {
            var schema = Schema.Lookup(guid);
            if (schema == null)
                return null;
            var entity = element.GetEntity(schema);
            return entity.IsValid() ? entity.Get<string>(DataParameterName) : null;
        }

        public static T ReadDataFromElement<T>(Element element, Guid guid)
        {
            var data = ReadDataFromElement(element, guid);
            return string.IsNullOrEmpty(data) ? default(T) : XMLSerializationHelper.DeserializeFromString<T>(data);
        }

        /// <summary>
        /// Replaces the element's data of this schema; needs an open transaction.
        /// </summary>
        public static void WriteDataToElement(Element element, Schema schema, string data)
        {
            if (schema == null)
                throw new ArgumentNullException(nameof(schema));
            var entity = new Entity(schema);
            entity.Set(DataParameterName, data);
            element.SetEntity(entity);
        }

        public static string ReadDataFromStorage(Document document, Guid guid)
        {
            var schema = Schema.Lookup(guid);
            var storage = schema == null ? null : FindStorage(document, schema);
            return storage == null ? null : ReadDataFromElement(storage, guid);
        }

        public static T ReadDataFromStorage<T>(Document document, Guid guid)
        {
            var data = ReadDataFromStorage(document, guid);
            return string.IsNullOrEmpty(data) ? default(T) : XMLSerializationHelper.DeserializeFromString<T>(data);
        }

        /// <summary>
        /// Writes into the DataStorage that already holds this schema, or into a new one.
        /// </summary>
        public static void WriteDataToStorage(Document document, Schema schema, string data)
        {
            if (schema == null)
                throw new ArgumentNullException(nameof(schema));
            var storage = FindStorage(document, schema) ?? DataStorage.Create(document);
            WriteDataToElement(storage, schema, data);
        }

        /// <summary>
        /// Removes the schema's data from every DataStorage holding it; with includeDS the
        /// DataStorage elements are deleted too. Returns false when none held it.
        /// </summary>
        public static bool RemoveDataFromStorage(Document document, Schema schema, bool includeDS)
        {
            var storages = StoragesOf(document, schema);
            foreach (var storage in storages)
            {
                if (includeDS)
                    document.Delete(storage.Id);
                else
                    storage.DeleteEntity(schema);
            }
            return storages.Count > 0;
        }

        private static DataStorage FindStorage(Document document, Schema schema)
        {
            return StoragesOf(document, schema).FirstOrDefault();
        }

        private static System.Collections.Generic.List<DataStorage> StoragesOf(Document document, Schema schema)
        {
            using (var collector = new FilteredElementCollector(document))
            {
                return collector.OfClass(typeof(DataStorage)).Cast<DataStorage>()
                    .Where(it => it.GetEntitySchemaGuids().Contains(schema.GUID)).ToList();
            }
        }
    }
}
