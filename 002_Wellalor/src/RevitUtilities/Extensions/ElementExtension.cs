using System;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Microsoft.VisualBasic.CompilerServices;

namespace Wellalor.RevitUtilities.Extensions
{
    /// <summary>
    /// Provices access to the write the data stored into the Element using ExtensibleStorage.
    /// </summary>
    public static class ElementExtension
    {
        /// <summary>
        /// Gets a Boolean flag that indicates whether this element is writable.
        /// </summary>
        /// <param name="element">element</param>
        /// <returns>True if this element is writable; False otherwise.</returns>
        public static bool IsWritable(Element element)
        {
            // A non-workshared document is always writable. In a workshared one the element counts
            // as writable unless another user owns it, so unowned elements pass.
            return !element.Document.IsWorkshared || WorksharingUtils.GetCheckoutStatus(element.Document, element.Id) != CheckoutStatus.OwnedByOtherUser;
        }

        /// <summary>
        /// Gets the data stored into the Element.
        /// </summary>
        /// <param name="guid">guid</param>
        public static string GetData(this Element element, Guid guid)
        {
            return DataStorageHelper.ReadDataFromElement(element, guid);
        }

        /// <summary>
        /// Gets the data stored into the Element.
        /// </summary>
        /// <param name="guid">guid</param>
        public static T GetData<T>(this Element element, Guid guid)
        {
            return DataStorageHelper.ReadDataFromElement<T>(element, guid);
        }

        /// <summary>
        /// Store the data to the Element with the specifed SchemaData.
        /// </summary>
        /// <param name="sd">SchemaData of the data.</param>
        /// <param name="data">data</param>
        public static void SetData(this Element element, SchemaData sd, string data)
        {
            // A null SchemaData forwards a null schema instead of failing here.
            DataStorageHelper.WriteDataToElement(element, sd == null ? null : sd.GetSimpleScheme(), data);
        }

        /// <summary>
        /// Store the data to the Element with the specifed SchemaData.
        /// </summary>
        /// <param name="sd">SchemaData of the data.</param>
        /// <param name="data">data</param>
        public static void SetData<T>(this Element element, SchemaData sd, T data)
        {
            // The value goes through XMLSerializationHelper and is stored as a string in the
            // schema's single string field.
            DataStorageHelper.WriteDataToElement(element, sd == null ? null : sd.GetSimpleScheme(), XMLSerializationHelper.SerializeToString(data));
        }

        /// <summary>
        /// Remove the data stored into the Element with the specifed Schema's Guid.
        /// </summary>
        /// <param name="guid">guid</param>
        public static bool RemoveData(this Element element, Guid guid)
        {
            // Lookup only finds schemas registered in this session; when none matches, nothing is
            // deleted and false is returned.
            var schema = Schema.Lookup(guid);
            // Deleting the entity modifies the element, so it needs an open transaction.
            return schema == null ? false : element.DeleteEntity(schema);
        }
    }
}
