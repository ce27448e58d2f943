/*
 * Turns objects of any type into XML and back, as strings or as files, and wraps every failure in
 * an ApplicationException whose message comes from a resource string. All four public methods get
 * their XmlSerializer from GetSerializer, which builds one per pair of target type and current
 * ExtraType list and keeps it in a shared cache. File methods open their streams with sharing
 * modes that let a reader and a writer hold the same file at once.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml.Serialization;

namespace Wellalor.ApplicationToolkit.Utils
{
    public class XMLSerializationHelper
    {
        /// <summary>
        /// Extra types given to every serializer built after this is set; because they form part of
        /// the cache key, changing the array makes new serializers rather than reusing old ones.
        /// </summary>
        public static Type[] ExtraType = null;

        /// <summary>
        /// Keyed by the assembly-qualified type name followed by each extra type's name; shared by
        /// all threads and guarded by locking on itself.
        /// </summary>
        private static readonly Dictionary<string, XmlSerializer> SerializerCache = new Dictionary<string, XmlSerializer>();

        private static XmlSerializer GetSerializer(Type type)
        {
            // Read once into a local so the key and the constructor see the same array even if the
            // field is reassigned meanwhile.
            Type[] extra = ExtraType;
            StringBuilder keyBuilder = new StringBuilder(type.AssemblyQualifiedName);
            if (extra != null)
            {
                // A null entry still adds a separator with an empty name, so [A, null] gives
                // "T|A|" and stays distinct from [A], which gives "T|A".
                foreach (Type t in extra) keyBuilder.Append('|').Append(t == null ? string.Empty : t.AssemblyQualifiedName);
            }
            string key = keyBuilder.ToString();
            lock (SerializerCache)
            {
                XmlSerializer serializer;
                if (!SerializerCache.TryGetValue(key, out serializer))
                {
                    serializer = new XmlSerializer(type, extra);
                    SerializerCache[key] = serializer;
                }
                return serializer;
            }
        }

        public class Utf8StringWriter : StringWriter
        {
            public override Encoding Encoding
            {
                get
                {
                    return Encoding.UTF8;
                }
            }
        }

        public static void SerializeToFile<T>(T obj, string filename)
        {
            FileStream stream = null;
            StreamWriter writer = null;
            try
            {
                // FileMode.Truncate fails on a missing file, so an empty file is created first.
                if (!File.Exists(filename)) File.Create(filename).Close();
                XmlSerializer serializer = GetSerializer(typeof(T));
                // Other handles may read the file during the write.
                stream = File.Open(filename, FileMode.Truncate, FileAccess.Write, FileShare.Read);
                writer = new StreamWriter(stream, Encoding.UTF8);
                serializer.Serialize(writer, obj);
            }
            catch (Exception ex)
            {
                // Failures from any step, including file creation, are rethrown with the type name
                // and path, and the original kept as the inner exception.
                throw new ApplicationException(string.Format(My.Resources.Resources.XMLSerializationHelper_R001, typeof(T).Name, filename), ex);
            }
            finally
            {
                if (writer != null)
                {
                    // The writer is closed before its stream so buffered text is flushed into the
                    // stream first.
                    writer.Close(); writer.Dispose();
                }
                if (stream != null)
                {
                    stream.Close(); stream.Dispose();
                }
            }
        }

        public static string SerializeToString<T>(T obj)
        {
            try
            {
                // StringWriter reports UTF-16, which the serializer would write into the XML
                // declaration; this subclass makes it declare UTF-8 instead.
                using (Utf8StringWriter sw = new Utf8StringWriter())
                {
                    XmlSerializer serializer = GetSerializer(typeof(T));
                    serializer.Serialize(sw, obj);
                    return sw.ToString();
                }
            }
            catch (Exception ex)
            {
                throw new ApplicationException(string.Format(My.Resources.Resources.XMLSerializationHelper_R002, typeof(T).Name), ex);
            }
        }

        public static T DeserializeFromFile<T>(string filename)
        {
            FileStream stream = null;
            StreamReader reader = null;
            try
            {
                XmlSerializer serializer = GetSerializer(typeof(T));
                // Sharing ReadWrite lets the read succeed while another handle, such as one opened
                // by SerializeToFile, has write access.
                stream = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                reader = new StreamReader(stream);
                T result = (T)serializer.Deserialize(reader);
                return result;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(string.Format(My.Resources.Resources.XMLSerializationHelper_R003, typeof(T).Name, filename), ex);
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close(); reader.Dispose();
                }
                if (stream != null)
                {
                    stream.Close(); stream.Dispose();
                }
            }
        }

        public static T DeserializeFromString<T>(string source)
        {
            StringReader reader = null;
            try
            {
                // A null source makes StringReader throw, and that is wrapped like any other
                // failure.
                reader = new StringReader(source);
                T result = (T)GetSerializer(typeof(T)).Deserialize(reader);
                return result;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(string.Format(My.Resources.Resources.XMLSerializationHelper_R004, typeof(T).Name), ex);
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close(); reader.Dispose();
                }
            }
        }
    }
}
