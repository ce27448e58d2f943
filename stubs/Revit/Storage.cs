// Stand-in for the Revit API's extensible storage (Autodesk.Revit.DB.ExtensibleStorage): schemas of simple fields, entities kept on elements and in the model file, DataStorage elements.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class Schema
    {
        static readonly Dictionary<Guid, Schema> registry = new Dictionary<Guid, Schema>();
        internal readonly List<Field> fields = new List<Field>();
        internal Schema(Guid g) { GUID = g; }
        public Guid GUID { get; }
        public string SchemaName { get; internal set; }
        public string VendorId { get; internal set; }
        public Guid ApplicationGUID { get; internal set; }
        public string Documentation { get; internal set; } = "";
        public AccessLevel ReadAccessLevel { get; internal set; } = AccessLevel.Public;
        public AccessLevel WriteAccessLevel { get; internal set; } = AccessLevel.Public;
        /// <summary>
        /// Always true here, even after EraseSchemaAndAllEntities, whereas Revit reports an erased
        /// schema as no longer valid.
        /// </summary>
        public bool IsValidObject => true;
        /// <summary>
        /// Both access checks always grant here, while Revit compares the schema's access levels
        /// with the calling add-in's vendor and application.
        /// </summary>
        public bool ReadAccessGranted() => true;
        public bool WriteAccessGranted() => true;
        public IList<Field> ListFields() => fields.ToList();
        public Field GetField(string name) => fields.FirstOrDefault(f => f.FieldName == name);
        public static Schema Lookup(Guid g) => registry.TryGetValue(g, out var s) ? s : null;
        public static IList<Schema> ListSchemas() => registry.Values.ToList();
        /// <summary>
        /// Only drops the schema from the session's registry; entities already on elements keep
        /// their values here, unlike Revit, which erases them too.
        /// </summary>
        public static void EraseSchemaAndAllEntities(Schema s, bool overrideWriteAccess) => registry.Remove(s.GUID);
        internal static Schema Register(Schema s) { registry[s.GUID] = s; return s; }

        internal XElement ToXml() => new XElement("schema", new XAttribute("guid", GUID), new XAttribute("name", SchemaName ?? ""), new XAttribute("vendor", VendorId ?? ""),
            new XAttribute("application", ApplicationGUID), new XAttribute("read", ReadAccessLevel), new XAttribute("write", WriteAccessLevel), new XAttribute("doc", Documentation),
            fields.Select(f => new XElement("field", new XAttribute("name", f.FieldName), new XAttribute("type", f.ValueType.FullName))));
        /// <summary>Schemas stored in an opened model become known to the session, as their entities need them.</summary>
        internal static Schema FromXml(XElement x)
        {
            var g = (Guid)x.Attribute("guid");
            if (registry.TryGetValue(g, out var s)) return s;
            s = new Schema(g)
            {
                SchemaName = (string)x.Attribute("name"), VendorId = (string)x.Attribute("vendor"), ApplicationGUID = (Guid?)x.Attribute("application") ?? Guid.Empty,
                ReadAccessLevel = Xml.Enum(x, "read", AccessLevel.Public), WriteAccessLevel = Xml.Enum(x, "write", AccessLevel.Public), Documentation = (string)x.Attribute("doc") ?? "",
            };
            foreach (var f in x.Elements("field")) s.fields.Add(new Field(s, (string)f.Attribute("name"), Type.GetType((string)f.Attribute("type"))));
            return Register(s);
        }
    }

    public class SchemaBuilder
    {
        readonly Schema s;
        public SchemaBuilder(Guid g)
        {
            if (Schema.Lookup(g) != null) throw new Autodesk.Revit.Exceptions.ArgumentException("A schema with this GUID already exists.");
            s = new Schema(g);
        }
        public SchemaBuilder SetSchemaName(string n)
        {
            if (string.IsNullOrEmpty(n) || !char.IsLetter(n[0]) || !n.All(c => char.IsLetterOrDigit(c) || c == '_')) throw new Autodesk.Revit.Exceptions.ArgumentException("The schema name is not valid.");
            s.SchemaName = n; return this;
        }
        public SchemaBuilder SetVendorId(string v) { s.VendorId = v; return this; }
        public SchemaBuilder SetApplicationGUID(Guid g) { s.ApplicationGUID = g; return this; }
        public SchemaBuilder SetReadAccessLevel(AccessLevel a) { s.ReadAccessLevel = a; return this; }
        public SchemaBuilder SetWriteAccessLevel(AccessLevel a) { s.WriteAccessLevel = a; return this; }
        public SchemaBuilder SetDocumentation(string d) { s.Documentation = d; return this; }
        public FieldBuilder AddSimpleField(string name, Type t)
        {
            if (s.fields.Any(f => f.FieldName == name)) throw new Autodesk.Revit.Exceptions.ArgumentException("The field exists.");
            var f = new Field(s, name, t); s.fields.Add(f); return new FieldBuilder(f);
        }
        public Schema Finish()
        {
            if (s.SchemaName == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The schema has no name.");
            if ((s.ReadAccessLevel == AccessLevel.Vendor || s.WriteAccessLevel == AccessLevel.Vendor) && string.IsNullOrEmpty(s.VendorId))
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("Vendor access needs a vendor id.");
            return Schema.Register(s);
        }
    }
    public class FieldBuilder
    {
        readonly Field f;
        internal FieldBuilder(Field f) { this.f = f; }
        public FieldBuilder SetDocumentation(string d) { f.Documentation = d; return this; }
    }

    public class Field
    {
        internal Field(Schema s, string n, Type t) { Schema = s; FieldName = n; ValueType = t; }
        public Schema Schema { get; }
        public string FieldName { get; }
        public Type ValueType { get; }
        public string Documentation { get; internal set; } = "";
    }

    public class Entity
    {
        internal readonly Dictionary<string, object> values = new Dictionary<string, object>();
        public Entity() { }
        public Entity(Schema s) { Schema = s; }
        public Entity(Guid g) : this(Schema.Lookup(g)) { }
        public Entity(Entity e) { Schema = e.Schema; foreach (var v in e.values) values[v.Key] = v.Value; }
        public Schema Schema { get; }
        public Guid SchemaGUID => Schema?.GUID ?? Guid.Empty;
        public bool IsValid() => Schema != null;
        Field F(string n) => (Schema ?? throw new Autodesk.Revit.Exceptions.InvalidOperationException("The entity is not valid.")).GetField(n)
            ?? throw new Autodesk.Revit.Exceptions.ArgumentException("The schema has no field " + n + ".");
        public T Get<T>(string n) => Get<T>(F(n));
        public T Get<T>(Field f)
        {
            if (f.ValueType != typeof(T)) throw new Autodesk.Revit.Exceptions.ArgumentException("The field holds " + f.ValueType.Name + ".");
            return values.TryGetValue(f.FieldName, out var v) ? (T)v : typeof(T) == typeof(string) ? (T)(object)"" : default(T);
        }
        public void Set<T>(string n, T v) => Set(F(n), v);
        public void Set<T>(Field f, T v)
        {
            if (f.ValueType != typeof(T)) throw new Autodesk.Revit.Exceptions.ArgumentException("The field holds " + f.ValueType.Name + ".");
            values[f.FieldName] = v;
        }
        public void Clear(string n) => values.Remove(n);

        internal XElement ToXml() => new XElement("entity", new XAttribute("schema", SchemaGUID),
            values.Select(v => new XElement("f", new XAttribute("name", v.Key), Convert.ToString(v.Value, CultureInfo.InvariantCulture))));
        internal static Entity FromXml(XElement x)
        {
            var s = Schema.Lookup((Guid)x.Attribute("schema"));
            if (s == null) return null;
            var e = new Entity(s);
            foreach (var f in x.Elements("f"))
            {
                var fd = s.GetField((string)f.Attribute("name"));
                if (fd != null) e.values[fd.FieldName] = fd.ValueType == typeof(Guid) ? (object)new Guid(f.Value)
                    : fd.ValueType == typeof(ElementId) ? new ElementId(int.Parse(f.Value)) : Convert.ChangeType(f.Value, fd.ValueType, CultureInfo.InvariantCulture);
            }
            return e;
        }
    }

    /// <summary>An element that only carries entities.</summary>
    public class DataStorage : Element
    {
        public static DataStorage Create(Document d) => d.Add(new DataStorage(), BuiltInCategory.INVALID);
    }
}
