' Builds summary reports of a Revit model on a DevExpress worksheet. Most methods clear the
' worksheet, describe a Table from a data source plus two ObjectAttribute columns (a grouping
' value and a count), set grouping, sorting, sum totals, header and footer styles and a chart
' through ChartOptions, and then pass the table to WorkbookData.WorkbookDataStore.AddTable. The
' type and family reports first ask for a category through CategoriesDialog and return without
' output when none is chosen. The family report and the shared-parameter matrix also write cells,
' formulas and charts directly. The family report uses the row and column indexes the table
' reports once it has been added, while the matrix lays out its own grid from the selected cell
' using the document's shared parameters and parameter bindings.
Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Data
''' <summary>
''' Holds only Shared report builders with no fields, so no state carries over between calls; each
''' takes the target worksheet and the Revit document.
''' </summary>
Public Class ReportFactory

    ''' <summary>
    ''' Counts model elements per category across the project: column 0 is a built-in text parameter
    ''' read from each element and headed Category, and column 1 is a per-element count that is
    ''' summed for each group.
    ''' </summary>
    Public Shared Sub CreateModelBasedElementsReport(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)
        ' Clearing first keeps rows or charts of an earlier report from mixing with this one.
        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        ' Element source for the project scope; the meaning of the two flags is decided inside
        ' ElementCollection.Create.
        Dim CategoriesFilter As ElementCollection = ElementCollection.Create(True, False, FilterScope.Project)
        Dim obAttribs As List(Of ObjectAttribute) = New List(Of ObjectAttribute)()
        ' The built-in parameter is given as a numeric value cast to BuiltInParameter, read as
        ' text from the element itself.
        obAttribs.Add(InternParameter.Create(CType(-1140362, BuiltInParameter), ParameterType.Text,
                                             AttributeSource.Element, False))
        ' The Count special parameter gives each element a value that the Sum calculation on
        ' column 1 adds up within each group.
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Count,
                                              AttributeSource.Element))

        ' Columns follow the order of obAttribs, so Columns(0) is the parameter and Columns(1) is
        ' the count in everything below.
        Dim ReportTable As Table = New Table(obAttribs, CategoriesFilter, False)
        With ReportTable
            .Caption = My.Resources.Labels.ModelBasedElements
            ' Set to False, as in the other grouped reports here, so rows are summarised by the
            ' sort and group columns rather than listed one per element.
            .IsItemized = False
            ' The first sort column is the count, using the order given by the cast value; column
            ' 0 is added second, so groups with equal counts are ordered by their category value.
            .SortGroupColumns.Add(New SortGroupColumn(.Columns(1)))
            .SortGroupColumns(0).SortOrder = CType(2, SortingOrder)
            .SortGroupColumns.Add(New SortGroupColumn(.Columns(0)))
            .Columns(1).CalculationType = CalculationType.Sum
            .Columns(0).HeaderText = My.Resources.Labels.Category
            .Columns(1).HeaderText = My.Resources.Labels.NumberOfElements

            .FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
            .FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle
            ' The grand total sums the count column and is labelled by GrandTotalTitle.
            .ShowGrandTotal = True
            .ShowGrandTotalCount = False
            .GrandTotalTitle = My.Resources.Labels.TotalElements
        End With

        ' The chart takes its labels from column 0 and its values from column 1; the chart type is
        ' a cast numeric value, and every chart in this class uses the same value.
        With ReportTable.ChartOptions
            .Enabled = True
            .ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
            .DescriptionColumnID = ReportTable.Columns(0).ID
            .ValueColumnID = ReportTable.Columns(1).ID
        End With

        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True
        ' Called last, once every column, sort, style and chart setting is in place.
        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)
    End Sub

    ''' <summary>
    ''' Counts placed instances per element type for one category that the user picks.
    ''' </summary>
    Public Shared Sub CreateTypeReportByNumber(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)

        'this report works like the CreateFamilyReportByNumber

        Dim CategoryBuiltInCategory As BuiltInCategory = Nothing

        ' The dialog is built from the document's category settings; the Using block disposes it
        ' whether the user confirms or cancels.
        Using CategoryDialog As Dialogs.CategoriesDialog = New Dialogs.CategoriesDialog(RevitDBDocument.Settings.Categories, False, Nothing)
            Dim result As System.Windows.Forms.DialogResult = CategoryDialog.ShowDialog()
            If (result = System.Windows.Forms.DialogResult.OK) Then
                CategoryBuiltInCategory = CategoryDialog.SelectedBIC()
            End If
        End Using

        ' A cancelled dialog leaves the category at its initial value, so the method returns
        ' without building any table.
        If CategoryBuiltInCategory = Nothing Then
            Return
        End If

        ' Source of the element types of the chosen category; column 0 is the type name and column
        ' 1 is the number of instances of each type.
        Dim TypeCollection As ElementCollection = ElementCollection.Create(CategoryBuiltInCategory, True)
        Dim obAttribs As List(Of ObjectAttribute) = New List(Of ObjectAttribute)()
        obAttribs.Add(ReportAttributes.CreateTypeNameAttribute())
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.CountOfInstance,
                                              AttributeSource.Element))

        Dim ReportTable As Table = New Table(obAttribs, TypeCollection, False)

        'only the types with placed instances
        ReportTable.Datasource.AttributeFilters.Add(AttributeFilter.Create(obAttribs(1), AttributeFilterType.Greater, 0))

        ' There is only one sort column, the instance count, in the cast order, and IsItemized is
        ' not set in this method.
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(1)))
        ReportTable.SortGroupColumns(0).SortOrder = CType(2, SortingOrder)
        ReportTable.Columns(1).CalculationType = CalculationType.Sum

        ReportTable.Columns(0).HeaderText = My.Resources.Labels.TypeName
        ReportTable.Columns(1).HeaderText = My.Resources.Labels.NumberOfInstances
        ReportTable.FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
        ReportTable.FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle

        ReportTable.ShowGrandTotal = True
        ' This grand total also shows a count, and no GrandTotalTitle is set.
        ReportTable.ShowGrandTotalCount = True

        ReportTable.ChartOptions.Enabled = True
        ReportTable.ChartOptions.ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
        ReportTable.ChartOptions.DescriptionColumnID = ReportTable.Columns(0).ID
        ReportTable.ChartOptions.ValueColumnID = ReportTable.Columns(1).ID

        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True

        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)

    End Sub

    ''' <summary>
    ''' Counts rooms grouped by the Room_IsPlaced value, summing the per-room Count within each
    ''' group.
    ''' </summary>
    Public Shared Sub CreatePlacedRoomsReport(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)
        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim CategoriesFilter As ElementCollection = ElementCollection.Create(BuiltInCategory.OST_Rooms, False)

        Dim obAttribs As List(Of ObjectAttribute) = New List(Of ObjectAttribute)()
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Room_IsPlaced,
                                              AttributeSource.Element))
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Count,
                                              AttributeSource.Element))

        Dim ReportTable As Table = New Table(obAttribs, CategoriesFilter, False)

        'grouped and sorted by the first column
        ReportTable.IsItemized = False
        ' The only sort column is the placed flag itself, so rows follow the flag order rather
        ' than the count order.
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(0)))
        ReportTable.SortGroupColumns(0).SortOrder = CType(2, SortingOrder)
        ReportTable.Columns(1).CalculationType = CalculationType.Sum

        ReportTable.Columns(0).HeaderText = My.Resources.Labels.RoomIsPlaced
        ReportTable.Columns(1).HeaderText = My.Resources.Labels.NumberOfRooms
        ReportTable.FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
        ReportTable.FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle

        ReportTable.ShowGrandTotal = True
        ReportTable.ShowGrandTotalCount = False
        ReportTable.GrandTotalTitle = My.Resources.Labels.TotalRooms

        ReportTable.ChartOptions.Enabled = True
        ReportTable.ChartOptions.ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
        ReportTable.ChartOptions.DescriptionColumnID = ReportTable.Columns(0).ID
        ReportTable.ChartOptions.ValueColumnID = ReportTable.Columns(1).ID
        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True

        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)

    End Sub

    ''' <summary>
    ''' Unlike the other table reports, this one adds its table with no chart options or header
    ''' texts. Afterwards it writes its own header text, fonts and chart using the row and column
    ''' indexes the placed table reports.
    ''' </summary>
    Public Shared Sub CreateFamilyReportByNumber(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)
        'This reports and counts the types per family
        'With a dialog you can choose which category you want to report
        Dim Collector As Autodesk.Revit.DB.FilteredElementCollector
        Dim RowOffset As Integer
        Dim NumCategories As Integer
        Dim ReportChart As DevExpress.Spreadsheet.Charts.Chart
        Dim FamilyCollection As ElementCollection
        Dim FirstColumnIndex As Integer
        Dim HeaderRowIndex As Integer
        Dim DataFirstRowIndex As Integer
        Dim DataLastRowIndex As Integer
        Dim FooterRowIndex As Integer
        Dim formula As String

        Dim ChartSourceRange As DevExpress.Spreadsheet.Range
        Dim ReportTable As Table
        Dim CategoryBuiltInCategory As BuiltInCategory
        Dim result As System.Windows.Forms.DialogResult
        Dim QuerellierAttributes As List(Of Autodesk.Revit.DB.Element)
        Dim obAttribs As List(Of ObjectAttribute)
        Dim FormulaMessage As String

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        ' Starts from the default value so that a cancelled dialog can be detected below.
        CategoryBuiltInCategory = Nothing
        Using CategoryDialog As Dialogs.CategoriesDialog = New Dialogs.CategoriesDialog(RevitDBDocument.Settings.Categories, False, Nothing)
            result = CategoryDialog.ShowDialog()
            If (result = System.Windows.Forms.DialogResult.OK) Then
                CategoryBuiltInCategory = CategoryDialog.SelectedBIC()
            End If
        End Using

        ' Without a chosen category the method ends here, after the worksheet has already been
        ' cleared.
        If (CategoryBuiltInCategory = Nothing) Then
            Return
        End If

        QuerellierAttributes = New List(Of Autodesk.Revit.DB.Element)()

        'Retrieve all families of the chosen category
        Collector = New Autodesk.Revit.DB.FilteredElementCollector(RevitDBDocument)
        ' Reads the Family elements of the chosen category directly through the Revit API; the
        ' table below draws from its own ElementCollection source.
        QuerellierAttributes = Collector.OfClass(GetType(Family)).OfCategory(CategoryBuiltInCategory).ToElements().ToList()

        ' The table source is every Family, narrowed by adding the chosen category to its filter
        ' data.
        FamilyCollection = ElementCollection.Create(GetType(Autodesk.Revit.DB.Family))
        FamilyCollection.FilterData.Categories.Add(CategoryBuiltInCategory)

        obAttribs = New List(Of ObjectAttribute)()
        ' Column 0 is a built-in parameter given as a numeric value with a parameter type cast
        ' from a number, and rows are grouped on it. Column 1 is the type name, and its Count
        ' calculation gives the number of types in each group.
        obAttribs.Add(InternParameter.Create(CType(-1002050, BuiltInParameter), CType(17, ParameterType), AttributeSource.Element, False))
        obAttribs.Add(ReportAttributes.CreateTypeNameAttribute())

        ReportTable = New Table(obAttribs, FamilyCollection, False)

        ReportTable.IsItemized = False
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(0)))
        ReportTable.Columns(1).CalculationType = CalculationType.Count

        ReportTable.ShowGrandTotal = True
        ReportTable.ShowGrandTotalCount = True
        ' The table must be placed before the cell work below, because the header, data and footer
        ' row indexes are read from it only after this call.
        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)

        ' Worksheet positions of the placed table; FirstColumnIndex + 1 is the count column used
        ' in the header, the chart and the sort.
        FirstColumnIndex = ReportTable.Columns(0).GetColumnIndex()
        DataFirstRowIndex = ReportTable.DataFirstRowIndex
        DataLastRowIndex = ReportTable.DataLastRowIndex
        HeaderRowIndex = ReportTable.HeaderRowIndex
        FooterRowIndex = ReportTable.FooterRowIndex

        'the formulas in the header row
        formula = String.Format(My.Resources.Labels.CountRevitelements, CategoryBuiltInCategory.ToString())
        FormulaMessage = String.Format(My.Resources.Internal.CountOBJECTformulaMessage, obAttribs(1).Name)
        ' The two header cells are overwritten. Column 0 gets a resource text formatted with the
        ' category enum name, and column 1 gets a message formatted with the name of the type-name
        ' attribute.
        Worksheet(HeaderRowIndex, FirstColumnIndex).SetValue(formula)
        Worksheet(HeaderRowIndex, FirstColumnIndex + 1).SetValue(FormulaMessage)

        'the header cells bold and italic
        Worksheet(HeaderRowIndex, FirstColumnIndex).Font.Bold = True
        Worksheet(HeaderRowIndex, FirstColumnIndex).Font.Italic = True
        Worksheet(HeaderRowIndex, FirstColumnIndex + 1).Font.Bold = True
        Worksheet(HeaderRowIndex, FirstColumnIndex + 1).Font.Italic = True

        ' The chart data covers both columns from the first to the last data row, leaving out the
        ' header and footer rows.
        ChartSourceRange = Worksheet.Range.FromLTRB(FirstColumnIndex, DataFirstRowIndex, FirstColumnIndex + 1, DataLastRowIndex)
        ReportChart = Worksheet.Charts.Add(CType(66, DevExpress.Spreadsheet.Charts.ChartType), ChartSourceRange)
        ' The chart's top-left corner sits on the header row, five columns to the right of the
        ' first table column.
        ReportChart.TopLeftCell = Worksheet(HeaderRowIndex, FirstColumnIndex + 5)
        RowOffset = 0

        'the more rows, the wider the chart
        NumCategories = FooterRowIndex - HeaderRowIndex
        ' NumCategories is the number of rows from the header to the footer. Above 50 gives an
        ' offset of 20, 21 to 50 gives 15, and anything else gives 10. For example, a header at
        ' row 2 and a footer at row 35 give 33, so the chart's right edge lands 15 columns past
        ' the first column.
        If (NumCategories > 20) Then
            If (NumCategories > 50) Then
                RowOffset = 20
            Else
                RowOffset = 15
            End If
        Else
            RowOffset = 10
        End If

        ' The bottom edge is the footer row, so the chart also grows taller as rows are added.
        ReportChart.BottomRightCell = Worksheet(FooterRowIndex, FirstColumnIndex + RowOffset)
        ' Style is a cast numeric value; the chart area and its outline get no fill.
        ReportChart.Style = CType(2, DevExpress.Spreadsheet.Charts.ChartStyle)
        ReportChart.Fill.SetNoFill()
        ReportChart.Outline.SetNoFill()

        ' Sorts the data range on its second column (offset 1, the count) in descending order,
        ' because ascending is False. This happens after the chart has been bound to the same
        ' range.
        Worksheet.Sort(ChartSourceRange, 1, False)
        Worksheet.ActiveView.ShowGridlines = False
        Worksheet.ActiveView.ShowHeadings = True

    End Sub

    ''' <summary>
    ''' Counts views by whether they are placed on a sheet.
    ''' </summary>
    Public Shared Sub CreateReportViewsOnSheets(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)

        'Counts the views by whether they are placed on a sheet

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim obAttribs As List(Of ObjectAttribute)
        Dim CategoriesFilter As ElementCollection
        CategoriesFilter = ElementCollection.Create(BuiltInCategory.OST_Views, False)
        ' The view source gets an attribute filter that compares a View class property, named by a
        ' resource, for equality with False.
        CategoriesFilter.AttributeFilters.Add(AttributeFilter.Create(ClassProperty.Create(GetType(Autodesk.Revit.DB.View), My.Resources.PropertyNames.c_View, Nothing, False, AttributeSource.Element, Nothing), AttributeFilterType.Equal, False))

        obAttribs = New List(Of ObjectAttribute)()
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.View_PlacedOnSheet,
                                              AttributeSource.Element))
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Count,
                                              AttributeSource.Element))

        Dim ReportTable As Table
        ReportTable = New Table(obAttribs, CategoriesFilter, False)
        ReportTable.IsItemized = False
        ' Groups and sorts only on the placed-on-sheet value, using the cast sort order, with the
        ' per-view Count summed in column 1.
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(0)))
        ReportTable.SortGroupColumns(0).SortOrder = CType(2, SortingOrder)

        ReportTable.Columns(1).CalculationType = CalculationType.Sum
        ReportTable.Columns(0).HeaderText = My.Resources.Labels.PlacedOnSheet
        ReportTable.Columns(1).HeaderText = My.Resources.Labels.NumberOfViews

        ReportTable.FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
        ReportTable.FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle

        ReportTable.ShowGrandTotal = True
        ReportTable.ShowGrandTotalCount = False
        ReportTable.GrandTotalTitle = My.Resources.Labels.TotalViews

        With ReportTable.ChartOptions
            .Enabled = True
            .ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
            .DescriptionColumnID = ReportTable.Columns(0).ID
            .ValueColumnID = ReportTable.Columns(1).ID
        End With

        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True
        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)
    End Sub


    ''' <summary>
    ''' Writes a grid of shared parameters against categories, starting at the selected cell. It
    ''' adds one row per shared parameter element in the document, one column per distinct name in
    ''' Categories, a mark where the parameter's element binding covers that category, and a footer
    ''' of formulas. It optionally freezes panes and finally reports the row count and the elapsed
    ''' seconds.
    ''' </summary>
    Public Shared Sub CreateSharedParameterCategoryMatrixReport(ByVal Worksheet As Worksheet,
                                                              ByVal RevitDBDocument As Document,
                                                              ByVal Categories As List(Of Category),
                                                              Optional ByVal FreezePanes As Boolean = False)

        'create the headers
        'create the rows
        'different formats for the header row and for the category columns
        'create the footer

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        ' Category columns start four columns to the right of the top-left cell, after the
        ' caption, name, id and unique-id columns.
        Const NumColumnsBetween As Integer = 4
        Const CaptionRowName As String = "k_SHAREDPARAMETER"
        Const CaptionSharedParameterName As String = "SHARED P.NAME"

        Dim SharedGuid As String
        Dim SharedName As String

        ' Timed from here so that the closing message can show how long the matrix took.
        Dim Watch As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()

        Dim Count As Integer = 0
        ' The layout is anchored on the current selection. For example, a selection at row 3,
        ' column 1 puts the headers on row 3, the parameters from row 4 and the first category in
        ' column 5.
        Dim RowIndexTopLeftCell = Worksheet.SelectedCell.TopRowIndex()
        Dim ColumnIndexTopLeftCell = Worksheet.SelectedCell.LeftColumnIndex()

        Dim CategoriesColumnIndex = ColumnIndexTopLeftCell + NumColumnsBetween
        ' Moves one column to the right for each new category, so after the loop it points one
        ' past the last category column.
        Dim LastCategoriesColumnIndex = CategoriesColumnIndex
        Dim NumColumns As Integer = 0

        Dim BeginningSharedParametersRowIndex As Integer = RowIndexTopLeftCell + 1
        Dim RowIndexRows As Integer = -1
        Dim RowFooterIndex As Integer = -1
        Dim EndingSharedParametersRowIndex As Integer = BeginningSharedParametersRowIndex
        Dim ColumnIndexCaption As Integer = ColumnIndexTopLeftCell
        Dim ColumnIndexSharedParameterName As Integer = ColumnIndexTopLeftCell + 1
        Dim ColumnIndexSharedParameterGuid As Integer = ColumnIndexTopLeftCell + 2
        Dim ColumnIndexSharedParameterID As Integer = ColumnIndexTopLeftCell + 3

        Dim FontName As String = My.Resources.Labels.Font
        ' Whether the named font is installed decides which mark character is written and whether
        ' the category range later gets that font.
        Dim UseShadedFont As Boolean = Utils.Funktionen.FontExists(FontName)

        Dim Collector As Autodesk.Revit.DB.FilteredElementCollector
        Dim LoadedSharedParameters As List(Of Autodesk.Revit.DB.SharedParameterElement)

        LoadedSharedParameters = New List(Of Autodesk.Revit.DB.SharedParameterElement)()
        Collector = New Autodesk.Revit.DB.FilteredElementCollector(RevitDBDocument)
        ' Only SharedParameterElement instances, not element types, are read. With none, a message
        ' is shown and nothing more is written, although the worksheet has already been cleared.
        LoadedSharedParameters = Collector.OfClass(GetType(Autodesk.Revit.DB.SharedParameterElement)).WhereElementIsNotElementType().Cast(Of Autodesk.Revit.DB.SharedParameterElement)().ToList()
        If (LoadedSharedParameters.Count = 0) Then
            System.Windows.Forms.MessageBox.Show(My.Resources.Messages.MatrixNoSharedparameters, My.Application.Info.Title)
            Return
        End If

        ' Category names in the order given; the same name may occur more than once.
        Dim RevitCategories = (From fi In Categories
                               Select fi.Name).ToList()

        If RevitCategories Is Nothing Then Exit Sub

        ' Maps each category name to its worksheet column, so that bindings can be matched by name
        ' later.
        Dim CategoriesColumns As New Dictionary(Of String, Integer)

        'Cell(Row, Column)
        Worksheet(RowIndexTopLeftCell, ColumnIndexCaption).SetValue(CaptionRowName)
        Worksheet(RowIndexTopLeftCell, ColumnIndexSharedParameterName).SetValue(CaptionSharedParameterName)
        Worksheet(RowIndexTopLeftCell, ColumnIndexSharedParameterGuid).SetValue(My.Resources.Labels.CaptionElementId)
        Worksheet(RowIndexTopLeftCell, ColumnIndexSharedParameterID).SetValue(My.Resources.Labels.CaptionUniqueId)

        ' A repeated name is skipped without moving the column index, so each distinct name gets
        ' exactly one column.
        For Each ACategoryName In RevitCategories
            'for the column header always the name
            If Not CategoriesColumns.ContainsKey(ACategoryName) Then
                Worksheet(RowIndexTopLeftCell, LastCategoriesColumnIndex).SetValue(ACategoryName)
                CategoriesColumns.Add(ACategoryName, LastCategoriesColumnIndex)
                LastCategoriesColumnIndex += 1
            End If
        Next ACategoryName
        ' NumColumns is the last category column index, not a count. For example, categories in
        ' columns 5 to 7 leave LastCategoriesColumnIndex at 8 and NumColumns at 7, which is the
        ' inclusive end of the loops below.
        NumColumns = LastCategoriesColumnIndex - 1

        ' Each shared parameter fills one row, starting at the row below the headers.
        For Each ASharedParameter In LoadedSharedParameters

            SharedName = String.Empty
            SharedGuid = String.Empty
            SharedName = ASharedParameter.Name()
            ' An empty name or Guid text is replaced by a resource text, so no row is left without
            ' a value in these columns.
            If String.IsNullOrEmpty(SharedName) Then SharedName = My.Resources.Messages.MatrixNoNameTextInternal
            SharedGuid = ASharedParameter.GuidValue.ToString()
            If (String.IsNullOrEmpty(SharedGuid)) Then SharedGuid = My.Resources.Messages.MatrixNoGuidTextInternal

            ' Writes the name, the Guid, the integer element Id and the unique id, in the same
            ' column order as the four captions written in the header row.
            Worksheet(EndingSharedParametersRowIndex, ColumnIndexCaption).SetValue(SharedName)
            Worksheet(EndingSharedParametersRowIndex, ColumnIndexSharedParameterName).SetValue(SharedGuid)
            'https://www.revitapidocs.com/2015/f0f6e22c-5ef1-47d7-ebf7-22e25c299ac5.htm
            Worksheet(EndingSharedParametersRowIndex, ColumnIndexSharedParameterGuid).SetValue(ASharedParameter.Id().IntegerValue)
            Worksheet(EndingSharedParametersRowIndex, ColumnIndexSharedParameterID).SetValue(ASharedParameter.UniqueId())

            'ParameterBinding.Categories
            'The categories that the parameter belongs to.
            'https://www.revitapidocs.com/2018/2426abeb-4641-382c-67c6-4803c3ffb987.htm

            'set an x for the existing categorynames
            'https://www.revitapidocs.com/2015/246fb660-f23e-8bb1-9521-862d2d2aab29.htm
            Dim oBindingMap = RevitDBDocument.ParameterBindings()
            ' The binding is looked up by the parameter's definition in the document's binding
            ' map; when the lookup gives Nothing, the row gets no category marks.
            Dim oBinding As Autodesk.Revit.DB.Binding = oBindingMap(ASharedParameter.GetDefinition())
            Dim oElementBinding As Autodesk.Revit.DB.ElementBinding
            If Not oBinding Is Nothing Then

                ' Only an ElementBinding carries a category set; any other binding kind leaves the
                ' row unmarked.
                oElementBinding = TryCast(oBinding, Autodesk.Revit.DB.ElementBinding)

                If Not oElementBinding Is Nothing Then
                    'every category which has a category column
                    Dim colIdx As Integer
                    For Each ACategory As Category In oElementBinding.Categories()
                        ' Matching is by category name, so a bound category that is missing from
                        ' the Categories argument gets no mark.
                        If (CategoriesColumns.TryGetValue(ACategory.Name, colIdx)) Then
                            ' The mark character follows the font check, to match the font applied
                            ' to the category range further down.
                            If UseShadedFont Then
                                Worksheet(EndingSharedParametersRowIndex, colIdx).SetValue(ChrW(120).ToString())
                            Else
                                Worksheet(EndingSharedParametersRowIndex, colIdx).SetValue(ChrW(88).ToString())
                            End If
                        End If
                    Next ACategory
                End If
            End If

            ' Advancing after every parameter leaves EndingSharedParametersRowIndex one row past
            ' the last data row.
            EndingSharedParametersRowIndex += 1
            Count += 1
        Next ASharedParameter

        'because of the += 1
        RowFooterIndex = EndingSharedParametersRowIndex
        ' For example, parameters on rows 4 to 9 leave the ending index at 10, so the footer goes
        ' on row 10 and RowIndexRows is 9, the last data row.
        RowIndexRows = RowFooterIndex - 1

        'https://www.devexpress.com/Support/Center/Question/Details/T228270

        For ColumnIndex As Integer = ColumnIndexTopLeftCell To NumColumns
            'Set the font to bold in Cells(Row, Column)
            Worksheet(RowIndexTopLeftCell, ColumnIndex).Font.Bold = True
            ' Each column from the top-left through the last category column gets a bold header
            ' and is auto-fitted after all rows have been written, so the widths take every value
            ' into account.
            Worksheet.Columns(ColumnIndex).AutoFit()

            ' Columns from CategoriesColumnIndex onward are the category columns; each whole
            ' column gets centered, bold text.
            If ColumnIndex >= (ColumnIndexTopLeftCell + NumColumnsBetween) Then
                Worksheet.Columns(ColumnIndex).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center
                Worksheet.Columns(ColumnIndex).Font.Bold = True

            End If

        Next

        If UseShadedFont Then

            ' The font is applied only to the data rows of the category columns, between the first
            ' parameter row and RowIndexRows.
            Dim CategoriesRange As DevExpress.Spreadsheet.Range = Worksheet.Range.FromLTRB(CategoriesColumnIndex, BeginningSharedParametersRowIndex, NumColumns, RowIndexRows)
            CategoriesRange.Font.Name = FontName

        End If

        Dim NameRange As DevExpress.Spreadsheet.Range = Worksheet.Range.FromLTRB(ColumnIndexCaption, BeginningSharedParametersRowIndex, ColumnIndexCaption, RowIndexRows)
        ' The footer under the caption column gets a formula of kind SUBCOUNTCELLS, built by
        ' Utils.Funktionen.CreateFormula over the caption column's data rows, and the cell beside
        ' it gets a label text.
        Worksheet(RowFooterIndex, ColumnIndexCaption).Formula = Utils.Funktionen.CreateFormula(Formulas.SUBCOUNTCELLS, NameRange)
        Worksheet(RowFooterIndex, ColumnIndexCaption + 1).SetValue(My.Resources.Labels.Correct)
        ' Each category column gets the same kind of formula over its own data rows, which gives
        ' one footer result per category.
        For ColumnIndex As Integer = CategoriesColumnIndex To NumColumns
            Dim CategoryRange As DevExpress.Spreadsheet.Range = Worksheet.Range.FromLTRB(ColumnIndex, BeginningSharedParametersRowIndex, ColumnIndex, RowIndexRows)
            Worksheet(RowFooterIndex, ColumnIndex).Formula = Utils.Funktionen.CreateFormula(Formulas.SUBCOUNTCELLS, CategoryRange)
        Next

        ' The footer row is made italic and not bold after the column formats have been set.
        Worksheet.Rows(RowFooterIndex).Font.Italic = True
        Worksheet.Rows(RowFooterIndex).Font.Bold = False

        If FreezePanes Then
            ' Freezes at the header row and at the column just before the first category, so the
            ' captions and parameter details stay in view while scrolling.
            Worksheet.FreezePanes(RowIndexTopLeftCell, CategoriesColumnIndex - 1)
        End If

        ' Count equals the number of parameter rows written; the elapsed seconds come from the
        ' stopwatch started at the top.
        System.Windows.Forms.MessageBox.Show(String.Format(My.Resources.Messages.DoneMatrix, Count, Watch.Elapsed.TotalSeconds))

    End Sub


    ''' <summary>
    ''' Counts views per value of a built-in text parameter, given as a cast numeric value, using
    ''' the same View property filter as the sheet report.
    ''' </summary>
    Public Shared Sub CreateViewFamilyReport(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)
        'This is a report that counts the views per view family.

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim CategoriesFilter As ElementCollection
        CategoriesFilter = ElementCollection.Create(BuiltInCategory.OST_Views, False)
        ' Adds the basic view properties from SpecialListAttributes to the source's available
        ' attributes.
        CategoriesFilter.ExtraAvailableAttributes.AddRange(SpecialListAttributes.GetAllViewBasicPropertiesList())
        CategoriesFilter.AttributeFilters.Add(AttributeFilter.Create(ClassProperty.Create(GetType(Autodesk.Revit.DB.View), My.Resources.PropertyNames.c_View, Nothing, False, AttributeSource.Element, Nothing), AttributeFilterType.Equal, False))

        Dim obAttribs As List(Of ObjectAttribute)

        obAttribs = New List(Of ObjectAttribute)()
        obAttribs.Add(InternParameter.Create(CType(-1012109, BuiltInParameter), ParameterType.Text, AttributeSource.Element, False))
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Count,
                                                AttributeSource.Element))
        Dim ReportTable As Table
        ReportTable = New Table(obAttribs, CategoriesFilter, False)
        ReportTable.IsItemized = False
        With ReportTable
            ' Sorts first by count in the cast order, then by the parameter value, so views with
            ' equal counts are ordered by their value.
            .SortGroupColumns.Add(New SortGroupColumn(.Columns(1)))
            .SortGroupColumns(0).SortOrder = CType(2, SortingOrder)
            .SortGroupColumns.Add(New SortGroupColumn(.Columns(0)))
            .Columns(1).CalculationType = CalculationType.Sum
            .Columns(0).HeaderText = My.Resources.Labels.Filtering
            .Columns(1).HeaderText = My.Resources.Labels.Count
            .FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
            .FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle
            .ShowGrandTotal = True
            .ShowGrandTotalCount = False
            .GrandTotalTitle = My.Resources.Labels.TotalViews
            .ChartOptions.Enabled = True
            .ChartOptions.ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
            .ChartOptions.DescriptionColumnID = .Columns(0).ID
            .ChartOptions.ValueColumnID = .Columns(1).ID
        End With


        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True

        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)

    End Sub

    ''' <summary>
    ''' Counts elements per workset. The source is a WorksetCollection rather than an
    ''' ElementCollection, column 0 is a Workset class property and column 1 is the element count of
    ''' each workset.
    ''' </summary>
    Public Shared Sub ElementsOfWorksetsReport(ByVal Worksheet As Worksheet, ByVal RevitDBDocument As Document)

        ' This report will list out numbers of elements against each workset

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        ' Collections to store worksets and elements info
        Dim worksets As New WorksetCollection
        Dim obAttribs As List(Of ObjectAttribute)

        obAttribs = New List(Of ObjectAttribute)()
        obAttribs.Add(ClassProperty.Create(GetType(Autodesk.Revit.DB.Workset), My.Resources.PropertyNames.c_Workset, Nothing, False, AttributeSource.Element, Nothing))
        obAttribs.Add(SpecialParameter.Create(SpecialParameterType.Workset_CountOfElements,
                                                AttributeSource.Element))

        Dim ReportTable As Table
        ReportTable = New Table(obAttribs, worksets, False)

        ' Set heading name
        ReportTable.Caption = My.Resources.Labels.ElementsOfWorksets

        ' IsItemized is True here, which makes this the only report in this class that sets it to
        ' True.
        ReportTable.IsItemized = True
        ' Sorts by element count in the cast order, then by workset, so worksets with equal counts
        ' are ordered by their column 0 value.
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(1)))
        ReportTable.SortGroupColumns(0).SortOrder = CType(2, SortingOrder)
        ReportTable.SortGroupColumns.Add(New SortGroupColumn(ReportTable.Columns(0)))
        ReportTable.Columns(1).CalculationType = CalculationType.Sum
        ReportTable.Columns(0).HeaderText = My.Resources.Labels.Workset
        ReportTable.Columns(1).HeaderText = My.Resources.Labels.NumberOfWorksetElements

        ReportTable.FormatOptions.HeaderStyle.StyleName = My.Resources.StyleNames.HeaderRowStyle
        ReportTable.FormatOptions.FooterStyle.StyleName = My.Resources.StyleNames.FooterRowStyle

        ReportTable.ShowGrandTotal = True
        ReportTable.ShowGrandTotalCount = False
        ' The grand total adds up the per-workset counts under its own title.
        ReportTable.GrandTotalTitle = My.Resources.Labels.TotalWorksetElements

        ' The chart plots the workset values from column 0 against their counts from column 1.
        ReportTable.ChartOptions.Enabled = True
        ReportTable.ChartOptions.ChartType = CType(66, DevExpress.Spreadsheet.Charts.ChartType)
        ReportTable.ChartOptions.DescriptionColumnID = ReportTable.Columns(0).ID
        ReportTable.ChartOptions.ValueColumnID = ReportTable.Columns(1).ID

        ReportTable.FormatOptions.ShowGridLines = False
        ReportTable.FormatOptions.ShowSheetHeadings = True

        WorkbookData.WorkbookDataStore.AddTable(Worksheet, ReportTable)

    End Sub

End Class

End Namespace
