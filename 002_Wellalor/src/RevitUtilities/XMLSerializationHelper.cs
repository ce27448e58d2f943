/*
 * Wraps XmlSerializer for a type T to write an object to a file or string and read it back. Each
 * method builds the serializer inside its try block. Any failure, including an unserializable
 * type, a missing file or malformed XML, therefore surfaces as an ApplicationException that keeps
 * the original as its inner exception. Readers and writers are closed in finally blocks whether or
 * not the work succeeds.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace Wellalor.RevitUtilities
{
    class XMLSerializationHelper
    {
        /// <summary>
        /// Serialize an object to the file using XML stream.
        /// </summary>
        /// <exception cref="System.ApplicationException" />
        public static void SerializeToFile<T>(T obj, string filename)
        {
            FileStream fs = null;
            StreamWriter sw = null;
            try
            {
                // FileMode.Truncate below throws on a missing file, so one is created first. The
                // stream from File.Create is closed at once so it does not hold the file open.
                if (!File.Exists(filename))
                {
                    File.Create(filename).Close();
                }
                var serializer = new XmlSerializer(typeof(T));
                // Truncate empties any earlier content before writing. FileShare.Read lets others
                // read the file, but not write it, while it is open.
                fs = File.Open(filename, FileMode.Truncate, FileAccess.Write, FileShare.Read);
                sw = new StreamWriter(fs);
                serializer.Serialize(sw, obj);
            }
            catch (System.Exception ex)
            {
                System.Exception excep = ex;
                throw new System.ApplicationException("Failed to serialize an instance of " + typeof(T).Name + " from " + filename, excep);
            }
            finally
            {
                // The writer is closed first so its buffered text reaches the file stream. Closing
                // it also closes fs, so the later Close and Dispose on fs have no further effect.
                if (sw != null)
                {
                    sw.Close();
                    sw.Dispose();
                }
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                }
            }
        }

        /// <summary>
        /// Serialize an object to the string in XML format.
        /// </summary>
        /// <exception cref="System.ApplicationException" />
        public static string SerializeToString<T>(T obj)
        {
            StringWriter textWriter = null;
            string result;
            try
            {
                // StringWriter reports UTF-16, so the XML declaration in the returned text names
                // utf-16 as its encoding.
                textWriter = new StringWriter();
                var serializer = new XmlSerializer(typeof(T));
                serializer.Serialize(textWriter, obj);
                // The text is read before the finally block closes the writer.
                result = textWriter.ToString();
            }
            catch (System.Exception ex)
            {
                System.Exception excep = ex;
                throw new System.ApplicationException("Failed to serialize an instance of " + typeof(T).Name + " to a string", excep);
            }
            finally
            {
                if (textWriter != null)
                {
                    textWriter.Close();
                    textWriter.Dispose();
                }
            }
            return result;
        }

        /// <summary>
        /// Read Serialized Object from the file using XML stream.
        /// </summary>
        /// <exception cref="System.ApplicationException" />
        public static T DeserializeFromFile<T>(string filename)
        {
            FileStream fs = null;
            StreamReader sr = null;
            T result;
            try
            {
                var serializer = new XmlSerializer(typeof(T));
                // Open throws if the file is missing. FileShare.ReadWrite still lets other
                // processes read and write the file while it is being read.
                fs = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                sr = new StreamReader(fs);

                // XML whose root does not fit T makes Deserialize throw, and that exception is
                // wrapped below.
                result = (T)serializer.Deserialize(sr);
            }
            catch (System.Exception ex)
            {
                System.Exception excep = ex;
                throw new System.ApplicationException("Failed to deserialize an instance of " + typeof(T).Name + " from " + filename, excep);
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                    sr.Dispose();
                }
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                }
            }
            return result;
        }

        /// <summary>
        /// Read Serialized Object from string in XML foramt.
        /// </summary>
        /// <exception cref="System.ApplicationException" />
        public static T DeserializeFromString<T>(string source)
        {
            StringReader sr = null;
            T result;
            try
            {
                // A null source makes StringReader throw, which is wrapped in ApplicationException
                // like any other failure.
                sr = new StringReader(source);
                var serializer = new XmlSerializer(typeof(T));
                result = (T)serializer.Deserialize(sr);
            }
            catch (System.Exception ex)
            {
                System.Exception excep = ex;
                throw new System.ApplicationException("Failed to deserialize an instance of " + typeof(T).Name + " from a string", excep);
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                    sr.Dispose();
                }
            }
            return result;
        }
    }
}
