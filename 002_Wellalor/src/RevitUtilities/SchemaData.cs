/*
 * Describes an extensible-storage schema with one string field and builds or reuses the matching
 * Revit Schema. By default read and write access are Vendor level under a fixed vendor id; passing
 * an application Guid to the constructor raises write access to Application level. GetSimpleScheme
 * first looks the Guid up among registered schemas, so property changes made after a schema is
 * registered have no effect on it.
 */
using System;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// Provides the schema for the data to store.
    /// </summary>
    /// <remarks>
    /// Create a new instance of SchemaData.
    /// </remarks>
    /// <param name="name">name of the SchemaData</param>
    /// <param name="guid">Guid of the Schema</param>
    /// <param name="appGuid">Application Guid</param>
    public class SchemaData
    {
        private string _Name;
        private Guid _Guid;
        private String _Documentation = null;
        private AccessLevel _ReadAccessLevel = AccessLevel.Vendor;
        private AccessLevel _WriteAccessLevel = AccessLevel.Vendor;
        /// <summary>
        /// An empty or null value makes GetSimpleScheme skip SetVendorId.
        /// </summary>
        private String _VendorId = "PXTS";
        private String _ApplicationGuid = null;

        /// <summary>
        /// Name of the SchemaData
        /// </summary>
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        /// <summary>
        /// Guid of the SchemaData
        /// </summary>
        public Guid Guid
        {
            get { return _Guid; }
            set { _Guid = value; }
        }

        public string Documentation
        {
            get { return _Documentation; }
            set { _Documentation = value; }
        }

        public AccessLevel ReadAccessLevel
        {
            get { return _ReadAccessLevel; }
            set { _ReadAccessLevel = value; }
        }

        public AccessLevel WriteAccessLevel
        {
            get { return _WriteAccessLevel; }
            set { _WriteAccessLevel = value; }
        }

        public String VendorId
        {
            get { return _VendorId; }
            set { _VendorId = value; }
        }

        public String ApplicationGuid
        {
            get { return _ApplicationGuid; }
            set { _ApplicationGuid = value; }
        }

        public SchemaData(String name, Guid guid, String appGuid = null)
        {
            Name = name;
            Guid = guid;
            ApplicationGuid = appGuid;
            // Only a non-empty appGuid switches write access to Application; read access keeps its
            // Vendor default.
            if (!String.IsNullOrEmpty(appGuid))
                WriteAccessLevel = AccessLevel.Application;
        }

        /// <summary>
        /// Create a Schema instance.
        /// </summary>
        public Schema GetSimpleScheme()
        {
            // A schema already registered under this Guid is returned unchanged, even if Name,
            // access levels or documentation now differ.
            var schema = Schema.Lookup(Guid);
            if (schema != null)
                return schema;

            var sb = new SchemaBuilder(Guid);
            sb.SetSchemaName(Name);

            if (!String.IsNullOrEmpty(ApplicationGuid))
            {
                // ApplicationGuid must parse as a Guid here, since the Guid constructor throws on
                // malformed text.
                sb.SetApplicationGUID(new Guid(ApplicationGuid));
            }

            if (!String.IsNullOrEmpty(VendorId))
            {
                sb.SetVendorId(VendorId);
            }

            sb.SetReadAccessLevel(ReadAccessLevel);
            sb.SetWriteAccessLevel(WriteAccessLevel);

            if (!String.IsNullOrEmpty(Documentation))
            {
                sb.SetDocumentation(Documentation);
            }

            // Every schema built here has exactly this one String field, named by
            // DataStorageHelper.DataParameterName.
            sb.AddSimpleField(DataStorageHelper.DataParameterName, typeof(String));

            // Finish registers the schema, so the next call with the same Guid takes the Lookup
            // path above instead of building again.
            return sb.Finish();
        }
    }

}
