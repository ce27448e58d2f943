' Converts objects of a type T to and from XML with XmlSerializer, with a file variant and a
' string variant for each direction. Every method builds a new serializer for T. Any failure is
' rethrown as an ApplicationException that names the type and, for files, the path, and keeps the
' original exception as the inner exception. The nested writer reports UTF-8, so string output
' declares that encoding in its XML header.
Imports System.IO
Imports System.Xml.Serialization

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class XMLSerializationHelper

        ''' <summary>
        ''' Serializes an object of type T in to a file as XML
        ''' </summary>
        Public Shared Sub SerializeToFile(Of T)(obj As T, filename As String)
            Dim fileStream As FileStream = Nothing
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' Creates an empty file when none exists, because the Truncate open below fails on
                ' a missing file.
                If Not IO.File.Exists(filename) Then
                    IO.File.Create(filename).Close()
                End If
                Dim serializer = New XmlSerializer(GetType(T))
                ' Truncate empties an existing file so that shorter XML leaves no stale tail, and
                ' FileShare.Read still lets other handles read the file during the write.
                fileStream = IO.File.Open(filename, FileMode.Truncate, FileAccess.Write, FileShare.Read)
                streamWriter = New StreamWriter(fileStream, System.Text.Encoding.UTF8)
                serializer.Serialize(streamWriter, obj)
            Catch ex As Exception
                Throw New ApplicationException(String.Format("Error serializing a {0} object in to a file {1}", GetType(T).Name, filename), ex)
            Finally
                ' Closing the writer first flushes its buffered XML into the file before the
                ' stream itself is released.
                If streamWriter IsNot Nothing Then
                    streamWriter.Close()
                    streamWriter.Dispose()
                End If
                If fileStream IsNot Nothing Then
                    fileStream.Close()
                    fileStream.Dispose()
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Serializes an object of type T in to an xml string
        ''' </summary>
        Public Shared Function SerializeToString(Of T)(obj As T) As String
            Try
                Using stringWriter = New Utf8StringWriter()
                    Dim serializer = New XmlSerializer(GetType(T))
                    serializer.Serialize(stringWriter, obj)
                    ' ToString returns the whole document as text; the UTF-8 setting changes only
                    ' the encoding named in the declaration, not the in-memory string.
                    Return stringWriter.ToString()
                End Using

            Catch ex As Exception
                Throw New ApplicationException(String.Format("Error serializing a {0} object in to a string", GetType(T).Name), ex)
            End Try

        End Function


        ''' <summary>
        ''' Deserializes an object of type T from the XML in a file
        ''' </summary>
        Public Shared Function DeserializeFromFile(Of T)(filename As String) As T
            Dim fileStream As FileStream = Nothing
            Dim streamReader As StreamReader = Nothing
            Try
                Dim serializer = New XmlSerializer(GetType(T))
                ' FileShare.ReadWrite lets the file be opened even while another handle, such as a
                ' writer opened with FileShare.Read, still has it open.
                fileStream = IO.File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                streamReader = New StreamReader(fileStream)
                ' A root element that does not match T makes Deserialize throw, and the Catch
                ' wraps that error together with the file name.
                Return CType(serializer.Deserialize(streamReader), T)

            Catch ex As Exception
                Throw New ApplicationException(String.Format("Error reading a {0} object from a file {1}", GetType(T).Name, filename), ex)
            Finally
                If streamReader IsNot Nothing Then
                    streamReader.Close()
                    streamReader.Dispose()
                End If
                If fileStream IsNot Nothing Then
                    fileStream.Close()
                    fileStream.Dispose()
                End If
            End Try
        End Function


        ''' <summary>
        ''' Deserializes an object of type T from a string in XML format
        ''' </summary>
        Public Shared Function DeserializeFromString(Of T)(source As String) As T
            Dim stringReader As StringReader = Nothing
            Try
                ' A null source makes the StringReader constructor throw, and that error is
                ' reported through the same ApplicationException.
                stringReader = New StringReader(source)
                Dim serializer = New XmlSerializer(GetType(T))
                Return CType(serializer.Deserialize(stringReader), T)

            Catch ex As Exception
                Throw New ApplicationException(String.Format("Error reading a {0} object from a string", GetType(T).Name), ex)
            Finally
                If stringReader IsNot Nothing Then
                    stringReader.Close()
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Utf8StringWriter class required to serialize to UTF8
        ''' </summary>
        Public Class Utf8StringWriter
            Inherits StringWriter
            ''' <summary>
            ''' StringWriter normally reports UTF-16, and XmlSerializer reads this property to
            ''' choose the encoding it writes in the XML declaration.
            ''' </summary>
            Public Overrides ReadOnly Property Encoding As System.Text.Encoding
                Get
                    Return System.Text.Encoding.UTF8
                End Get
            End Property
        End Class
    End Class
End Namespace
