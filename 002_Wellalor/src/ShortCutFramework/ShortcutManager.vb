Imports System.IO
Imports System.Text
Imports System.Xml

Namespace ShortCutFramework
    Partial Public Class ShortcutManager

        ''' <summary>
        ''' Fixed id that marks rows owned by the main source while they are in memory. SaveSources
        ''' replaces it with the main source's name before saving, so the stored main source holds
        ''' the name rather than this id.
        ''' </summary>
        Public Const MainSourceGUID As String = "BE13FF9B-AC46-4B72-97BB-7CC875464E54"

#Region "Error messages"

        Private GET_DATA_ERROR_STRING As String

        Private DUPLICATE_SOURCE_STRING As String

#End Region

#Region "Private members"
        ''' <summary>
        ''' Holds the rows of the main source and of all added sources in one table.
        ''' </summary>
        Private Property Shortcuts As DataTable

        Private Property dctCategories As Dictionary(Of String, Boolean)

        Dim mod_srcMain As ShortcutSource

        Dim dctAddedSources As Dictionary(Of String, ShortcutSource)
#End Region

        ' Maps the internal names (shortcut types) into singular-plural name pairs 
        Public Property TypeNamesSingular As Dictionary(Of String, String)
        Public Property TypeNamesPlural As Dictionary(Of String, String)

#Region "Initialization"

        Public Sub New()
            NewShortcutTable(Shortcuts)
            dctCategories = New Dictionary(Of String, Boolean)
            TypeNamesSingular = New Dictionary(Of String, String)
            TypeNamesPlural = New Dictionary(Of String, String)
        End Sub

        ''' <summary>
        ''' These column names are the ones used by every Select filter and in the XML. The
        ''' parameter is ByRef so the caller's variable receives the new table.
        ''' </summary>
        Private Sub NewShortcutTable(ByRef tab As DataTable)

            tab = New DataTable("Shortcuts")

            With tab.Columns
                .Add("ShortcutName", GetType(String))
                .Add("Description", GetType(String))
                .Add("Category", GetType(String))
                .Add("ShortcutType", GetType(String))
                .Add("LastUsage", GetType(DateTime))
                .Add("Count", GetType(Integer))
                .Add("Data", GetType(String))
                .Add("IsReadOnly", GetType(Boolean))
                .Add("SourceName", GetType(String))
                .Add("SourceLocation", GetType(String))
            End With

            tab.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Rebuilds the type flags from the table, marking every type present as modified.
        ''' </summary>
        Private Sub ResetDictionary()
            If dctCategories Is Nothing Then
                dctCategories = New Dictionary(Of String, Boolean)
            Else
                dctCategories.Clear()
            End If

            For Each row As DataRow In Shortcuts.Rows
                UpdateDictionary(row.Field(Of String)("ShortcutType"), True)
            Next
        End Sub

#End Region

#Region "Types and shortcut categories"

        Public Sub AddTypeName(ByVal scType As String, ByVal scNameSingular As String, ByVal scNamePlural As String)
            ' Remove followed by Add replaces an existing entry and keeps both dictionaries in
            ' step for the same key. Both dictionaries must already exist.
            If TypeNamesSingular.ContainsKey(scType) Then TypeNamesSingular.Remove(scType)
            If TypeNamesPlural.ContainsKey(scType) Then TypeNamesPlural.Remove(scType)

            TypeNamesSingular.Add(scType, scNameSingular)
            TypeNamesPlural.Add(scType, scNamePlural)
        End Sub

#End Region


#Region "Data Management"


        ''' <summary>
        ''' Sets the main shortcut source.
        ''' </summary>
        ''' <param name="source">Shortcut source. Challenge: Source must not exist or the categories may be corrumped!!!</param>
        Public Function SetMainSource(source As ShortcutSource) As ShortcutSource.SourceError

            ' SETTING_NOT_FOUND is accepted as the first-start case. An empty table is created and
            ' the code is still returned, so the caller can tell a new store from a loaded one.
            Dim err As ShortcutSource.SourceError = source.Load()

            ' We accepts some error codes in setting the Main source.
            ' File-Not-Found can happen on first start e.g.
            If err <> ShortcutSource.SourceError.NONE AndAlso
                err <> ShortcutSource.SourceError.SETTING_NOT_FOUND Then Return err

            ' First time?
            If err = ShortcutSource.SourceError.SETTING_NOT_FOUND Then
                ' Because the property is passed ByRef, VB writes the new table back into
                ' Shortcuts after the call.
                NewShortcutTable(Shortcuts)
                source.Data = Shortcuts
            Else
                ' The source exists already, load data only
                Shortcuts = source.Data
            End If

            mod_srcMain = source

            ' Rows of the main source are marked with the main source id
            For Each row As DataRow In Shortcuts.Rows
                ' Rows stored under the main source's name are switched to MainSourceGUID here,
                ' and SaveSources switches them back when writing. Rows with any other source name
                ' keep it, and MergeSources later removes them unless a source of that name was
                ' added.
                If row.Field(Of String)("SourceName") = source.Name Then
                    row.SetField("IsReadOnly", False)
                    row.SetField("SourceName", MainSourceGUID)
                End If
            Next

            Shortcuts.AcceptChanges()
            ' Every type found in the table is marked as modified after loading.
            ResetDictionary()

            Return err

        End Function

        ''' <summary>
        ''' Adds a new ShortcutSource and may fail if e.g. a source with such name is already added or could not be loaded. For tabel layout see <see cref="ShortcutSource"/>
        ''' </summary>
        ''' <param name="source">The source to be added</param>
        ''' <returns> See <see cref="ShortcutSource.SourceError"/> for returns codes. Will return ShortcutSource.SourceError.NONE on success. </returns>
        Public Function AddSource(source As ShortcutSource) As ShortcutSource.SourceError

            ' Source checks
            If mod_srcMain Is Nothing Then Return ShortcutSource.SourceError.NO_MAIN_SOURCE
            ' The main source's name is reserved because SaveSources writes main rows under it.
            ' Rows stamped with the same name would be taken as main rows when SetMainSource loads
            ' the stored data.
            If source.Name = mod_srcMain.Name Then Return ShortcutSource.SourceError.DUPLICATE_NAME

            ' The source is loaded before the duplicate check, so a source whose name is already
            ' added is still read once before being rejected.
            Dim err As ShortcutSource.SourceError = source.Load()
            If err <> ShortcutSource.SourceError.NONE Then Return err

            ' Dictionary checks
            If dctAddedSources Is Nothing Then dctAddedSources = New Dictionary(Of String, ShortcutSource)
            If dctAddedSources.ContainsKey(source.Name) Then Return ShortcutSource.SourceError.DUPLICATE_NAME

            ' Every row of an added source becomes read-only and is stamped with the source's name
            ' and location. AcceptChanges then makes these the original values, so later imports
            ' copy the rows unchanged.
            For Each row As DataRow In source.Data.Rows
                row.SetField("IsReadOnly", True)
                row.SetField("SourceName", source.Name)
                row.SetField("SourceLocation", source.Location)
            Next
            source.Data.AcceptChanges()

            dctAddedSources.Add(source.Name, source)

            Return err

        End Function

        ''' <summary>
        ''' Merges the data of all added sources into the shortcut table. If a shortcut of an added source is also stored
        ''' at another source, the entry of the added source is kept with the usage count and date of the other entry.
        ''' Shortcuts of sources that are neither the main source nor an added source are removed.
        ''' </summary>
        Public Function MergeSources() As ShortcutSource.SourceError

            ' Returns without changing anything when there is no main source or no added source.
            If mod_srcMain Is Nothing Then Return ShortcutSource.SourceError.NO_MAIN_SOURCE
            If dctAddedSources Is Nothing Then Return ShortcutSource.SourceError.NO_ADDITIONAL_SOURCES
            If dctAddedSources.Count = 0 Then Return ShortcutSource.SourceError.NO_ADDITIONAL_SOURCES

            Dim _count As Integer
            Dim _date As DateTime

            ' Shortcuts guaranteed to be not null
            For Each source As KeyValuePair(Of String, ShortcutSource) In dctAddedSources
                For Each row As DataRow In source.Value.Data.Rows
                    ' Looks for the same name and type held by any other source, the main one
                    ' included. Example: the main source has the shortcut with Count 7 and the
                    ' added source has it with Count 0. The main row is removed, and the added row
                    ' is imported read-only with Count 7 and the main row's date.
                    Dim foundRow As DataRow() = FindShortcuts(Shortcuts, row.Field(Of String)("ShortcutName"), row.Field(Of String)("ShortcutType"), source.Key)
                    If foundRow.Length > 0 Then
                        _count = foundRow(0).Field(Of Integer)("Count")
                        _date = foundRow(0).Field(Of DateTime)("LastUsage")
                        Shortcuts.Rows.Remove(foundRow(0))
                        ' The usage is written into the added source's own row before ImportRow,
                        ' so the copy placed in Shortcuts carries it.
                        row.SetField("Count", _count)
                        row.SetField("LastUsage", _date)
                        row.SetField("IsReadOnly", True)
                    End If
                    Shortcuts.ImportRow(row)
                Next

                Dim sourceRows As DataRow() = Shortcuts.Select("SourceName=" & QuoteValue(source.Key))
                For Each row As DataRow In sourceRows
                    If source.Value.Data.Select("ShortcutType=" & QuoteValue(row.Field(Of String)("ShortcutType")) & " AND ShortcutName=" & QuoteValue(row.Field(Of String)("ShortcutName"))).Length = 0 Then
                        row.Delete()
                    End If
                Next
            Next

            Dim dlsDeleted As New List(Of DataRow)

            ' Now check all rows for missing sources
            For Each row As DataRow In Shortcuts.Rows
                Dim strSource As String = row.Field(Of String)("SourceName")
                Try
                    If strSource = MainSourceGUID Then
                        Continue For
                    End If
                    If dctAddedSources.ContainsKey(strSource) = False Then
                        dlsDeleted.Add(row)
                    End If
                Catch ex As Exception
                    dlsDeleted.Add(row)
                End Try
            Next

            For Each row In dlsDeleted
                row.Delete()
            Next

            Shortcuts.AcceptChanges()

            ResetDictionary()

            Return ShortcutSource.SourceError.NONE

        End Function

        Private Function FindShortcuts(ByVal dt As DataTable, ByVal strName As String, ByVal strType As String, ByVal sourceName As String) As DataRow()
            ' Matches on type and name but skips rows of the given source, so a source's own rows
            ' are never found as duplicates of themselves.
            Return dt.Select("ShortcutType=" & QuoteValue(strType) & " AND ShortcutName=" & QuoteValue(strName) & " AND SourceName<>" & QuoteValue(sourceName))
        End Function

        ''' <summary>
        ''' Saves all sources. Will only write back the source shortcuts itself. To export a source, see <see cref="ExportSources(String)"/>.
        ''' </summary>
        ''' <returns></returns>
        Public Function SaveSources() As ShortcutSource.SourceError

            If mod_srcMain Is Nothing Then Return ShortcutSource.SourceError.NO_MAIN_SOURCE

            ' We write all data into our main source
            Dim dataTable As DataTable = Nothing
            NewShortcutTable(dataTable)

            ' Every row is copied, including the read-only rows of added sources. Only rows tagged
            ' with MainSourceGUID are mapped back to the main source's name, which is the inverse
            ' of the mapping in SetMainSource.
            For Each row As DataRow In Shortcuts.Rows
                If row.Field(Of String)("SourceName") = MainSourceGUID Then
                    row.SetField("IsReadOnly", False)
                    row.SetField("SourceName", mod_srcMain.Name)
                End If
                dataTable.ImportRow(row)
            Next

            ' Undoes the SourceName and IsReadOnly edits made above on the live rows. In memory,
            ' main rows keep MainSourceGUID, while the saved copy carries the main source's name.
            ' This relies on every earlier change having been accepted, since any other pending
            ' edit would be undone as well.
            Shortcuts.RejectChanges()

            dataTable.AcceptChanges()
            mod_srcMain.Data = dataTable

            Return mod_srcMain.Save()

        End Function

        ''' <summary>
        ''' Exports all shortcuts into a file.
        ''' </summary>
        ''' <param name="strFile">Output should be saved.</param>
        Public Function ExportSources(strFile As String) As ShortcutSource.SourceError

            Dim dataTable As DataTable = Nothing
            NewShortcutTable(dataTable)

            ' The live rows are blanked so the exported file carries no source details and every
            ' shortcut in it is writable. RejectChanges below restores the live rows.
            For Each row As DataRow In Shortcuts.Rows
                row.SetField("IsReadOnly", False)
                row.SetField("SourceName", "")
                row.SetField("SourceLocation", "")
                dataTable.ImportRow(row)
            Next

            Shortcuts.RejectChanges()
            dataTable.AcceptChanges()

            Dim exportSrc As New ShortcutSource("", ShortcutSource.SourceType.FILE_ABSOLUTE, strFile, False, Nothing, "")
            exportSrc.Data = dataTable

            Return exportSrc.Save()

        End Function

        ''' <summary>
        ''' Import a shortcut source into this manager.
        ''' </summary>
        ''' <param name="strFile">Source file. This method does not ask for file existence.</param>
        ''' <param name="intImported">Imported shortcut count.</param>
        ''' <param name="intTotal">Shortcut count of the file.</param>
        ''' <returns>See <see cref="ShortcutSource.SourceError"/> for error codes.</returns>
        Public Function ImportSource(strFile As String, ByRef intImported As Integer, ByRef intTotal As Integer) As ShortcutSource.SourceError

            ' Both counts are zeroed first, so they read 0 when loading fails.
            intImported = 0
            intTotal = 0

            Dim importSrc As New ShortcutSource("", ShortcutSource.SourceType.FILE_ABSOLUTE, strFile, False, Nothing, "")
            Dim err As ShortcutSource.SourceError = importSrc.Load()

            If err <> ShortcutSource.SourceError.NONE Then Return err

            intTotal = importSrc.Data.Rows.Count
            For Each row As DataRow In importSrc.Data.Rows
                Try
                    ' A shortcut whose name and type already exist under any source is skipped and
                    ' not counted. A row that throws is skipped the same way, so intImported can
                    ' be less than intTotal while NONE is still returned.
                    If ShortcutNameExists(row.Field(Of String)("ShortcutName"),
                                          row.Field(Of String)("ShortcutType")) = False Then
                        row.SetField("IsReadOnly", False)
                        ' Imported rows become writable rows of the main source, so SaveSources
                        ' stores them there.
                        row.SetField("SourceName", MainSourceGUID)

                        Shortcuts.ImportRow(row)
                        intImported += 1
                    End If
                Catch ex As Exception
                End Try
            Next
            Shortcuts.AcceptChanges()

            ' Introducing new type and categories - reset them
            ResetDictionary()

            Return ShortcutSource.SourceError.NONE

        End Function

        ''' <summary>
        ''' Export a single shortcut.
        ''' </summary>
        ''' <param name="SC">Shortcut to be exported.</param>
        ''' <returns>A shortcut XML as string.</returns>
        Public Function ExportSingleShortcut(SC As ShortcutBase) As String

            Try

                ' Copy the selected shortcut into a temp table
                Dim dtTemp As DataTable = Nothing
                NewShortcutTable(dtTemp)

                Dim dt As DataRow = dtTemp.Rows.Add()
                dt.SetField("ShortcutName", SC.Name)
                dt.SetField("Description", SC.Description)
                dt.SetField("Category", SC.Category)
                dt.SetField("ShortcutType", SC.Type)
                dt.SetField("LastUsage", SC.LastDate)
                dt.SetField("Count", SC.Count)
                dt.SetField("Data", SC.DataToString())
                dt.SetField("IsReadOnly", False)
                dt.SetField("SourceName", "")
                dt.SetField("SourceLocation", "")

                dtTemp.AcceptChanges()
                Dim swExport As New StringWriterWithEncoding(Encoding.UTF8)
                ' The schema is written together with the data, so ReadXml can rebuild the column
                ' types on import.
                dtTemp.WriteXml(swExport, XmlWriteMode.WriteSchema)
                Return swExport.ToString

            Catch ex As Exception

            End Try

            ' Any failure while building the XML yields an empty string instead of an exception.
            Return String.Empty

        End Function

#End Region

#Region "Tree views"

        ''' <summary>
        ''' An existing flag is never overwritten. The keys are shortcut types, and the Boolean is
        ''' the modified flag read by IsTypeModified.
        ''' </summary>
        Private Sub UpdateDictionary(strType As String, Optional bValue As Boolean = True)
            If Not dctCategories.Keys.Contains(strType) Then dctCategories.Add(strType, bValue)
        End Sub

        Private Function TypeExists(strType As String) As Boolean
            Dim flag As Boolean = False
            ' Only the presence of the key matters; the stored flag is discarded.
            Return dctCategories.TryGetValue(strType, flag)
        End Function

        Public Sub RemoveType(strType As String)
            Dim foundrows() As DataRow = Shortcuts.Select("ShortcutType=" & QuoteValue(strType))
            For Each fr As DataRow In foundrows
                fr.Delete()
            Next

            Shortcuts.AcceptChanges()

            If dctCategories.Keys.Contains(strType) Then dctCategories.Remove(strType)
        End Sub

        ''' <summary>
        ''' Updates and creates a new dictionary entry
        ''' </summary>
        ''' <param name="strType">Shortcut type.</param>
        ''' <param name="bReadOnly">Shortcut read only.</param>
        Private Sub UpdateDictionaryEntry(strType As String, bReadOnly As Boolean)
            Dim value As Boolean = False
            If dctCategories.TryGetValue(strType, value) = True Then
                dctCategories(strType) = bReadOnly
            Else
                UpdateDictionary(strType, bReadOnly)
            End If
        End Sub


        ''' <summary>
        ''' Resets read only flages of all categories in the dictionary
        ''' Warning: Will reset read only for new categories even if they are not in an 
        ''' added source. This may happen as <see cref="UpdateShortcut(String, ShortcutBase)"/>
        ''' will not update the shortcut source.
        ''' </summary>
        ''' <param name="bReadOnly"></param>
        Private Sub ResetReadOnly(bReadOnly As Boolean)

            ' Get all categories
            Dim lstArray As New List(Of String)
            ' Keys are copied first because assigning a value through the indexer while
            ' enumerating the dictionary invalidates the enumerator.
            For Each kvp As KeyValuePair(Of String, Boolean) In dctCategories
                lstArray.Add(kvp.Key)
            Next

            ' Update the read-only flag for each category
            For Each key As String In lstArray
                UpdateDictionaryEntry(key, bReadOnly)
            Next

        End Sub

        Public Sub RenameType(strType As String, strNewName As String)

            Dim foundrows() As DataRow = Shortcuts.Select("ShortcutType=" & QuoteValue(strType))

            For Each row As DataRow In foundrows
                row.SetField("ShortcutType", strNewName)
            Next

            Shortcuts.AcceptChanges()

            ' Removing a missing key does nothing. If strNewName is already a type, its flag is
            ' left unchanged and the renamed rows join that type.
            dctCategories.Remove(strType)
            UpdateDictionary(strNewName, True)

        End Sub
#End Region

#Region "Core functions of the shortcut manager"

        Private Function QuoteValue(value As String) As String
            ' Single quotes are doubled to build a literal for DataTable.Select filters. Example:
            ' it's becomes 'it''s'.
            Return "'" & Replace(value, "'", "''") & "'"
        End Function

        ''' <summary>
        ''' Returns the number of shortcuts loaded
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <returns>Count of shortcuts</returns>
        Public Function Count() As Integer
            ' Includes the read-only rows of added sources.
            Return Shortcuts.Rows.Count
        End Function

        ''' <summary>
        ''' Returns whether the manager has no shortcuts with the specified shortcut type.
        ''' If no shortcut type is specified, this function will return whether the collection
        ''' contains any shortcut at all.
        ''' </summary>
        ''' <param name="strShortutType">Name of a shortcut category, or empty string. Default=empty string</param>
        ''' <returns>True if empty, false otherwise</returns>
        Public Function IsEmpty(Optional strShortutType As String = "", Optional bIgnoreReadOnly As Boolean = False) As Boolean
            ' With no type given, every row counts and bIgnoreReadOnly has no effect.
            If String.IsNullOrEmpty(strShortutType) Then
                Return Shortcuts.Rows.Count = 0
            Else
                Return ShortcutsCount(strShortutType, bIgnoreReadOnly) = 0
            End If
        End Function


        ''' <summary>
        ''' Serializes the list of shortcuts and returns it as an XML document (string)
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <returns>An XML string</returns>
        Public Function ShortcutsToXMLString() As String

            ' The declaration names UTF-8 because of the writer's Encoding, and the schema is
            ' included so XMLStringToShortcuts can read the string back.
            Dim sw As New StringWriterWithEncoding(Encoding.UTF8)

            'serialize the shortcuts to string
            Shortcuts.WriteXml(sw, XmlWriteMode.WriteSchema)

            Return sw.ToString

        End Function

        ''' <summary>
        ''' Parses an XML data string and returns the shortcuts from this string to the collection.
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strXML">Shortcuts in XML format</param>
        ''' <returns>True in case of success, false otherwise</returns>
        Public Function XMLStringToShortcuts(strXML As String) As Boolean

            ' Existing rows are discarded before reading, so this call replaces the table's
            ' contents rather than adding to them.
            Shortcuts.Clear()

            Dim sr As New StringReader(strXML)
            ' DTD processing is prohibited and no resolver is set, so the reader never loads
            ' external entities or documents.
            Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
            Shortcuts.ReadXml(XmlReader.Create(sr, settings))

            ' This only affects data lacking the source columns, whose rows become writable rows
            ' of the main source. Data that already has these columns keeps its SourceName values.
            UpdateData(Shortcuts, MainSourceGUID, "", False)
            ResetDictionary()

            ' Returns False for input that parses but contains no rows.
            Return (Shortcuts.Rows.Count > 0)

        End Function

        ''' <summary>
        ''' Updates a data table to be a shortcut table. If column names from older
        ''' shortcut tables does not exist, columns are created.
        ''' </summary>
        ''' <param name="dt">The table to be updated. Table </param>
        ''' <param name="sourceName">Default name of the shortcut source (can be empty).</param>
        ''' <param name="sourceLoacation">Default location of the shortcut source (can be empty).</param>
        ''' <param name="bReadOnly">Default read-only token.</param>
        Public Shared Sub UpdateData(ByRef dt As DataTable, sourceName As String, sourceLoacation As String, bReadOnly As Boolean)

            Dim bUpdate As Boolean = False

            ' A missing SourceLocation column alone is added but leaves bUpdate False, so its
            ' cells stay empty.
            If Not dt.Columns.Contains("SourceName") Then
                dt.Columns.Add("SourceName", GetType(String))
                bUpdate = True
            End If

            If Not dt.Columns.Contains("SourceLocation") Then
                dt.Columns.Add("SourceLocation", GetType(String))
            End If

            If Not dt.Columns.Contains("IsReadOnly") Then
                dt.Columns.Add("IsReadOnly", GetType(Boolean))
                bUpdate = True
            End If

            If Not bUpdate Then Return

            For Each row As DataRow In dt.Rows
                If String.IsNullOrEmpty(row.Field(Of String)("SourceName")) Then
                    row.SetField("SourceName", sourceName)
                End If
                If String.IsNullOrEmpty(row.Field(Of String)("SourceLocation")) Then
                    row.SetField("SourceLocation", sourceLoacation)
                End If
                ' IsReadOnly is overwritten on every row, while source name and location are only
                ' filled where they are empty.
                row.SetField("IsReadOnly", bReadOnly)
            Next

            dt.AcceptChanges()

        End Sub

        ''' <summary>
        ''' Checks if a shortcut with the given name and type exists.
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strName">Name of a shortcut</param>
        ''' <param name="strType">The type of the shortcut</param>
        ''' <returns>True if exists, false otherwise</returns>
        Public Function ShortcutNameExists(strName As String, strType As String) As Boolean

            ' Check if shortcut exists
            Dim foundRows() As DataRow = Shortcuts.Select("ShortcutName=" & QuoteValue(strName) & " AND ShortcutType=" & QuoteValue(strType))
            Return (foundRows.Length > 0)

        End Function


#End Region

#Region "Shortcut Adding, Deleting, Updating"

        ''' <summary>
        ''' Creates the shortcut stored in a row
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="dtrShortcut">The row of a shortcut containing all required informations.</param>
        ''' <param name="SCType">The type of the shortcut. This must be a concrete type (derived from ShortcutBase)</param>
        ''' <returns>The Shortcut</returns>
        Private Function CreateShortcut(dtrShortcut As DataRow, SCType As Type) As ShortcutBase

            Dim sc As ShortcutBase
            Try

                ' Returns Nothing instead of throwing when the type is unsuitable or the row
                ' cannot be read.
                sc = CreateNewShortcut(SCType)
                sc.SetValues(dtrShortcut.Field(Of String)("ShortcutType"),
                             dtrShortcut.Field(Of String)("ShortcutName"),
                             dtrShortcut.Field(Of String)("Description"),
                             dtrShortcut.Field(Of String)("Category"),
                             dtrShortcut.Field(Of Integer)("Count"),
                             dtrShortcut.Field(Of DateTime)("LastUsage"),
                             dtrShortcut.Field(Of Boolean)("IsReadOnly"),
                             dtrShortcut.Field(Of String)("SourceName"),
                             dtrShortcut.Field(Of String)("SourceLocation"))
                sc.StringToData(dtrShortcut.Field(Of String)("Data"))


            Catch ex As Exception
                sc = Nothing
            End Try

            Return sc

        End Function


        ''' <summary>
        ''' Creates a new shortcut in the shortcut collection
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="SC">The shortcut to add</param>
        ''' <returns>True if the shortcut was created, false otherwise (name already exists)</returns>
        Public Function AddShortcut(SC As ShortcutBase) As Boolean

            ' Add the shortcut to the table
            Dim dr As DataRow

            ' Shortcuts without a name or type are refused. So is a name and type pair that
            ' already exists under any source, read-only ones included.
            If String.IsNullOrEmpty(SC.Name) Then Return False
            If String.IsNullOrEmpty(SC.Type) Then Return False

            ' Check if shortcut exists
            If ShortcutNameExists(SC.Name, SC.Type) Then Return False

            dr = Shortcuts.Rows.Add()

            dr.SetField("ShortcutName", SC.Name)
            dr.SetField("Description", SC.Description)
            dr.SetField("Category", SC.Category)
            dr.SetField("ShortcutType", SC.Type)
            dr.SetField("LastUsage", SC.LastDate)
            dr.SetField("Count", SC.Count)
            dr.SetField("Data", SC.DataToString())
            dr.SetField("IsReadOnly", False)
            ' New shortcuts always belong to the main source. Without a main source, the location
            ' stays empty.
            dr.SetField("SourceName", MainSourceGUID)
            If Me.mod_srcMain IsNot Nothing Then
                dr.SetField("SourceLocation", Me.mod_srcMain.Location)
            End If

            Shortcuts.AcceptChanges()

            If Not TypeExists(SC.Type) Then UpdateDictionary(SC.Type, True)
            ' Marks the type as modified, including a type that already existed.
            UpdateDictionaryEntry(SC.Type, True)

            Return True

        End Function


        ''' <summary>
        ''' Returns all shortcuts of a type
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strType">The type of the shortcuts</param>
        ''' <param name="SCType">The type of the shortcut (must be derived from ShortcutBase)</param>
        ''' <returns>The list of all shortcuts</returns>
        Public Function GetAllShortcuts(strType As String, SCType As Type) As List(Of ShortcutBase)

            Dim foundRows() As DataRow
            Dim scList As List(Of ShortcutBase)
            Dim sc As ShortcutBase
            ' First build the proper filter expression
            Dim strFilterType As String = "ShortcutType=" & QuoteValue(strType)
            ' Newest first. Rows that cannot be turned into a shortcut are left out of the list.
            foundRows = Shortcuts.Select(strFilterType, "LastUsage DESC")
            scList = New List(Of ShortcutBase)

            For Each row As DataRow In foundRows
                Try
                    sc = CreateShortcut(row, SCType)
                    If sc IsNot Nothing Then scList.Add(sc)
                Catch ex As Exception
                End Try
            Next

            Return scList

        End Function

        ''' <summary>
        ''' Get the quantity of shortcuts based on a given Shortcut type
        ''' </summary>
        ''' <param name="strType">Shortcut type</param>
        ''' <param name="bIgnoreReadOnly">Whether any items that have a read-only flag set should be left out. False by default</param>
        ''' <returns>Number of items</returns>
        Private Function ShortcutsCount(strType As String, Optional bIgnoreReadOnly As Boolean = False) As Integer

            Dim foundRows() As DataRow

            ' First build the proper filter expression
            Dim filter As String = "ShortcutType=" & QuoteValue(strType)
            ' Added only on request, so by default read-only rows from added sources are counted.
            If bIgnoreReadOnly Then filter += " AND IsReadOnly=0"
            foundRows = Shortcuts.Select(filter)

            Return foundRows.Length

        End Function


        ''' <summary>
        ''' This function returns the list of shortcuts for a certain category
        ''' </summary>
        ''' <param name="strCategory">The name of the category</param>
        ''' <returns>A list of shortcuts</returns>
        Public Function GetShortcutsByCategory(strType As String,
                                               SCType As Type,
                                               strCategory As String) As List(Of ShortcutBase)

            Dim foundRows() As DataRow
            Dim scList As List(Of ShortcutBase)
            Dim sc As ShortcutBase

            ' First build the proper filter expression
            Dim strFilterType As String = "ShortcutType=" & QuoteValue(strType)

            ' Then the strCategory expression
            Dim strFilterCategory As String = " AND Category=" & QuoteValue(strCategory)

            ' Combine these two filters
            strFilterType += strFilterCategory
            foundRows = Shortcuts.Select(strFilterType, "LastUsage DESC")

            scList = New List(Of ShortcutBase)
            For Each DR As DataRow In foundRows
                Try
                    sc = CreateShortcut(DR, SCType)
                    If sc IsNot Nothing Then scList.Add(sc)
                Catch ex As Exception
                End Try
            Next

            Return scList

        End Function


        ''' <summary>
        ''' Returns the list of most recently used shortcuts
        ''' </summary>
        ''' <param name="count">The count of the most recently used shortcuts</param>
        ''' <returns>A list of shortcuts</returns>
        Public Function GetRecentUsedShortcuts(strType As String,
                                               SCType As Type,
                                               count As Integer) As List(Of ShortcutBase)

            Dim foundRows() As DataRow
            Dim scList As List(Of ShortcutBase)
            Dim sc As ShortcutBase

            ' First build the proper filter expression
            Dim strFilterType As String = "ShortcutType=" & QuoteValue(strType)
            foundRows = Shortcuts.Select(strFilterType, "LastUsage DESC")

            scList = New List(Of ShortcutBase)
            ' A zero or negative count gives an empty list. Rows that fail to convert are skipped
            ' without replacement, so the list can be shorter than count. Example: count 5 with 3
            ' matching rows gives at most 3 shortcuts.
            For iCount As Integer = 0 To count - 1
                If iCount > (foundRows.Length - 1) Then Exit For
                sc = CreateShortcut(foundRows(iCount), SCType)
                If sc IsNot Nothing Then scList.Add(sc)
            Next

            Return scList

        End Function

        ''' <summary>
        ''' Returns the list of most used shortcut in the collection
        ''' </summary>
        ''' <param name="count">Count of the returned shortcuts</param>
        ''' <returns>A list of the most used shortcuts</returns>
        Public Function GetMostUsedShortcuts(strType As String,
                                             SCType As Type,
                                             count As Integer) As List(Of ShortcutBase)

            Dim foundRows() As DataRow
            Dim scList As List(Of ShortcutBase)
            Dim sc As ShortcutBase

            ' First build the proper filter expression
            Dim strFilterType As String = "ShortcutType=" & QuoteValue(strType)
            foundRows = Shortcuts.Select(strFilterType, "Count DESC")

            scList = New List(Of ShortcutBase)
            For iCount As Integer = 0 To count - 1
                If iCount > (foundRows.Length - 1) Then Exit For
                sc = CreateShortcut(foundRows(iCount), SCType)
                If sc IsNot Nothing Then scList.Add(sc)
            Next

            Return scList

        End Function


        ''' <summary>
        ''' Returns the list of all shortcut names
        ''' </summary>
        ''' <param name="strType">The type of the shortcuts</param>
        ''' <returns>A list of shortcut names</returns>
        Public Function GetAllShortcutNames(strType As String,
                                            Optional bIgnoreReadOnly As Boolean = False) As List(Of String)

            Dim foundRows() As DataRow
            Dim foundNames As List(Of String)
            foundRows = Shortcuts.Select("ShortcutType=" & QuoteValue(strType))
            foundNames = New List(Of String)
            For Each DR As DataRow In foundRows
                Try
                    If bIgnoreReadOnly Then
                        ' With bIgnoreReadOnly set, a row whose IsReadOnly cannot be read is left
                        ' out as well.
                        If DR.Field(Of Boolean)("IsReadOnly") Then
                            Continue For
                        End If
                    End If
                    foundNames.Add(DR.Field(Of String)("ShortcutName"))
                Catch ex As Exception
                End Try
            Next
            Return foundNames
        End Function

        ''' <summary>
        ''' Updates a shortcut
        ''' Pass the previous name with the shortcut instance; the stored shortcut gets the values of the instance
        ''' and its usage is counted.
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strName">The name of the shortcut to update</param>
        ''' <param name="SC">The shortcut to update.</param>
        ''' <returns>True if update was successful</returns>
        Public Function UpdateShortcut(strName As String, SC As ShortcutBase) As Boolean

            Dim dr As DataRow()

            dr = Shortcuts.Select("ShortcutName=" & QuoteValue(strName) & " AND ShortcutType=" & QuoteValue(SC.Type))

            ' The row is looked up by the old name and the instance's type, so the type cannot be
            ' changed here. Zero or several matches return False and change nothing.
            If dr.Count() <> 1 Then Return False

            dr(0).SetField("ShortcutName", SC.Name)
            dr(0).SetField("Description", SC.Description)
            dr(0).SetField("Category", SC.Category)
            dr(0).SetField("ShortcutType", SC.Type)
            ' Each update counts as a use: the date becomes now and the count is one more than the
            ' instance's. Example: an instance with Count 4 is stored with Count 5.
            dr(0).SetField("LastUsage", DateTime.Now)
            dr(0).SetField("Count", SC.Count + 1)
            dr(0).SetField("Data", SC.DataToString())
            dr(0).SetField("IsReadOnly", SC.IsReadOnly)
            dr(0).SetField("SourceLocation", SC.SourceLocation)
            ' The source fields come from the instance, so the caller decides whether the row
            ' stays with its source.
            dr(0).SetField("SourceName", SC.SourceName)

            Shortcuts.AcceptChanges()
            UpdateDictionaryEntry(SC.Type, True)

            Return True

        End Function


        ''' <summary>
        ''' Deletes a shortcut
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strName">The name of the shortcut to delete</param>
        ''' <returns>True in case of success</returns>
        Public Function DeleteShortcut(strName As String, strType As String) As Boolean

            Dim foundRows() As DataRow

            foundRows = Shortcuts.Select("ShortcutName=" & QuoteValue(strName) & " AND ShortcutType=" & QuoteValue(strType))

            ' Exactly one match is required, so the same name and type held under several sources
            ' blocks deletion.
            If foundRows.Count() <> 1 Then Return False

            foundRows(0).Delete()
            Shortcuts.AcceptChanges()

            ' Remove the type if it has no shortcuts left
            If ShortcutsCount(strType, False) <= 0 Then
                dctCategories.Remove(strType)
            Else
                UpdateDictionaryEntry(strType, True)
            End If

            Return True

        End Function

        ''' <summary>
        ''' Deletes all shortcuts
        ''' </summary>
        Public Sub DeleteAllShortcuts()
            Shortcuts.Clear()
            Shortcuts.AcceptChanges()

            dctCategories.Clear()
        End Sub

        ''' <summary>
        ''' Resets the date of all shortcuts. Warning: Use with care as this triggers a DataTable.RowChanging event
        ''' </summary>
        Public Sub ResetAllShortcutDates()

            Dim foundRows() As DataRow
            foundRows = Shortcuts.Select
            For Each DR As DataRow In foundRows
                ' DateTime.MinValue sorts last under "LastUsage DESC", so reset shortcuts drop to
                ' the end of the recent lists.
                DR.SetField("LastUsage", DateTime.MinValue)
            Next

            Shortcuts.AcceptChanges()
            ' Marks every known type as modified.
            ResetReadOnly(True)

        End Sub

        ''' <summary>
        ''' Resets the usage count of all shortcuts.
        ''' </summary>
        Public Sub ResetAllShortcutCounters()

            Dim foundRows() As DataRow
            foundRows = Shortcuts.Select
            For Each DR As DataRow In foundRows
                DR.SetField("Count", 0)
            Next

            Shortcuts.AcceptChanges()
            ResetReadOnly(True)

        End Sub
#End Region

#Region "Undo Stack Functions"

        ''' <summary>
        ''' This function creates a shadow copy of the shortcut
        ''' </summary>
        ''' <returns>The shortcut, if it exists in the collection</returns>
        Public Function GetShortcut(strName As String, strType As String, SCType As Type) As ShortcutBase
            Dim foundRows() As DataRow

            foundRows = Shortcuts.Select("ShortcutName=" & QuoteValue(strName) & " AND ShortcutType=" & QuoteValue(strType))
            ' With several matches only the first is used. Any failure while building the instance
            ' returns Nothing.
            If foundRows.Length <= 0 Then Return Nothing

            Try
                Dim sc As ShortcutBase
                sc = CreateNewShortcut(SCType)

                sc.SetValues(foundRows(0).Field(Of String)("ShortcutType"),
                             foundRows(0).Field(Of String)("ShortcutName"),
                             foundRows(0).Field(Of String)("Description"),
                             foundRows(0).Field(Of String)("Category"),
                             foundRows(0).Field(Of Integer)("Count"),
                             foundRows(0).Field(Of DateTime)("LastUsage"),
                             foundRows(0).Field(Of Boolean)("IsReadOnly"),
                             foundRows(0).Field(Of String)("SourceName"),
                             foundRows(0).Field(Of String)("SourceLocation"))

                sc.StringToData(foundRows(0).Field(Of String)("Data"))

                Return sc
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' This function creates a shadow copy of the first shortcut
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strType">The type to search in</param>
        ''' <param name="SCType">The type of the shortcut</param>
        ''' <returns>The first shortcut, if it exists in the collection</returns>
        Public Function GetFirstShortcut(strType As String, SCType As Type) As ShortcutBase

            Dim foundRows() As DataRow
            ' No sort order is given, so this is the first match in table order, not the most
            ' recently used.
            foundRows = Shortcuts.Select("ShortcutType=" & QuoteValue(strType))

            If foundRows.Length <= 0 Then Return Nothing

            Try
                Dim sc As ShortcutBase
                sc = CreateNewShortcut(SCType)
                sc.SetValues(foundRows(0).Field(Of String)("ShortcutType"),
                             foundRows(0).Field(Of String)("ShortcutName"),
                             foundRows(0).Field(Of String)("Description"),
                             foundRows(0).Field(Of String)("Category"),
                             foundRows(0).Field(Of Integer)("Count"),
                             foundRows(0).Field(Of DateTime)("LastUsage"),
                             foundRows(0).Field(Of Boolean)("IsReadOnly"),
                             foundRows(0).Field(Of String)("SourceName"),
                             foundRows(0).Field(Of String)("SourceLocation"))
                sc.StringToData(foundRows(0).Field(Of String)("Data"))

                Return sc

            Catch ex As Exception
                Return Nothing
            End Try


        End Function

        ''' <summary>
        ''' Checks whether a shortcut is read-only
        ''' </summary>
        ''' <param name="strName">The name of the shortcut to check</param>
        ''' <returns>True if it is read only, false otherwise</returns>
        Public Function IsShortcutReadOnly(strName As String, strType As String) As Boolean

            Dim foundRows() As DataRow

            foundRows = Shortcuts.Select("ShortcutName=" & QuoteValue(strName) & " AND ShortcutType=" & QuoteValue(strType))
            ' An unknown shortcut reports False.
            If foundRows.Length <= 0 Then Return False

            Return foundRows(0).Field(Of Boolean)("IsReadOnly")

        End Function

        ''' <summary>
        ''' Checks whether the type of shortcut is modified (scheduled for change)
        ''' </summary>
        ''' <param name="strType">The type to check</param>
        ''' <returns>True if it is modified, false otherwise</returns>
        Public Function IsTypeModified(strType As String) As Boolean

            Try
                ' An unknown type throws, which is caught and reported as True.
                Return dctCategories.Item(strType)
            Catch ex As Exception
                Return True
            End Try

        End Function

#End Region

#Region "Shortcut instances"

        ''' <summary>
        ''' Creates a new shortcut instance based on a type
        ''' 
        ''' When storing values of the shortcut in the shortcut db, we need to store the shortcut definition
        ''' (here, the type of the class which specifies the shortcut), and its data. The possible types are
        ''' derived from the ShortcutBase class (i.e. the base shortcut class). When restoring the shortcut out of
        ''' the shortcut data storage, we need to find out the class type that was used to create this shortcut
        ''' when it was stored.
        ''' 
        ''' As ShortcutBase is an abstract class, we won't be able to create a new instance of a shortcut if we don't
        ''' specify the class type. This is why we use the type to specify the class that is used to create the shortcut.
        ''' Of course, the given type must be derived from ShortcutBase. If this is not the case, or the type has no
        ''' parameterless constructor, the function throws an ArgumentException.
        ''' </summary>
        ''' <param name="scType">The type (derived from ShortcutBase) for the concrete class used to return the shortcut instance.</param>
        ''' <returns>A new instance of a shortcut</returns>
        Private Function CreateNewShortcut(scType As Type) As ShortcutBase

            Dim sc As ShortcutBase = Nothing

            ' The type must derive from ShortcutBase; ShortcutBase itself fails this test.
            If scType.IsSubclassOf(GetType(ShortcutBase)) = False Then
                Throw New System.ArgumentException(String.Format(GET_DATA_ERROR_STRING, scType.Name))
            End If

            ' Find the empty constructor - if none is present, we can't do it
            ' The empty constructor is OK because "sc.SetValues" will fill in the data
            Dim ctors As System.Reflection.ConstructorInfo() = scType.GetConstructors()
            ' GetConstructors returns only public instance constructors, so a type whose
            ' parameterless constructor is not public is rejected.
            For Each ctor As System.Reflection.ConstructorInfo In ctors
                If ctor.GetParameters().Length = 0 Then
                    sc = TryCast(ctor.Invoke(Nothing), ShortcutBase)
                    Exit For
                End If
            Next

            ' No suitable constructor found!!!
            If sc Is Nothing Then
                Throw New System.ArgumentException(String.Format(DUPLICATE_SOURCE_STRING, scType.Name))
            End If

            Return sc

        End Function


#End Region

#Region "Category Handling"

        ''' <summary>
        ''' Gets all the categories for a specified type
        ''' </summary>
        ''' <param name="strType">Shortcut type</param>
        ''' <param name="bIgnoreReadOnly">Whether categories that contain only items with a read-only flag set should be left out</param>
        ''' <returns>Collection of category names</returns>
        Public Function GetCategories(strType As String,
                                      Optional bIgnoreReadOnly As Boolean = False) _
                                     As List(Of String)

            Dim strCat As String = String.Empty
            Dim strFilter As String = "ShortcutType=" & QuoteValue(strType)
            Dim foundRows() As DataRow = Shortcuts.Select(strFilter)
            Dim lstCategories As New List(Of String)

            For Each dtr As DataRow In foundRows
                strCat = dtr.Field(Of String)("Category")
                ' Empty or missing categories are never listed.
                If Not String.IsNullOrEmpty(strCat) AndAlso Not lstCategories.Contains(strCat) Then
                    lstCategories.Add(strCat)
                End If
            Next

            ' A category is kept only if at least one writable shortcut of the type is in it.
            ' Example: A holds two read-only shortcuts, and B holds one read-only and one writable
            ' shortcut; only B is returned.
            If bIgnoreReadOnly Then
                strFilter = strFilter + " AND IsReadOnly=0"

                ' List of all categories to be deleted
                Dim lstDelCats As New List(Of String)

                For Each strCategory As String In lstCategories
                    foundRows = Shortcuts.Select(strFilter + " AND Category=" + QuoteValue(strCategory))
                    If foundRows.Length = 0 Then
                        ' Category with read only flags only, so we define it as read-only
                        ' and will remove it from the list.
                        lstDelCats.Add(strCategory)
                    End If
                Next

                ' Remove all read only categories
                For Each strCategory As String In lstDelCats
                    lstCategories.Remove(strCategory)
                Next
            End If

            ' List.Sort compares the names using the current culture.
            If lstCategories.Count > 0 Then lstCategories.Sort()
            Return lstCategories

        End Function

        ''' <summary>
        ''' Gets the quantity of categories contained in a specified type
        ''' </summary>
        ''' <param name="strType">Shortcut type</param>
        ''' <param name="bIgnoreReadOnly">Whether categories that contain only items with a read-only flag set should be left out</param>
        ''' <returns>Number of categories</returns>
        Public Function GetCategoriesCount(strType As String, Optional bIgnoreReadOnly As Boolean = False) As Integer

            Return GetCategories(strType, bIgnoreReadOnly).Count

        End Function

        ''' <summary>
        ''' Deletes a specified category. Can optionally also delete all shortcuts of that category.
        ''' </summary>
        ''' <param name="strType">Shortcut type</param>
        ''' <param name="strCategory">Category name</param>
        ''' <param name="bIgnoreReadOnly">Whether to delete just the shortcuts with a non-set read-only flag or not. False by default</param>
        ''' <param name="bDeleteShortcuts">Whether to delete the shortcuts of that category or not. False by default</param>
        Public Sub DeleteCategory(strType As String,
                                  strCategory As String,
                                  Optional bIgnoreReadOnly As Boolean = False,
                                  Optional bDeleteShortcuts As Boolean = False)

            If Not bDeleteShortcuts Then
                ' Without deletion, the shortcuts move to an empty category, which GetCategories
                ' does not list. Read-only shortcuts are always skipped here regardless of
                ' bIgnoreReadOnly, so they keep the old category.
                RenameCategory(strType, strCategory, String.Empty, True)
                Return
            End If

            Dim strFilter As String = "Category=" & QuoteValue(strCategory) & " AND ShortcutType=" & QuoteValue(strType)
            If bIgnoreReadOnly Then strFilter += " AND IsReadOnly=0"

            Dim foundRows As DataRow()
            foundRows = Shortcuts.Select(strFilter)
            For Each row As DataRow In foundRows
                row.Delete()
            Next

            Shortcuts.AcceptChanges()
            ' Marks the type as modified even when no row was deleted.
            UpdateDictionaryEntry(strType, True)

        End Sub

        ''' <summary>
        ''' Renames the current category's name with a new name
        ''' <para>======================================================================================</para>
        ''' </summary>
        ''' <param name="strType">Shortcut type</param>
        ''' <param name="strOldCategory">The name of the old category</param>
        ''' <param name="strNewCategory">The new name</param>
        ''' <param name="bIgnoreReadOnly">Whether to skip items with a set read-only flag or not. Default is false</param>
        Public Sub RenameCategory(strType As String,
                                  strOldCategory As String,
                                  strNewCategory As String,
                                  Optional bIgnoreReadOnly As Boolean = False)

            Dim foundRows() As DataRow
            Dim dr As DataRow
            foundRows = Shortcuts.Select("Category=" & QuoteValue(strOldCategory) & " AND ShortcutType=" & QuoteValue(strType))

            For Each dr In foundRows
                If bIgnoreReadOnly Then
                    If dr.Field(Of Boolean)("IsReadOnly") Then
                        Continue For
                    End If
                End If

                ' If strNewCategory is already in use, the renamed rows join that category.
                dr.SetField("Category", strNewCategory)
            Next

            Shortcuts.AcceptChanges()
            ' Marks the type as modified even when no row matched.
            UpdateDictionaryEntry(strType, True)

        End Sub

#End Region

        Partial Public Class StringWriterWithEncoding
            Inherits StringWriter

            Private mod_encoding As System.Text.Encoding

            Public Sub New(encoding As System.Text.Encoding)
                mod_encoding = encoding
            End Sub

            ''' <summary>
            ''' XmlWriter takes the encoding for the XML declaration from the writer's Encoding. A
            ''' plain StringWriter reports UTF-16, so this override lets the declaration name the
            ''' chosen encoding.
            ''' </summary>
            Public Overrides ReadOnly Property Encoding As System.Text.Encoding
                Get
                    Return mod_encoding
                End Get
            End Property

        End Class

    End Class

End Namespace
