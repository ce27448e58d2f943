// Stand-in for the Revit host application (Autodesk.Revit.ApplicationServices), its exceptions (Autodesk.Revit.Exceptions) and command attributes (Autodesk.Revit.Attributes).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.ApplicationServices
{
    public class Application
    {
        internal readonly List<Document> docs = new List<Document>();
        public Application() { }
        public LanguageType Language { get; set; } = LanguageType.English_USA;
        public string VersionNumber => "2021";
        public string VersionName => "Revit stand-in " + VersionNumber;
        public string VersionBuild => "0";
        public string SubVersionNumber => VersionNumber + ".0";
        public string Username { get; set; } = Environment.UserName;
        public string SharedParametersFilename { get; set; } = "";
        public Creation.Application Create { get; } = new Creation.Application();
        public DocumentSet Documents { get { var s = new DocumentSet(); foreach (var d in docs) s.Insert(d); return s; } }
        /// <summary>Opens a model file (the stand-in's XML of elements) as a document.</summary>
        public Document OpenDocumentFile(string path)
        {
            var open = docs.FirstOrDefault(d => string.Equals(d.PathName, System.IO.Path.GetFullPath(path), StringComparison.OrdinalIgnoreCase));
            if (open != null) return open;
            var doc = Document.Open(this, path); docs.Add(doc); return doc;
        }
        /// <summary>
        /// The unit system is ignored here, unlike Revit, which creates the document from the
        /// default template for that unit system; the new document starts with no elements and no
        /// path.
        /// </summary>
        public Document NewProjectDocument(UnitSystem u) { var d = new Document(this); docs.Add(d); return d; }
        /// <summary>
        /// Nothing in this stub raises this event, unlike Revit, which raises it after a document
        /// has opened.
        /// </summary>
        public event EventHandler<EventArgs> DocumentOpened;
    }

    public class ControlledApplication
    {
        internal ControlledApplication(Application a) { app = a; }
        internal readonly Application app;
        public LanguageType Language => app.Language;
        public string VersionNumber => app.VersionNumber;
        public string VersionName => app.VersionName;
        public string VersionBuild => app.VersionBuild;
    }
}

namespace Autodesk.Revit.Creation
{
    public class Application
    {
        public DB.CategorySet NewCategorySet() => new DB.CategorySet();
        public DB.InstanceBinding NewInstanceBinding(DB.CategorySet c) => new DB.InstanceBinding(c);
        public DB.TypeBinding NewTypeBinding(DB.CategorySet c) => new DB.TypeBinding(c);
        public DB.XYZ NewXYZ(double x, double y, double z) => new DB.XYZ(x, y, z);
    }
}

namespace Autodesk.Revit.DB
{
    public class DocumentSet : IEnumerable
    {
        readonly List<Document> items = new List<Document>();
        public bool Insert(Document d) { if (items.Contains(d)) return false; items.Add(d); return true; }
        public bool Contains(Document d) => items.Contains(d);
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
        public DocumentSetIterator ForwardIterator() => new DocumentSetIterator(items);
    }
    public class DocumentSetIterator : IEnumerator
    {
        readonly IEnumerator e;
        internal DocumentSetIterator(IEnumerable i) { e = i.GetEnumerator(); }
        public object Current => e.Current;
        public bool MoveNext() => e.MoveNext();
        public void Reset() => e.Reset();
    }
}

namespace Autodesk.Revit.Exceptions
{
    public class ApplicationException : System.ApplicationException { public ApplicationException(string m) : base(m) { } }
    public class InvalidOperationException : ApplicationException { public InvalidOperationException(string m) : base(m) { } }
    public class ModificationOutsideTransactionException : InvalidOperationException { public ModificationOutsideTransactionException(string m) : base(m) { } }
    public class ArgumentException : ApplicationException
    {
        public ArgumentException(string m) : base(m) { }
        public ArgumentException(string param, string m) : base(m) { ParamName = param; }
        public string ParamName { get; }
    }
    public class ArgumentNullException : ArgumentException { public ArgumentNullException(string param) : base(param, param + " is null.") { } }
    public class ArgumentOutOfRangeException : ArgumentException { public ArgumentOutOfRangeException(string param, string m) : base(param, m) { } }
    public class ArgumentsInconsistentException : ArgumentException { public ArgumentsInconsistentException(string m) : base(m) { } }
    public class InvalidObjectException : InvalidOperationException { public InvalidObjectException(string m) : base(m) { } }
    public class OperationCanceledException : ApplicationException { public OperationCanceledException(string m) : base(m) { } }
}

namespace Autodesk.Revit.Attributes
{
    [AttributeUsage(AttributeTargets.Class)] public class TransactionAttribute : Attribute { public TransactionAttribute(TransactionMode m) { Mode = m; } public TransactionMode Mode { get; } }
    [AttributeUsage(AttributeTargets.Class)] public class RegenerationAttribute : Attribute { public RegenerationAttribute(RegenerationOption o) { Option = o; } public RegenerationOption Option { get; } }
    [AttributeUsage(AttributeTargets.Class)] public class JournalingAttribute : Attribute { public JournalingAttribute(JournalingMode m) { Mode = m; } public JournalingMode Mode { get; } }
}
