' Keeps one workbook's table data in memory and binds it to the tables and single fields placed on
' its sheets. GetCustomData is the shared entry point that most of the other public methods go
' through. It may restore an in-memory snapshot named by the comment of a workbook-level defined
' name, drops data bound to a different workbook, and otherwise creates fresh data. SaveSnapshot
' writes that comment together with a serialized copy, while LoadFromCustomXml and SaveToCustomXml
' carry the data through the workbook's custom XML parts. The remaining methods find, add and
' remove tables and fields at the sheet selection.
Namespace WorkbookData
Friend Module WorkbookDataStore
#Region "Members"

  ''' <summary>
  ''' Name of the workbook-level defined name whose Comment holds the key of the latest snapshot.
  ''' </summary>
  Private ReadOnly DataNameKey As String = StringStore.StringTable.GetString(&H34E30)
  ''' <summary>
  ''' Cached data shared by every method here; it belongs to one workbook at a time and is replaced
  ''' when GetCustomData is called with another.
  ''' </summary>
  Private _customData As Wellalor.RevitAddin.Tables.Data.CustomData = Nothing

  Private _lastSnapshotKey As String
  ''' <summary>
  ''' Snapshot key mapped to the data serialized by SaveToString(True); entries are read back only
  ''' by LoadSnapshot.
  ''' </summary>
  Private _snapshots As Dictionary(Of String, String) = New Dictionary(Of String, String)

#End Region ' Members

#Region "Public Methods"

  Public Function GetCustomData(ByVal workbook As DevExpress.Spreadsheet.IWorkbook) As Wellalor.RevitAddin.Tables.Data.CustomData

    Dim dataName As DevExpress.Spreadsheet.DefinedName
    dataName = workbook.DefinedNames.GetDefinedName(DataNameKey)

    ' A key that differs from the last one written or loaded here means the workbook now names
    ' another snapshot. An unknown key leaves the cache untouched.
    If (dataName IsNot Nothing AndAlso _lastSnapshotKey <> dataName.Comment) Then
      Dim snapshotKey As String = dataName.Comment

      Dim snapshot As Wellalor.RevitAddin.Tables.Data.CustomData = LoadSnapshot(snapshotKey)

      If (snapshot IsNot Nothing) Then

        _customData = snapshot

        _lastSnapshotKey = snapshotKey

        _customData.ConnectWorkbook(workbook)

      End If

    End If

    ' Data bound to another workbook (of an earlier window) is not this workbook's data.
    If (Nothing IsNot _customData) AndAlso _customData.Workbook IsNot workbook Then _customData = Nothing

    ' Existing data is tidied on each call, and sheet-level names that no longer point at a range
    ' are removed. The list is copied first so that Remove does not change the sequence being
    ' enumerated.
    If (Nothing IsNot _customData) Then
      _customData.Cleanup()

      For Each sheet As DevExpress.Spreadsheet.Worksheet In workbook.Worksheets

        Dim emptyNames As IEnumerable(Of DevExpress.Spreadsheet.DefinedName)
        emptyNames = sheet.DefinedNames.Where(Function(name) name.Range Is Nothing)
        emptyNames.ToList().ForEach(Sub(name) sheet.DefinedNames.Remove(name))
      Next
    Else
      _customData = New Wellalor.RevitAddin.Tables.Data.CustomData()
      _customData.ConnectWorkbook(workbook)
    End If

    Return _customData
  End Function

  ''' <summary>
  ''' Also clears every snapshot, but leaves _lastSnapshotKey as it is.
  ''' </summary>
  Public Sub Reset(ByVal workbook As DevExpress.Spreadsheet.IWorkbook)

    _customData = Nothing

    _snapshots = New Dictionary(Of String, String)

  End Sub

  ''' <summary>
  ''' Does nothing until data exists. Otherwise it creates the key-holding defined name on first use
  ''' and stamps it with the new key.
  ''' </summary>
  Public Sub SaveSnapshot(ByVal workbook As DevExpress.Spreadsheet.IWorkbook)

    Dim snapshotKey As String
    Dim dataName As DevExpress.Spreadsheet.DefinedName

    If (Nothing IsNot _customData) Then

      dataName = workbook.DefinedNames.GetDefinedName(DataNameKey)

      If (dataName Is Nothing) Then
        dataName = workbook.DefinedNames.Add(DataNameKey, StringStore.StringTable.GetString(&H34E5E))
      End If
      Dim currentTime As Date
      currentTime = Date.Now
      ' The key is only a time of day, so two saves in the same second share a key, and the later
      ' save replaces the earlier dictionary entry.
      snapshotKey = currentTime.ToLongTimeString()
      dataName.Comment = snapshotKey

      Call StoreSnapshot(snapshotKey, _customData)

      _lastSnapshotKey = snapshotKey
    End If

  End Sub

  ''' <summary>
  ''' Only the first custom XML part is read. With no parts, the cached data stays as it was. Any
  ''' failure is rethrown with the workbook path.
  ''' </summary>
  Public Sub LoadFromCustomXml(ByVal workbook As DevExpress.Spreadsheet.IWorkbook, ByVal uiDocument As Autodesk.Revit.UI.UIDocument)

    Dim xml As String

    Dim data As Wellalor.RevitAddin.Tables.Data.CustomData
    Try
      If (workbook.CustomXmlParts.Count > 0) Then

        xml = workbook.CustomXmlParts.Item(0).CustomXmlPartDocument.InnerXml

        data = Wellalor.RevitAddin.Tables.Data.CustomData.LoadFromString(xml, False)
        data.ConnectWorkbook(workbook)

        _customData = data
      End If
    Catch ex As Exception

      Throw New InvalidOperationException(String.Format(Localization.Messages.LoadErrorFormat(), workbook.Path), ex)

    End Try

  End Sub

  ''' <summary>
  ''' Every existing custom XML part is removed so that the workbook ends up with a single part
  ''' holding the current data. Without data, the workbook is not touched.
  ''' </summary>
  Public Sub SaveToCustomXml(ByVal workbook As DevExpress.Spreadsheet.IWorkbook)

    Try
      If (Nothing IsNot _customData) Then

        workbook.CustomXmlParts.Clear()

        workbook.CustomXmlParts.Add(_customData.SaveToString(False))
      End If
    Catch ex As Exception

      Throw New InvalidOperationException(String.Format(Localization.Messages.SaveErrorFormat(), workbook.Path), ex)

    End Try

  End Sub

  Public Function FindConnectedObject(ByVal workbook As DevExpress.Spreadsheet.IWorkbook, ByVal cell As DevExpress.Spreadsheet.Cell) As Wellalor.RevitAddin.Tables.Data.ConnectedObject
    Dim connected As Wellalor.RevitAddin.Tables.Data.ConnectedObject
    Dim data As Wellalor.RevitAddin.Tables.Data.CustomData
    Dim found As Wellalor.RevitAddin.Tables.Data.ConnectedObject
    ' Going through GetCustomData may restore a snapshot or create empty data before the search
    ' starts.
    data = GetCustomData(workbook)

    ' Returns the first object whose named range contains the cell, or Nothing when no object's
    ' range does.
    For Each connected In data.ConnectedObjects
      Dim range As DevExpress.Spreadsheet.Range = connected.DefinedName.Range

      If Enumerable.Contains(Of DevExpress.Spreadsheet.Cell)(range, cell) Then

        found = connected
        Exit For
      End If
    Next

    FindConnectedObject = found

  End Function

  ''' <summary>
  ''' The table on the sheet that holds the sheet's active cell, else the sheet's first table;
  ''' Nothing when the sheet has no table.
  ''' </summary>
  Public Function GetTable(ByVal sheet As DevExpress.Spreadsheet.Worksheet) As Wellalor.RevitAddin.Tables.Data.Table
    Dim tables As List(Of Wellalor.RevitAddin.Tables.Data.Table) = GetCustomData(sheet.Workbook).GetAllObjectsFromSheet(sheet).OfType(Of Wellalor.RevitAddin.Tables.Data.Table)().ToList()
    Dim active As DevExpress.Spreadsheet.Cell = sheet.Selection(0)
    ' The span runs from the header row down to the lowest of header, last data row and footer.
    ' For example, with header 3, last data row 10 and footer 11, rows 3 to 11 are tested. If both
    ' other indexes lie above the header, only the header row is tested.
    Dim found As Wellalor.RevitAddin.Tables.Data.Table = tables.FirstOrDefault(Function(t) t.DefinedName IsNot Nothing AndAlso t.Worksheet.Range.FromLTRB(t.LeftColumnIndex, t.HeaderRowIndex, t.RightColumnIndex, Math.Max(t.HeaderRowIndex, Math.Max(t.DataLastRowIndex, t.FooterRowIndex))).IsIntersecting(active))
    Return If(found, tables.FirstOrDefault())
  End Function

  ''' <summary> The column of GetTable(sheet) under the sheet's active cell, or Nothing. </summary>
  Public Function GetTableColumn(ByVal sheet As DevExpress.Spreadsheet.Worksheet) As Wellalor.RevitAddin.Tables.Data.TableColumn
    Dim table As Wellalor.RevitAddin.Tables.Data.Table = GetTable(sheet)
    If table Is Nothing Then Return Nothing
    Dim columnIndex As Integer = sheet.Selection.LeftColumnIndex
    Return table.Columns.FirstOrDefault(Function(c) c.Visible AndAlso c.GetColumnIndex() = columnIndex)
  End Function

  ''' <summary>
  ''' Sheet column indexes of the selection that belong to columns of GetTable(sheet); with
  ''' onlyVisible, hidden sheet columns are left out. Empty when the sheet has no table.
  ''' </summary>
  Public Function GetSelectedColumns(ByVal sheet As DevExpress.Spreadsheet.Worksheet, ByVal onlyVisible As Boolean) As List(Of Integer)
    Dim result As New List(Of Integer)
    Dim table As Wellalor.RevitAddin.Tables.Data.Table = GetTable(sheet)
    If table Is Nothing Then Return result
    ' Table columns that are not Visible are always excluded; onlyVisible applies only to the
    ' sheet's own column visibility. For example, with selection columns 2 to 5, visible table
    ' columns 2, 3 and 4, sheet column 3 hidden and onlyVisible set, the result is 2 and 4.
    Dim tableColumns As List(Of Integer) = table.Columns.Where(Function(c) c.Visible).Select(Function(c) c.GetColumnIndex()).ToList()
    For index As Integer = sheet.Selection.LeftColumnIndex To sheet.Selection.RightColumnIndex
      If tableColumns.Contains(index) AndAlso (Not onlyVisible OrElse sheet.Columns(index).Visible) Then
        result.Add(index)
      End If
    Next
    Return result
  End Function

  ''' <summary> Takes every table and single field off the sheet and clears its cells. </summary>
  Public Sub ClearWorksheet(ByVal sheet As DevExpress.Spreadsheet.Worksheet)
    ' ToList takes a copy because RemoveObject removes each object from ConnectedObjects while
    ' this loop runs.
    For Each connected As Wellalor.RevitAddin.Tables.Data.ConnectedObject In GetCustomData(sheet.Workbook).GetAllObjectsFromSheet(sheet).ToList()
      RemoveObject(sheet, connected)
    Next
    sheet.Clear(sheet.GetUsedRange())
  End Sub

  ''' <summary> Takes the table or single field off the sheet and out of the workbook's data. </summary>
  Public Sub RemoveObject(ByVal sheet As DevExpress.Spreadsheet.Worksheet, ByVal connected As Wellalor.RevitAddin.Tables.Data.ConnectedObject)
    ' The object is unbound from the workbook before it is dropped from the data's list.
    connected.DisconnectWorkbook(sheet.Workbook)
    GetCustomData(sheet.Workbook).ConnectedObjects.Remove(connected)
  End Sub

  ''' <summary>
  ''' Places the table on the sheet with its header row at the active cell, binds it to the
  ''' workbook's data and loads its rows.
  ''' </summary>
  Public Sub AddTable(ByVal sheet As DevExpress.Spreadsheet.Worksheet, ByVal table As Wellalor.RevitAddin.Tables.Data.Table)
    ' A table is not written over another table or field: it then goes to a new sheet.
    If FindConnectedObject(sheet.Workbook, sheet.Selection(0)) IsNot Nothing Then
      ' The new sheet is made active, and the placement below uses its selection.
      sheet = sheet.Workbook.Worksheets.Add()
      sheet.Workbook.Worksheets.ActiveWorksheet = sheet
    End If
    Dim top As Integer = sheet.Selection.TopRowIndex
    Dim left As Integer = sheet.Selection.LeftColumnIndex
    ' The header spans one cell per visible column, and at least one cell. For example, an active
    ' cell at column 4, row 2 with three visible columns gives columns 4 to 6 on row 2.
    Dim width As Integer = Math.Max(1, table.Columns.Where(Function(c) c.Visible).Count())
    Dim data As Wellalor.RevitAddin.Tables.Data.CustomData = GetCustomData(sheet.Workbook)
    table.ConnectDefinedName(sheet, sheet.Range.FromLTRB(left, top, left + width - 1, top))
    data.ConnectedObjects.Add(table)
    table.LoadData()
  End Sub

  ''' <summary> Places the single field on the sheet's active cell and shows its value there. </summary>
  Public Sub AddSingleField(ByVal sheet As DevExpress.Spreadsheet.Worksheet, ByVal field As Wellalor.RevitAddin.Tables.Data.SingleField)
    ' Only the top-left cell of the selection is used, even when several cells are selected.
    Dim cell As DevExpress.Spreadsheet.Range = sheet.Range.FromLTRB(sheet.Selection.LeftColumnIndex, sheet.Selection.TopRowIndex, sheet.Selection.LeftColumnIndex, sheet.Selection.TopRowIndex)
    field.ConnectDefinedName(sheet, cell)
    GetCustomData(sheet.Workbook).ConnectedObjects.Add(field)
    field.LoadData()
  End Sub

#End Region ' Public Methods

#Region "Private Methods"

  Private Sub StoreSnapshot(ByVal snapshotKey As String, ByVal data As Wellalor.RevitAddin.Tables.Data.CustomData)
    Dim serialized As String
    ' Snapshots use SaveToString(True), while the custom XML part uses False. LoadSnapshot reads
    ' them back with the matching True.
    serialized = data.SaveToString(True)

    _snapshots(snapshotKey) = serialized
  End Sub

  Private Function LoadSnapshot(ByVal snapshotKey As String) As Wellalor.RevitAddin.Tables.Data.CustomData

    Dim data As Wellalor.RevitAddin.Tables.Data.CustomData

    ' An unknown key yields Nothing, and GetCustomData then keeps its current data.
    If (_snapshots.ContainsKey(snapshotKey)) Then
      data = Wellalor.RevitAddin.Tables.Data.CustomData.LoadFromString(_snapshots.Item(snapshotKey), True)
    Else
      data = Nothing
    End If

    LoadSnapshot = data

  End Function

  ''' <summary>
  ''' Returns one more than the highest number found in matching defined names. For example, matches
  ''' numbered 1 and 4 give 5, and no match gives 1. The pattern's first group holds the number.
  ''' </summary>
  Private Function GetNextName(ByVal workbook As DevExpress.Spreadsheet.IWorkbook, ByVal fieldType As Type) As String
    Dim highest As Integer
    Dim match As System.Text.RegularExpressions.Match
    highest = 0
    For Each definedName As DevExpress.Spreadsheet.DefinedName In workbook.DefinedNames
      match = System.Text.RegularExpressions.Regex.Match(definedName.Name, String.Format(StringStore.StringTable.GetString(98), fieldType.Name), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

      If (match.Success) Then

        highest = Math.Max(highest, Integer.Parse(match.Groups(1).Value))
      End If
    Next

    Return String.Format(StringStore.StringTable.GetString(&H7E), fieldType.Name, highest + 1)

  End Function

  Private Function AddSingleFieldName(ByVal workbook As DevExpress.Spreadsheet.IWorkbook, ByVal fieldType As Type, ByVal range As DevExpress.Spreadsheet.Range) As DevExpress.Spreadsheet.DefinedName
    ' The reference is absolute in both row and column and includes the sheet name, so the name
    ' stays tied to that exact cell range.
    Return workbook.DefinedNames.Add(GetNextName(workbook, GetType(Wellalor.RevitAddin.Tables.Data.SingleField)), range.GetReferenceA1(DevExpress.Spreadsheet.ReferenceElement.ColumnAbsolute Or DevExpress.Spreadsheet.ReferenceElement.RowAbsolute Or DevExpress.Spreadsheet.ReferenceElement.IncludeSheetName))
  End Function

#End Region ' Private Methods

End Module
End Namespace
