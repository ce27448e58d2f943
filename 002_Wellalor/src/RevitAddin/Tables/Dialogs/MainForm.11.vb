' Ribbon and menu handlers for the main spreadsheet form, built around the tables that
' WorkbookData.WorkbookDataStore attaches to worksheets. CompareSimple pairs the active sheet's
' table with the table on the first other worksheet. It matches the tables' columns by header text
' and their rows by key value, then flags rows that differ or exist on one side only. The other
' handlers reload the data of connected objects, save or apply shortcut tables through
' m_shortcutManager, and copy a column's bound attribute. Each handler looks up its table, column
' or object data in the store, keyed by the active worksheet or by the document.
Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet
Imports System.Linq
Imports System.ComponentModel
Imports DevExpress.XtraSpreadsheet.Commands
Imports Wellalor.RevitAddin.Tables.Data
Imports DevExpress.XtraEditors
Imports System.Drawing.Imaging
Imports DevExpress.XtraSpreadsheet
Imports System.Windows.Forms
Imports DevExpress.Utils.Menu

Namespace Wellalor.RevitAddin.Tables.Dialogs


    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm


        ''' <summary>
        ''' Runs in three passes: build column mappings, index the comparing rows by key, then walk
        ''' the active rows. Rows whose mapped values differ are flagged True on both sheets. Rows
        ''' whose key exists on only one sheet are flagged False on their own sheet.
        ''' </summary>
        Private Sub CompareSimple(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiDCompareSimple.ItemClick
            Dim mainSheet As Worksheet = sscMain.ActiveWorksheet
            Dim mainTable As Wellalor.RevitAddin.Tables.Data.Table = WorkbookData.WorkbookDataStore.GetTable(mainSheet)
            ' The comparing sheet is the first other worksheet in document order. If the document
            ' has only one worksheet, compSheet stays Nothing and the "no tables" message is
            ' shown.
            Dim compSheet As Worksheet = sscMain.Document.Worksheets.FirstOrDefault(Function(ws) ws IsNot mainSheet)
            Dim compTable As Wellalor.RevitAddin.Tables.Data.Table = Nothing
            If compSheet IsNot Nothing Then
                compTable = WorkbookData.WorkbookDataStore.GetTable(compSheet)
            End If
            If mainTable Is Nothing OrElse compTable Is Nothing Then
                XtraMessageBox.Show(My.Resources.MsgNoTablesToCompare, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim mappings As New List(Of CompTableMapping)
            For Each column As Wellalor.RevitAddin.Tables.Data.TableColumn In mainTable.Columns
                ' Key columns identify rows rather than being compared, and hidden columns are
                ' ignored, so neither kind enters the mappings.
                If Not (column.IsKey Or Not column.Visible) Then
                    ' Columns are paired by header text, not position, so the two tables may order
                    ' their columns differently.
                    Dim matchingColumn As Wellalor.RevitAddin.Tables.Data.TableColumn = compTable.Columns.FirstOrDefault(Function(c) c.HeaderText = column.HeaderText)
                    If matchingColumn IsNot Nothing Then
                        ' Each mapping holds one column index per sheet, so GetRowValues can read
                        ' the same logical column from both tables.
                        mappings.Add(New CompTableMapping With {.ActiveTableColumnIndex = column.GetColumnIndex(), .ComparingTableColumnIndex = matchingColumn.GetColumnIndex()})
                    End If
                End If
            Next
            If mappings.Count = 0 Then
                XtraMessageBox.Show(My.Resources.MsgNoCommonColumns, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim mainRange As DevExpress.Spreadsheet.Range = mainTable.DefinedName.Range
            Dim compRange As DevExpress.Spreadsheet.Range = compTable.DefinedName.Range
            Dim compItems As New Dictionary(Of String, ComparingItem)
            Dim compKeyColumn As Integer = compTable.GetKeyColumn().GetColumnIndex()
            ' TopRowIndex + 1 skips the header row of the defined range. For example, a range over
            ' rows 0 to 10 yields data rows 1 to 10.
            For compRow As Integer = compRange.TopRowIndex + 1 To compRange.BottomRowIndex
                Dim key As String = compSheet(compRow, compKeyColumn).Value.ToString()
                ' Rows with an empty key cannot be matched and are skipped on both sides. A
                ' repeated key keeps its first row, as on the active side.
                If String.IsNullOrEmpty(key) OrElse compItems.ContainsKey(key) Then Continue For
                ' The last argument is False for the comparing sheet and True for the active
                ' sheet. Only the resulting strings are compared, never individual cells.
                Dim values As String = CompareFunctions.GetRowValues(compSheet, compRow, mappings, False)
                compItems.Add(key, New ComparingItem With {.RowIndex = compRow, .CompareString = values})
            Next
            If compItems.Count = 0 Then
                XtraMessageBox.Show(My.Resources.MsgNoRowsToCompare, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim mainLeftColumn As Integer = mainRange.LeftColumnIndex
            Dim mainRightColumn As Integer = mainRange.RightColumnIndex
            Dim compLeftColumn As Integer = compRange.LeftColumnIndex
            Dim compRightColumn As Integer = compRange.RightColumnIndex
            Dim mainKeyColumn As Integer = mainTable.GetKeyColumn().GetColumnIndex()
            Dim foundKeys As New List(Of String)
            Try
                ' BeginUpdate sits inside the Try so that the Finally always pairs it with
                ' EndUpdate, even if marking throws.
                sscMain.BeginUpdate()
                For mainRow As Integer = mainRange.TopRowIndex + 1 To mainRange.BottomRowIndex
                    ' A repeated key on the active side is found only once, because the match
                    ' removes it below. For example, if rows 3 and 7 both have key "A", row 3 is
                    ' compared and row 7 is flagged as unmatched.
                    Dim key As String = mainSheet(mainRow, mainKeyColumn).Value.ToString()
                    If String.IsNullOrEmpty(key) Then Continue For
                    If compItems.ContainsKey(key) Then
                        foundKeys.Add(key)
                        Dim item As ComparingItem = compItems(key)
                        Dim values As String = CompareFunctions.GetRowValues(mainSheet, mainRow, mappings, True)
                        ' String.Compare here is culture-sensitive and case-sensitive, so values
                        ' differing only in letter case count as a change.
                        If String.Compare(values, item.CompareString) <> 0 Then
                            CompareFunctions.MarkRow(mainSheet, True, mainRow, mainLeftColumn, mainRightColumn)
                            CompareFunctions.MarkRow(compSheet, True, item.RowIndex, compLeftColumn, compRightColumn)
                        End If
                        ' Removing the matched key means compItems ends up holding only the
                        ' comparing rows that have no partner.
                        compItems.Remove(key)
                    Else
                        CompareFunctions.MarkRow(mainSheet, False, mainRow, mainLeftColumn, mainRightColumn)
                    End If
                Next
                ' Every entry left here has a key that never appeared on the active sheet, so its
                ' row is flagged False on the comparing sheet.
                For Each pair As KeyValuePair(Of String, ComparingItem) In compItems
                    CompareFunctions.MarkRow(compSheet, False, pair.Value.RowIndex, compLeftColumn, compRightColumn)
                Next
            Finally
                sscMain.EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Reloads only the connected objects placed on the active sheet, batching the spreadsheet
        ''' redraw around the load.
        ''' </summary>
        Private Sub RefreshActiveSheet(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Dim sheet As Worksheet = sscMain.ActiveWorksheet
            sscMain.BeginUpdate()
            Try
                LoadSheetObjects()
            Finally
                sscMain.EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Forwards the click to the ribbon command behind SpreadsheetCommandBarButtonItem209.
        ''' </summary>
        Private Sub PerformSheetCommand(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Dim sheet As Worksheet = sscMain.ActiveWorksheet
            SpreadsheetCommandBarButtonItem209.PerformClick()
        End Sub

        ''' <summary>
        ''' Does nothing when the active sheet has no table. Otherwise it shows the table name, then
        ''' one message box per selected object.
        ''' </summary>
        Private Sub ShowSelectedObjects(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Dim sheet As Worksheet = sscMain.ActiveWorksheet
            Dim table As Wellalor.RevitAddin.Tables.Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)
            If table IsNot Nothing Then
                MsgBox(table.Name)
                Dim objects As List(Of Object) = table.GetSelectedObjects(False, False)
                For Each obj As Object In objects
                    MessageBox.Show(obj.ToString())
                Next
            End If
        End Sub

        Private Sub ShowSelectedObjectList(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Dim table As Wellalor.RevitAddin.Tables.Data.Table = WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet)
            ' The strings of all selected objects are joined with no separator into a single
            ' message.
            Dim objects As List(Of Object) = table.GetSelectedObjects(False, True)
            MsgBox("" & String.Join("", objects.Select(Function(obj) obj.ToString()).ToArray()))
        End Sub

        Private Sub UpdateState()
        End Sub

        ''' <summary>
        ''' The clicked bar item's Tag carries the ShortcutTable. Applying it stores the shortcut
        ''' under its name and, when it holds a table, attaches that table to the active worksheet.
        ''' Any exception goes to HandleException.
        ''' </summary>
        Private Sub ApplyShortcut(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Try
                Dim item As DevExpress.XtraBars.BarItem = e.Item
                If item IsNot Nothing Then
                    Dim shortcut As ShortcutTable = TryCast(item.Tag, ShortcutTable)
                    m_shortcutManager.UpdateShortcut(shortcut.Name, shortcut)
                    If shortcut.Table IsNot Nothing Then
                        WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, shortcut.Table)
                    End If
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' UpdateFormatFromSheet is called before saving. The shortcut name defaults to the table
        ''' caption, and the category is empty. The manager keeps the shortcut only if NewShortcut
        ''' returns True.
        ''' </summary>
        Private Sub SaveShortcut(sender As Object, e As EventArgs)
            Try
                Dim shortcut As New ShortcutTable
                shortcut.Table = WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet)
                shortcut.Table.UpdateFormatFromSheet()
                shortcut.Name = shortcut.Table.Caption
                shortcut.Category = ""
                If ShortCutDevExpressUI.DialogEditShortcut.NewShortcut(m_shortcutManager, shortcut, shortcut.Name, "", Me, True, Nothing, Nothing) Then
                    m_shortcutManager.UpdateShortcut(shortcut.Name, shortcut)
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Sub ShortcutMenuOpening(sender As Object, e As System.ComponentModel.CancelEventArgs)
            ' The save entries are enabled only when the active worksheet has a table to save.
            m_shortcutContextMenu.EnableSaveShortcuts(Not (WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet) Is Nothing))
        End Sub

        ''' <summary>
        ''' Nothing is copied when the current selection maps to no column or the column has no
        ''' bound attribute.
        ''' </summary>
        Private Sub CopyColumnAttribute(sender As Object, e As EventArgs)
            Dim column As Wellalor.RevitAddin.Tables.Data.TableColumn = WorkbookData.WorkbookDataStore.GetTableColumn(sscMain.ActiveWorksheet)
            If column IsNot Nothing Then
                Dim objectAttribute As Wellalor.RevitAddin.Tables.Data.ObjectAttribute = column.BoundAttribute
                If objectAttribute IsNot Nothing Then
                    My.Computer.Clipboard.SetText(objectAttribute.ToString())
                End If
            End If
        End Sub

        Private Sub OpenHelp(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Try
                ' Any exception thrown while starting the process is passed to HandleException
                ' instead of propagating.
                Process.Start("")
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Shared Function HasType(element As Element) As Boolean
            ' Returns True when the element has a type element, meaning its type id is not
            ' InvalidElementId.
            Return element.GetTypeId() <> ElementId.InvalidElementId
        End Function

        Private Sub LoadSheetObjects()
            ' Limited to objects on the active worksheet. LoadAllObjects below covers every
            ' connected object in the document.
            For Each obj As Wellalor.RevitAddin.Tables.Data.ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(sscMain.Document).GetAllObjectsFromSheet(sscMain.ActiveWorksheet)
                obj.LoadData()
            Next
        End Sub

        Private Sub LoadAllObjects()
            ' Iterates over all ConnectedObjects in the document's custom data, whichever sheet
            ' they are on.
            For Each obj As Wellalor.RevitAddin.Tables.Data.ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(sscMain.Document).ConnectedObjects
                obj.LoadData()
            Next
        End Sub

    End Class

End Namespace
