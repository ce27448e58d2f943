' Ribbon button handlers on the main form that act on the spreadsheet control sscMain and on the
' tables that WorkbookData.WorkbookDataStore keeps for each worksheet. They build a Revit levels
' table, copy a fixed range reference to the clipboard, refresh connected data and rebind a chart
' to it, open the table editor, reset the document's custom XML, lay out browser organization
' data, and raise a test exception. Most handlers wrap their changes in BeginUpdate/EndUpdate,
' with EndUpdate in a Finally block, so the control resumes updating even when a step throws.
Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Charts
Imports DevExpress.XtraBars
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


    ''' <summary>
    ''' Collects level elements and gives the table three built-in parameter columns.
    ''' CreationFactory lays the table out, then the table is grouped by its first two columns and
    ''' the third column is summed. Finally the table is stored against the active sheet.
    ''' </summary>
    Private Sub bThingList_ItemClick(sender As Object, e As ItemClickEventArgs)
        Dim sheet As Worksheet
        sheet = Me.sscMain.ActiveWorksheet
        sscMain.BeginUpdate()
        Try
            Dim collection As ElementCollection = ElementCollection.Create(BuiltInCategory.OST_Levels, False)
            Dim table As Wellalor.RevitAddin.Tables.Data.Table
            Dim columns As List(Of ObjectAttribute)
            columns = New List(Of ObjectAttribute)()
            columns.Add(InternParameter.Create(CType(-1002050, BuiltInParameter), ParameterType.FamilyType, _
                AttributeSource.Element, False))
            columns.Add(InternParameter.Create(CType(-1007111, BuiltInParameter), ParameterType.YesNo, _
                AttributeSource.Element, False))
            columns.Add(InternParameter.Create(CType(-1012806, BuiltInParameter), ParameterType.Volume, _
                AttributeSource.Element, False))
            table = New Wellalor.RevitAddin.Tables.Data.Table(columns, collection, False)
            CreationFactory.CreateBasicTable(table, False)
            ' Grouping follows insertion order, so column 0 is the outer level and column 1 the
            ' inner one; only the inner level gets an explicit sort order.
            table.SortGroupColumns.Add(New SortGroupColumn(table.Columns(0)))
            table.SortGroupColumns.Add(New SortGroupColumn(table.Columns(1)))
            table.SortGroupColumns.Last().SortOrder = CType(2, SortingOrder)
            ' The sum on the third column is what the grand total row enabled below shows.
            table.Columns(2).CalculationType = CalculationType.Sum
            table.ShowGrandTotal = True
            table.ShowGrandTotalCount = True
            WorkbookData.WorkbookDataStore.AddTable(sheet, table)
        Finally
            sscMain.EndUpdate()
        End Try
    End Sub

    Private Sub bGetReference_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Dim range As DevExpress.Spreadsheet.Range
        Dim reference As String
        Dim activeSheet As Worksheet
        activeSheet = Me.sscMain.ActiveWorksheet
        ' Left column 0, top row 0, right column 2 and bottom row 7 give cells A1:C8, and the
        ' copied reference is prefixed with the active sheet's name.
        range = activeSheet.Range.FromLTRB(0, 0, 2, 7)
        reference = range.GetReferenceA1(ReferenceElement.IncludeSheetName)

        Clipboard.SetText(reference)
    End Sub

    Private Sub bCreateChart_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Me.sscMain.BeginUpdate()
        Try
            ' The first pass refreshes every connected object in the document inside its own
            ' update block, before the active sheet's table is refreshed and charted.
            For Each connection As ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(Me.sscMain.Document).ConnectedObjects
                connection.RefreshData(False)
            Next connection
        Finally
            Me.sscMain.EndUpdate()
        End Try

        Me.sscMain.BeginUpdate()

        Try
            Dim activeSheet As Worksheet = Me.sscMain.ActiveWorksheet
            Dim column, firstRow, headerRow, lastRow As Integer
            Dim dsRange As DevExpress.Spreadsheet.Range
            Dim chart As Chart
            Dim table As Wellalor.RevitAddin.Tables.Data.Table
            table = WorkbookData.WorkbookDataStore.GetTable(activeSheet)
            ' Leaves when the sheet has no table or its defined name fails validation; the Finally
            ' block still ends the update.
            If table Is Nothing OrElse Not table.ValidateDefinedName(activeSheet.Workbook) Then
                Exit Sub
            End If
            ' The refresh runs through the progress helper with this form as its owner.
            Utils.Helpers.RunWithProgress(New Action(Sub() table.RefreshData(False)), Me)
            column = table.Columns(0).GetColumnIndex()
            firstRow = table.DataFirstRowIndex
            lastRow = table.DataLastRowIndex
            headerRow = table.HeaderRowIndex
            ' Makes the first two header cells bold and italic, since these cells label the two
            ' columns that feed the chart.
            activeSheet.Cells(headerRow, column).Font.Bold = True
            activeSheet(headerRow, column).Font.Italic = True
            activeSheet.Cells(headerRow, column + 1).Font.Bold = True
            activeSheet.Cells(headerRow, column + 1).Font.Italic = True
            ' The data range covers the first table column and the one to its right, from the
            ' first to the last data row, and excludes the header.
            dsRange = activeSheet.Range.FromLTRB(column, firstRow, column + 1, lastRow)
            ' The sheet must already hold at least one chart; the first one is rebound to the data
            ' range.
            chart = activeSheet.Charts(0)
            chart.SelectData(dsRange)
            ' Column offset 1 sorts on the range's second column, and False makes the sort
            ' descending.
            activeSheet.Sort(dsRange, 1, False)
        Finally
            Me.sscMain.EndUpdate()
        End Try
    End Sub

    Private Sub bOpenTableEdit_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim sheet As Worksheet
        sheet = Me.sscMain.ActiveWorksheet

        Dim table As Wellalor.RevitAddin.Tables.Data.Table
        table = CType(WorkbookData.WorkbookDataStore.GetTable(sheet), Wellalor.RevitAddin.Tables.Data.Table)
        ' With no table on the sheet, a levels table is created and then read back from the store,
        ' so the dialog gets the newly registered table.
        If table Is Nothing Then
            Me.sscMain.BeginUpdate()
            Try
                CreationFactory.CreateLevels(sheet)
                table = CType(WorkbookData.WorkbookDataStore.GetTable(sheet), Wellalor.RevitAddin.Tables.Data.Table)
            Finally
                Me.sscMain.EndUpdate()
            End Try
        End If

        ' Using disposes the dialog once ShowDialog returns, whatever the result.
        Using dialog As TableEditDialog = New TableEditDialog(table, Nothing)
            Dim caption As String = dialog.Text
            dialog.Text = String.Format("{0}", caption)
            If dialog.ShowDialog() = DialogResult.OK Then
            End If
        End Using
    End Sub

    Private Sub BarButtonItem5_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Me.sscMain.BeginUpdate()
        ' Clearing first leaves the document with exactly one custom XML part, the empty settings
        ' element.
        Me.sscMain.Document.CustomXmlParts.Clear()
        Me.sscMain.Document.CustomXmlParts.Add("<settings />")
        Me.sscMain.EndUpdate()
    End Sub

    Private Sub BarButtonItem6_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim sheet As Worksheet
        sheet = Me.sscMain.ActiveWorksheet
        Me.sscMain.BeginUpdate()
        Try
            ' The Revit document m_Doc supplies the data, and the active sheet receives the
            ' result.
            CreationFactory.CreateBrowserOrganization(CType(0, BrowserOrganizationType), sheet, Me.m_Doc)
        Finally
            Me.sscMain.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The item's AccessibleName is appended to the message so the handled exception shows which
    ''' ribbon item raised it.
    ''' </summary>
    Private Sub TestException(sender As Object, e As ItemClickEventArgs)
        Try
            ' Throws and catches in place so the exception passes through
            ' Helpers.HandleException.
            Throw New Wellalor.RevitAddin.Tables.Exceptions.ApplicationException("Caption" & e.Item.AccessibleName)
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

End Class
End Namespace
