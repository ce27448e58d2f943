' Describes one source of shortcut data, either an XML file (absolute, or relative to
' ProjectLocation) or a string property on a settings object, and loads or saves its DataTable.
' Load fills Data and hands it to ShortcutManager.UpdateData, and Save writes it back with its
' schema. A list of sources is kept in its own XML file through the IXmlSerializable members,
' which store only Name, Type, Location and IsReadOnly. LoadSourceList then restores
' ProjectLocation, and Settings must be assigned before a SETTINGS source can load or save.
Imports System.Xml.Serialization

Namespace ShortCutFramework
	Public Class ShortcutSource
		Implements IXmlSerializable

		''' <summary>
		''' The default is a dot plus the calling assembly's name. SetSourceExtension can replace
		''' it, and CheckFileExtension uses it.
		''' </summary>
		Public Shared SourceExtension As String = "." & Reflection.Assembly.GetCallingAssembly.GetName.Name

		Public Sub New(name As String, type As SourceType, location As String, isReadOnly As Boolean, settings As Object, projectLocation As String)
			_name = name
			_type = type
			_location = location
			_isReadOnly = isReadOnly
			_settings = settings
			_projectLocation = projectLocation
		End Sub

		Private _name As String
		Public ReadOnly Property Name As String
			Get
				Return _name
			End Get
		End Property

		Private _type As SourceType
		Public ReadOnly Property Type As SourceType
			Get
				Return _type
			End Get
		End Property

		Private _location As String
		Public Property Location As String
			Get
				Return _location
			End Get
			Set(ByVal value As String)
				_location = value
			End Set
		End Property

		Private _isReadOnly As Boolean
		Public Property IsReadOnly As Boolean
			Get
				Return _isReadOnly
			End Get
			Set(ByVal value As Boolean)
				_isReadOnly = value
			End Set
		End Property

		''' <summary>
		''' The constructors never set this. It stays Nothing until Load creates it or a caller
		''' assigns it.
		''' </summary>
		Private _data As DataTable
		Public Property Data As DataTable
			Get
				Return _data
			End Get
			Set(ByVal value As DataTable)
				_data = value
			End Set
		End Property

		Private _projectLocation As String
		Public Property ProjectLocation As String
			Get
				Return _projectLocation
			End Get
			Set(ByVal value As String)
				_projectLocation = value
			End Set
		End Property

		Private _settings As Object
		Public Property Settings As Object
			Get
				Return _settings
			End Get
			Set(ByVal value As Object)
				_settings = value
			End Set
		End Property

		''' <summary>
		''' XmlSerializer needs a parameterless constructor to build instances before calling
		''' ReadXml.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' Every failure inside a branch returns an error code instead of throwing. File problems,
		''' including malformed XML, give FILE_NOT_FOUND, and settings problems give
		''' SETTING_NOT_FOUND.
		''' </summary>
		Public Function Load() As SourceError
			Select Case Me.Type
				Case SourceType.FILE_ABSOLUTE, SourceType.FILE_RELATIVE
					If Me.Type = SourceType.FILE_RELATIVE Then
						Try
							' The resolved absolute path replaces Location, so a later Save writes
							' to that path.
							Me.Location = Me.GetAbsolutePath(Me.Location)

							If String.IsNullOrEmpty(Me.Location) Then Return SourceError.FILE_NOT_FOUND
						Catch ex As Exception
							Return SourceError.FILE_NOT_FOUND
						End Try
					End If


					If Not IO.File.Exists(Me.Location) Then Return SourceError.FILE_NOT_FOUND

					Dim strReader As IO.StreamReader = Nothing
					Try

						strReader = New IO.StreamReader(Me.Location)

						' An existing table is cleared and reused rather than replaced, so callers
						' holding the same DataTable see the new rows.
						If Me.Data Is Nothing Then
							Me.Data = New DataTable
						Else
							Me.Data.Clear()
						End If

						Me.Data.ReadXml(strReader)
						strReader.Close()

						' A local is passed instead of the property, and whatever the local holds
						' after the call becomes Data.
						Dim dtData As DataTable = Me.Data
						ShortcutManager.UpdateData(dtData, Me.Name, Me.Location, Me.IsReadOnly)
						Me.Data = dtData
					Catch ex As Exception
						If strReader IsNot Nothing Then strReader.Close()

						Return SourceError.FILE_NOT_FOUND
					End Try

				Case SourceType.SETTINGS
					Dim strSettings As IO.StringReader = Nothing
					Try
						Dim strSettingsData As String = String.Empty

						' Location names a property on the Settings object, read by late binding.
						' A missing property or a Nothing value throws and ends in
						' SETTING_NOT_FOUND.
						strSettingsData = CallByName(Me.Settings, Me.Location, CallType.Get).ToString()

						If Me.Data Is Nothing Then
							Me.Data = New DataTable
						Else
							Me.Data.Clear()
						End If

						strSettings = New IO.StringReader(strSettingsData)
						Me.Data.ReadXml(strSettings)
						strSettings.Close()

						Dim dtData As DataTable = Me.Data
						' Settings sources are always reported to UpdateData as writable, whatever
						' IsReadOnly holds.
						ShortcutManager.UpdateData(dtData, Me.Name, Me.Location, False)
						Me.Data = dtData
					Catch ex As Exception
						If strSettings IsNot Nothing Then strSettings.Close()

						Return SourceError.SETTING_NOT_FOUND
					End Try
			End Select

			Return SourceError.NONE
		End Function

		''' <summary>
		''' Each leading dot drops one dot-separated segment from ProjectLocation. For example, with
		''' "a.b.c" and "..\x", count is 2, the root becomes "a.b.c." then "a.b.c" then "a.b", and
		''' the result is "a.b\x". A Nothing ProjectLocation throws and yields an empty string.
		''' </summary>
		Public Function GetAbsolutePath(ByVal path As String) As String
			Try
				Dim count As Integer = 0
				For Each cValue As Char In path.ToCharArray
					If cValue <> "."c Then Exit For
					count += 1
				Next

				path = path.TrimStart({"."c})

				Dim pathRoot As String = ProjectLocation
				' The appended dot means the first leading dot only removes this added character.
				If Not pathRoot.EndsWith(".") Then pathRoot &= "."

				For i = 1 To count
					pathRoot = pathRoot.Substring(0, pathRoot.LastIndexOf("."))
				Next

				path = path.TrimStart({"\"c})
				path = IO.Path.Combine(pathRoot, path)
				Return path
			Catch ex As Exception
				Return String.Empty
			End Try
		End Function

		Public Function Save() As SourceError
			Dim strWriter As IO.StreamWriter
			Select Case Me.Type
				Case SourceType.FILE_ABSOLUTE, SourceType.FILE_RELATIVE
					strWriter = Nothing

					Try
						' With no Data, nothing is written and NONE is still returned.
						If Me.Data IsNot Nothing Then
							strWriter = My.Computer.FileSystem.OpenTextFileWriter(Me.Location, False, System.Text.Encoding.UTF8)
							' The schema is written so that DataTable.ReadXml in Load can rebuild
							' the columns.
							Me.Data.WriteXml(strWriter, XmlWriteMode.WriteSchema)
							strWriter.Close()
						End If
					Catch ex As Exception

						If strWriter IsNot Nothing Then strWriter.Close()
						Return SourceError.FILE_NOT_FOUND
					End Try


				Case SourceType.SETTINGS
					Dim strSettingsWriter As ShortcutManager.StringWriterWithEncoding = Nothing

					Try
						strSettingsWriter = New ShortcutManager.StringWriterWithEncoding(System.Text.Encoding.UTF8)
						Me.Data.WriteXml(strSettingsWriter, XmlWriteMode.WriteSchema)
						' The XML is stored in the named property first, and then the settings
						' object's Save method persists it.
						CallByName(Me.Settings, Me.Location, CallType.Set, strSettingsWriter.ToString())
						strSettingsWriter.Close()
						CallByName(Me.Settings, "Save", CallType.Method)
					Catch ex As Exception
						If strSettingsWriter IsNot Nothing Then strSettingsWriter.Close()

						Return SourceError.SETTING_NOT_FOUND
					End Try
			End Select

			Return SourceError.NONE
		End Function

		Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
			Return Nothing
		End Function

		Public Sub ReadXml(reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
			' The element is read when the reader is not yet positioned on it.
			If reader.LocalName <> Me.GetType().Name Then reader.Read()

			reader.ReadStartElement(Me.GetType().Name)

			If reader.Name <> "Name" Then reader.Read()
			' The elements must come in the same order that WriteXml writes them.
			Me._name = reader.ReadElementString("Name")

			' The text must be one of the SourceType member names produced by ToString in
			' WriteXml.
			Me._type = CType(System.Enum.Parse(GetType(SourceType), reader.ReadElementString("Type")), SourceType)
			Me._location = reader.ReadElementString("Location")

			Me._isReadOnly = Boolean.Parse(reader.ReadElementString("IsReadOnly"))

			reader.ReadEndElement()
		End Sub

		''' <summary>
		''' Settings, Data and ProjectLocation are not written, so they must be supplied again after
		''' deserialization.
		''' </summary>
		Public Sub WriteXml(writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
			writer.WriteElementString("Name", Me.Name)
			writer.WriteElementString("Type", Me.Type.ToString())
			writer.WriteElementString("Location", Me.Location)

			writer.WriteElementString("IsReadOnly", Me.IsReadOnly.ToString())
		End Sub

		''' <summary>
		''' NONE is last, so its value is 5. A variable left at its default of 0 reads as
		''' FILE_NOT_FOUND.
		''' </summary>
		Public Enum SourceError
			FILE_NOT_FOUND
			SETTING_NOT_FOUND
			DUPLICATE_NAME
			NO_MAIN_SOURCE
			NO_ADDITIONAL_SOURCES
			NONE
		End Enum

		Public Enum SourceType
			FILE_ABSOLUTE
			FILE_RELATIVE
			SETTINGS
		End Enum

		''' <summary>
		''' The function returns Nothing on any failure, including when the file does not
		''' deserialize to a list.
		''' </summary>
		Public Shared Function LoadSourceList(ByVal strFileName As String, Optional ByVal strProject As String = "") As List(Of ShortcutSource)
			Dim reader As IO.TextReader = Nothing

			Dim result As List(Of ShortcutSource) = Nothing

			Try
				Dim serializer As New XmlSerializer(GetType(List(Of ShortcutSource)))
				reader = New IO.StreamReader(strFileName)
				result = TryCast(serializer.Deserialize(reader), List(Of ShortcutSource))
				reader.Close()
				For Each source In result
					' ProjectLocation is not part of the XML, so it comes from the optional
					' strProject, which defaults to an empty string.
					source.ProjectLocation = strProject
				Next
			Catch ex As Exception
				If reader IsNot Nothing Then reader.Close()
				Return Nothing
			End Try

			Return result
		End Function
		Public Shared Function SaveSourceList(ByVal strFileName As String,
		ByVal sources As List(Of ShortcutSource)) As SourceError
			Dim writer As IO.TextWriter = Nothing
			Try
				Dim serializer As New XmlSerializer(GetType(List(Of ShortcutSource)))
				' StreamWriter overwrites any existing file.
				writer = New IO.StreamWriter(strFileName)

				serializer.Serialize(writer, sources)
				writer.Close()
			Catch ex As Exception
				If writer IsNot Nothing Then writer.Close()
				Return SourceError.FILE_NOT_FOUND
			End Try

			Return SourceError.NONE
		End Function

		''' <summary>
		''' If reading the type's assembly name throws, for example when t is Nothing, the previous
		''' extension is kept.
		''' </summary>
		Public Shared Sub SetSourceExtension(ByVal t As System.Type)
			Dim strExtOld As String = SourceExtension
			Try
				SourceExtension = String.Format(".{0}", t.Assembly.GetName.Name)
			Catch ex As Exception
				SourceExtension = strExtOld
			End Try
		End Sub

		''' <summary>
		''' Repeated trailing extensions are stripped and then exactly one is appended. With ".App",
		''' "list.App.App" becomes "list.App" and "list" becomes "list.App".
		''' </summary>
		Public Shared Function CheckFileExtension(ByVal strOrgFile As String) As String
			Dim strExtLength As Integer = SourceExtension.Length
			Dim strNewFile As String = String.Copy(strOrgFile)
			Dim index As Integer = strNewFile.Length
			Try
				Do While strNewFile.EndsWith(SourceExtension)
					strNewFile = strNewFile.Substring(0, index - strExtLength)
					index = strNewFile.Length

				Loop

				strNewFile &= SourceExtension

				Return strNewFile
			Catch ex As Exception
				Return strOrgFile
			End Try
		End Function
	End Class
End Namespace
