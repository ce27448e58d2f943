Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Dialogs

''' <summary> Schedule import, special lists, reports, element creation and type dialogs, on the sample model. </summary>
Public Class ListsAndReportsTests

    ''' <summary> The active sheet's used rows, each as its first columns' texts joined by "|". </summary>
    Private Shared Function Rows(form As MainForm, columns As Integer) As String()
        ' Reads the active sheet's used range from its top row, each row cut to the given number
        ' of columns from its left edge and joined by DisplayText, so numbers appear as formatted.
        Dim ws As DevExpress.Spreadsheet.Worksheet = Sheet(form)
        Dim used As DevExpress.Spreadsheet.Range = ws.GetUsedRange()
        Return Enumerable.Range(used.TopRowIndex, used.RowCount).Select(Function(r) String.Join("|", Enumerable.Range(used.LeftColumnIndex, columns).Select(Function(c) ws(r, c).DisplayText))).ToArray()
    End Function

    ''' <summary> Puts the next list on a new sheet of its own. </summary>
    Private Shared Sub NewSheet(form As MainForm)
        Dim control As DevExpress.XtraSpreadsheet.SpreadsheetControl = Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain")
        ' The new worksheet is made active, so the next list has an empty used range to itself and
        ' Rows and the store see that list alone.
        control.ActiveWorksheet = control.Document.Worksheets.Add()
    End Sub

    ''' <summary> Element dialog: notes its rows' names, then picks the named row with OK (or cancels). </summary>
    Private Shared Function Pick(name As String, Optional rows As List(Of String) = Nothing) As IDisposable
        Return Answer(Of SimpleElementDialog)(Sub(d)
                                                  ' GridView1 is used late-bound as Object; its rows
                                                  ' and their Element members are resolved at run
                                                  ' time.
                                                  Dim view As Object = Member(Of Object)(d, "GridView1")
                                                  For i As Integer = 0 To view.RowCount - 1
                                                      rows?.Add(view.GetRow(i).Element.Name)
                                                      ' All rows are visited; a later matching row takes
                                                      ' the focus from an earlier one.
                                                      If view.GetRow(i).Element.Name = name Then view.FocusedRowHandle = i
                                                  Next
                                                  ' With a list given, the call only records the names
                                                  ' and cancels; without one, the focused row is
                                                  ' chosen with OK.
                                                  d.DialogResult = If(rows Is Nothing, DialogResult.OK, DialogResult.Cancel)
                                              End Sub)
    End Function

    <Fact>
    Public Sub ImportScheduleShowsTheScheduleRowsFilteredAndSorted()
        Using form As MainForm = OpenMainForm(), dialogs As IDisposable = Pick("Wall Schedule")
            Click(form, "bbiImportSchedules")
            ' Below the header only W1, W2 and W4 come back, in that order: the rows as the
            ' schedule filters and sorts them.
            Assert.Equal({"Mark|Type|Fire Rating", "W1|Generic 150|F90", "W2|Lining 90|F30", "W4|Generic 150|F90"}, Rows(form, 3))
        End Using
    End Sub

    <Fact>
    Public Sub DebugPageImportTestPutsTheScheduleOnTheSheetWithOneStyleForAllRows()
        Using form As MainForm = OpenMainForm(), dialogs As IDisposable = Pick("Wall Schedule")
            Click(form, "bbiImportScheduleTest")
            ' The table bound to the active sheet, read from the add-in's workbook store.
            Dim table As Table = CType(Store("GetTable", Sheet(form)), Table)
            Assert.Equal("W1|Generic 150|F90", Rows(form, 3)(1))
            Assert.Equal({"AddToAlternateRowStyle", "AddToAlternateRowStyle"}, {table.FormatOptions.OddRowStyle.StyleName, table.FormatOptions.EvenRowStyle.StyleName})
        End Using
    End Sub

    <Fact>
    Public Sub ScheduleFieldsFiltersAndSortsMapOntoTheTable()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Utils.MyRegistry.ActiveUIDocument.Document
            ' Element 53 is the sample model's schedule. The transaction is disposed without
            ' Commit, so Revit rolls its changes back afterwards.
            Dim schedule As ViewSchedule = CType(doc.GetElement(New ElementId(53)), ViewSchedule)
            Dim messages As String = Nothing
            Dim table As Table
            Using t As New Transaction(doc, "filters")
                t.Start()
                schedule.Definition.ClearFilters()
                ' NotContains on field 1 maps to a Contains filter with Inverted set; the
                ' GreaterThan on field 0, against an element id, is one of the two warnings.
                schedule.Definition.AddFilter(New ScheduleFilter(New ScheduleFieldId(1), ScheduleFilterType.NotContains, "9"))
                schedule.Definition.AddFilter(New ScheduleFilter(New ScheduleFieldId(0), ScheduleFilterType.GreaterThan, New ElementId(3)))
                ' A material field, a kind with no matching attribute, gives the other warning.
                schedule.Definition.AddField(ScheduleFieldType.Material, New ElementId(5))
                ' Create runs while the transaction is open, so it sees the added filters and
                ' field; messages is filled by reference.
                table = ViewScheduleUtils.Create(schedule, messages)
            End Using

            ' Type fields read the element's type; a field kind with no attribute and an element filter other than Equal are dropped with a warning.
            Assert.Equal(New AttributeSource() {AttributeSource.Element, AttributeSource.TypeElement, AttributeSource.Element}, table.Columns.Where(Function(c) Not c.IsKey).Select(Function(c) c.BoundAttribute.Source).ToArray())
            ' Warnings are separated by line feeds; empty entries are dropped so a trailing line
            ' feed doesn't count.
            Assert.Equal(2, messages.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
            Dim filter As AttributeFilter = Assert.Single(table.Datasource.AttributeFilters)
            Assert.Equal((AttributeFilterType.Contains, True, "9"), (filter.FilterType, filter.Inverted, CStr(filter.CheckValue)))
            ' The rows are the schedule's own (its "begins with F" filter is back after the roll-back) that pass the mapped filter too.
            Assert.Equal({22, 25}, table.Datasource.GetData().Cast(Of Element)().Select(Function(e) e.Id.IntegerValue).OrderBy(Function(i) i))
            Dim sort As SortGroupColumn = Assert.Single(table.SortGroupColumns)
            Assert.Equal((SortingOrder.Ascending, table.Columns(0).ID), (sort.SortOrder, sort.ColumnID))
        End Using
    End Sub

    <Fact>
    Public Sub SpecialListsPutTheModelsElementsOfTheirKindOnTheSheet()
        ' Item name to the names expected under the header, in sheet order; only the first column
        ' is read and Skip(1) drops the header.
        Dim lists As New Dictionary(Of String, String()) From {
            {"bbiSLSheets", {"Ground Floor"}}, {"bbiSLMaterials", {"Concrete", "Brick"}}, {"bbiSLFillPatterns", {"Solid fill"}}, {"bbiSLLinePatterns", {"Dash"}},
            {"bbiSLFilters", {"Fire Walls"}}, {"bbiSLFamilies", {"Single Door", "A1 Title Block"}}, {"bbiSLDimensionsTypes", {"Linear 2.5mm"}},
            {"bbiSLTextnotesTypes", {"2.5mm Arial"}}, {"bbiSLDetailGroupTypes", {"Door Notes"}}, {"bbiSLModelGroupTypes", {"Desk Group"}},
            {"bbiSLObjectStyles", {"Thin Lines"}}, {"bbiSLSharedParameters", {"Fire Rating", "Cost Center"}}}
        Using form As MainForm = OpenMainForm()
            For Each list As KeyValuePair(Of String, String()) In lists
                ' A fresh sheet per list, otherwise earlier lists would stay in the used range.
                NewSheet(form)
                Click(form, list.Key)
                Assert.Equal(list.Value, Rows(form, 1).Skip(1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SpecialListsFilterByModelCategoryInstanceOrTypeAndActiveView()
        ' Ids expected per item: the view list lacks 26 and 42 of the whole-model list, the
        ' active-view instance list adds 73 and 77 to the view list, and each group item finds one
        ' instance.
        Dim lists As New Dictionary(Of String, Integer()) From {
            {"bbiModelElementsAll", {22, 23, 24, 25, 26, 33, 34, 42, 50, 51, 71}},
            {"bbiModelElementsView", {22, 23, 24, 25, 33, 34, 50, 51, 71}},
            {"bbiAllInstanceElementsOfActiveView", {22, 23, 24, 25, 33, 34, 50, 51, 71, 73, 77}},
            {"bbiAllTypeElements", {10, 20, 21, 31, 32, 36, 37, 38, 60, 61, 70, 72}},
            {"bbiSLDetailGroupInstances", {73}}, {"bbiSLModelGroupInstances", {71}}}
        Using form As MainForm = OpenMainForm()
            For Each list As KeyValuePair(Of String, Integer()) In lists
                NewSheet(form)
                Click(form, list.Key)
                Dim table As Table = CType(Store("GetTable", Sheet(form)), Table)
                ' Sorted, since the data source's order is not what is checked.
                Assert.Equal(list.Value, table.Datasource.GetData().Cast(Of Element)().Select(Function(e) e.Id.IntegerValue).OrderBy(Function(i) i))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub WorksetsAndCategoriesTablesListTheModelsWorksetsAndCategories()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiSLWorksets")
            ' After the header, the fifth column of each workset row is compared.
            Assert.Equal({"Architecture", "Shared Levels and Grids"}, Rows(form, 5).Skip(1).Select(Function(r) r.Split("|"c)(4)))
            NewSheet(form)
            Click(form, "bbiCategoriesTable")
            ' Contains: only the Walls row of the categories table is checked, by its first three
            ' columns.
            Assert.Contains("Walls|OST_Walls|Model", Rows(form, 3))
        End Using
    End Sub

    <Fact>
    Public Sub ModelBasedReportCountsTheModelElementsPerCategoryWithAChart()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiModelBasedReport")
            ' Counts per category, then a total row with an empty label: 5 + 2 + 2 + 1 + 1 = 11.
            Assert.Equal({"Category|Number of elements", "Walls|5", "Rooms|2", "Doors|2", "Sheets|1", "IOSModel Groups|1", "|11"}, Rows(form, 2))
            Assert.Equal(1, Sheet(form).Charts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReportsGroupTheirRowsAndCountEachGroup()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiBenchmarksViewsOnSheets")
            ' The total row is 1 + 1 = 2; the second report below leaves only its own three rows
            ' in the used range.
            Assert.Equal({"Placed on sheet|Number of views", "TRUE|1", "FALSE|1", "|2"}, Rows(form, 2))
            Click(form, "bbiViewFamilyTypes")
            Assert.Equal({"Filter|Count", "Floor Plan|2", "|2"}, Rows(form, 2))
            Using dialogs As IDisposable = Answer(Of CategoriesDialog)(Sub(d)
                                                                          Dim view As Object = Member(Of Object)(d, "GridView1")
                                                                          ' The focused row is the chosen category; Doors is
                                                                          ' found by scanning the grid's rows.
                                                                          view.FocusedRowHandle = Enumerable.Range(0, view.RowCount).First(Function(i) view.GetRow(i).Name = "Doors")
                                                                          d.DialogResult = DialogResult.OK
                                                                      End Sub)
                Click(form, "bbiTypeReports")
            End Using
            Assert.Equal({"Type|Number of instances", "0900 x 2100|1", "1000 x 2100|1", "2|2"}, Rows(form, 2))
        End Using
    End Sub

    <Fact>
    Public Sub SharedParameterMatrixMarksTheChosenCategoriesEachParameterIsBoundTo()
        Using form As MainForm = OpenMainForm(), dialogs As IDisposable = Answer(Of Form)(Sub(d)
                                                                                             ' Every form gets NewTableAnswer with Walls and
                                                                                             ' Rooms as categories and then OK, so dialogs it
                                                                                             ' doesn't handle are accepted too.
                                                                                             NewTableAnswer({"Walls", "Rooms"}, {})(d)
                                                                                             d.DialogResult = DialogResult.OK
                                                                                         End Sub)
            Click(form, "bbiSharedParameterCategoryMatrix")
            ' The footer counts the parameters and, per category, the parameters bound to it.
            Assert.Equal({"k_SHAREDPARAMETER|Rooms|Walls", "Fire Rating||X", "1|0|1"}, Rows(form, 6).Select(Function(r) String.Join("|", r.Split("|"c).Where(Function(c, i) i = 0 OrElse i > 3))))
            ' only the two category columns are centred
            Assert.Equal({True, True, False}, {4, 5, 6}.Select(Function(c) Sheet(form).Columns(c).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Center))
        End Using
    End Sub

    <Fact>
    Public Sub CreatedLevelRowIsANewLevelInTheSavedModel()
        Dim saved As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xml")
        Using form As MainForm = OpenMainForm(), dialogs As IDisposable = Answer(Of TableEditDialog)(Sub(d) d.DialogResult = DialogResult.OK)
            Click(form, "bbiCreateLevels")
            ' Before applying, the new sheet holds only the header of the three level columns.
            Assert.Equal({"Elem Type|Level Elev|Level Name"}, Rows(form, 3))
            Sheet(form)("B2").SetValue(6)
            Sheet(form)("C2").SetValue("Level 3")
            Click(form, "bbiApplyChangesInCurrentSheet")
            Utils.MyRegistry.ActiveUIDocument.Document.SaveAs(saved)
        End Using
        ' Reopening the saved file in a new Application checks that the level reached the model
        ' file, not just the open document.
        Dim reopened As Document = New Autodesk.Revit.ApplicationServices.Application().OpenDocumentFile(saved)
        Dim level As Level = New FilteredElementCollector(reopened).OfClass(GetType(Level)).Cast(Of Level)().Single(Function(l) l.Name = "Level 3")
        ' 6 typed in the sheet is stored as 6 / 0.3048 ≈ 19.685039 feet, Revit's internal length
        ' unit; checked to six decimals.
        Assert.Equal(6 / 0.3048, level.Elevation, 6)
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub CreatedGridRowIsANewGridNamedAsTheRow()
        Using form As MainForm = OpenMainForm(), dialogs As IDisposable = Answer(Of Form)(NewTableAnswer({}, {"Datum Text"}))
            Click(form, "bbiCreateGrids")
            Sheet(form)("A2").SetValue("C")
            Click(form, "bbiApplyChangesInCurrentSheet")
            Dim doc As Document = Utils.MyRegistry.ActiveUIDocument.Document
            ' The sample's grids A and 1, then the new grid named from A2.
            Assert.Equal({"A", "1", "C"}, New FilteredElementCollector(doc).OfClass(GetType(Grid)).Select(Function(g) g.Name))
            Assert.Equal("2026-001", doc.ProjectInformation.LookupParameter("Number").AsString())
        End Using
    End Sub

    <Fact>
    Public Sub ElementTypesDialogShowsTheTypesOfTheSelectedRows()
        Dim shown As New List(Of String)
        Using form As MainForm = OpenMainForm()
            Using dialogs As IDisposable = Pick("Wall Schedule")
                Click(form, "bbiImportSchedules")
            End Using
            ' Rows 2 and 3 hold W1 and W2 of the import, whose types are Generic 150 and Lining
            ' 90.
            Sheet(form).Selection = Sheet(form)("A2:A3")
            ' Nothing is picked: the type dialog's row names go into shown and it is cancelled.
            Using dialogs As IDisposable = Pick(Nothing, shown)
                Click(form, "ElementTypes")
            End Using
        End Using
        Assert.Equal({"Generic 150", "Lining 90"}, shown)
    End Sub

End Class
