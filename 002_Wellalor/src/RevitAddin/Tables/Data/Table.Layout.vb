Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary>
    ''' Sheet layout of a table: the rows written below the header from the data source, the grand
    ''' total row, the row formats and the frozen panes.
    ''' </summary>
    Partial Public Class Table
        Inherits ConnectedObject

        ''' <summary> How far the table's top row moved since the last index update. </summary>
        Private Class RowShiftAction
            Public rowShift As Integer
        End Class

        ''' <summary> A sheet row lies outside the table when every value cell in it is empty. </summary>
        Private Class TableColumnAdditinalAction
            Public pivottable As Table
            Public columnIndex As Integer

            Public Function IsInsertable(column As TableColumn) As Boolean
                Return pivottable.Worksheet(columnIndex, column.GetColumnIndex()).Value.IsEmpty
            End Function
        End Class

        Public Sub New()
            MyBase.New(String.Empty)
            mColumns = New TableColumnCollection(Me)
            mSortGroupColumns = New List(Of SortGroupColumn)()
            mFormatOptions = New TableFormatOptions()
            mChartOptions = New TableChartOptions()
            mSortGroupDataRowIndex = New List(Of Integer)()
            mSortGroupHeaderRowIndex = New List(Of Integer)()
            mSortGroupFooterRowIndex = New List(Of Integer)()
            mHeaderRowIndex = -1
            mFooterRowIndex = -1
            mDataFirstRowIndex = -1
            mDataLastRowIndex = -1
            mLeftColumnIndex = -1
            mRightColumnIndex = -1
            mTopRowIndex = -1
            mBottomRowIndex = -1
            mIsItemized = True
            mAllowAdd = True
            mAllowEdit = True
            mAllowChangeColumns = True
            mAllowRemove = True
        End Sub

        ''' <summary>
        ''' Writes one row per object of the data source below the header (one row per group when
        ''' the table is not itemized), then the grand total row, and returns the number of rows.
        ''' </summary>
        Public Overloads Function LoadData(ByVal applyFormatting As Boolean) As Integer
            Dim objects As List(Of Object) = If(Datasource.GetData(), New List(Of Object))
            Dim rows As List(Of List(Of Object)) = GetRowObjects(objects)
            Worksheet.Workbook.BeginUpdate()
            SetDoNotTrackObjects(True)
            Try
                SetSplits(True, True)
                UpdateSheetIndexes(True, True)
                If mDataFirstRowIndex >= 0 Then
                    ClearDataRows()
                End If
                mSortGroupDataRowIndex.Clear()
                mSortGroupHeaderRowIndex.Clear()
                mSortGroupFooterRowIndex.Clear()
                mGrandTotalRange = Nothing

                Dim rowCount As Integer = rows.Count + If(ShowGrandTotal, 1, 0)
                If rowCount > 0 Then
                    Worksheet.Rows.Insert(mHeaderRowIndex + 1, rowCount)
                End If
                Dim rowIndex As Integer = mHeaderRowIndex + 1
                For Each group As List(Of Object) In rows
                    DisplayObjectAttributeData(Worksheet, rowIndex, group, False, True)
                    rowIndex += 1
                Next
                mDataFirstRowIndex = If(rows.Count > 0, mHeaderRowIndex + 1, -1)
                mDataLastRowIndex = If(rows.Count > 0, rowIndex - 1, -1)
                mFooterRowIndex = -1
                If ShowGrandTotal Then
                    WriteGrandTotal(rowIndex, objects)
                    mFooterRowIndex = rowIndex
                    mGrandTotalRange = Worksheet.Range.FromLTRB(mLeftColumnIndex, rowIndex, mRightColumnIndex, rowIndex)
                End If
                DefinedName.Range = Worksheet.Range.FromLTRB(mLeftColumnIndex, mHeaderRowIndex, mRightColumnIndex,
                                                               Math.Max(mHeaderRowIndex, Math.Max(mDataLastRowIndex, mFooterRowIndex)))
                If applyFormatting Then
                    ApplyFormat(True)
                End If
                RefreshChart()
                SetSplits(False, True)
                LastUpdateDate = Date.Now
                Return rows.Count
            Finally
                SetDoNotTrackObjects(False)
                Worksheet.Workbook.EndUpdate()
            End Try
        End Function

        ''' <summary>
        ''' The objects in sheet order: sorted by the sort/group columns; a table that is not
        ''' itemized gets one entry per distinct combination of the grouped columns' values.
        ''' </summary>
        Private Function GetRowObjects(objects As List(Of Object)) As List(Of List(Of Object))
            For Each s As SortGroupColumn In SortGroupColumns.Where(Function(g) g.Column Is Nothing)
                s.Column = Columns.FirstOrDefault(Function(c) c.ID = s.ColumnID)
            Next
            Dim sortColumns As List(Of SortGroupColumn) = SortGroupColumns.Where(Function(s) s.Column IsNot Nothing).ToList()
            Dim rows As List(Of RowData) = objects.Select(
                Function(o, i) New RowData(i, sortColumns.Select(Function(s) Utils.Helpers.GetDisplayValue(s.Column.BoundAttribute.GetValue(o), s.Column)).ToList())).ToList()
            Dim comparer As New RowComparer(sortColumns)
            rows.Sort(Function(x, y) comparer.Compare(x, y))
            If IsItemized OrElse sortColumns.Count = 0 Then
                Return rows.Select(Function(r) New List(Of Object) From {objects(r.Index)}).ToList()
            End If
            Dim grouped As New List(Of List(Of Object))
            For Each row As RowData In rows
                Dim key As String = String.Join(ChrW(31), sortColumns.Select(Function(s, i) If(s.IsGrouped, Convert.ToString(row.Values(i)), "")))
                Dim last As List(Of Object) = grouped.LastOrDefault()
                If last IsNot Nothing AndAlso GroupKey(last(0), sortColumns) = key Then
                    last.Add(objects(row.Index))
                Else
                    grouped.Add(New List(Of Object) From {objects(row.Index)})
                End If
            Next
            ' The groups are ordered by their combined values, so a count or sum column orders them by their totals.
            Dim totals As List(Of RowData) = grouped.Select(Function(g, i) New RowData(i, sortColumns.Select(Function(s) Calculate(s.Column.CalculationType, g.Select(Function(o) Utils.Helpers.GetDisplayValue(s.Column.BoundAttribute.GetValue(o), s.Column)).ToList())).ToList())).ToList()
            totals.Sort(Function(x, y) comparer.Compare(x, y))
            Return totals.Select(Function(r) grouped(r.Index)).ToList()
        End Function

        Private Shared Function GroupKey(obj As Object, sortColumns As List(Of SortGroupColumn)) As String
            Return String.Join(ChrW(31), sortColumns.Select(Function(s) If(s.IsGrouped, Convert.ToString(Utils.Helpers.GetDisplayValue(s.Column.BoundAttribute.GetValue(obj), s.Column)), "")))
        End Function

        ''' <summary>
        ''' Writes the values of the objects of one row into the visible columns; several objects
        ''' (a group) are combined by each column's calculation.
        ''' </summary>
        Private Sub DisplayObjectAttributeData(sheet As Worksheet, rowIndex As Integer, data As Object, isNew As Boolean, onlyVisible As Boolean)
            Dim objects As List(Of Object) = If(TryCast(data, List(Of Object)), New List(Of Object) From {data})
            For Each column As TableColumn In Columns
                If column.DefinedName Is Nothing OrElse (onlyVisible AndAlso Not column.Visible) Then Continue For
                ' A calculated column always gets the formula built for this row.
                If Not String.IsNullOrEmpty(column.BoundAttribute.CalcFunction) Then
                    sheet(rowIndex, column.GetColumnIndex()).Formula = CalculationAttribute.GetFormula(column.BoundAttribute, rowIndex, Columns)
                    Continue For
                End If
                Dim values As List(Of Object) = objects.Select(Function(o) Utils.Helpers.GetDisplayValue(column.BoundAttribute.GetValue(o), column)).ToList()
                Dim value As Object = If(objects.Count = 1 AndAlso column.CalculationType = CalculationType.Standard, values(0), Calculate(column.CalculationType, values))
                ' A formula the user put in a cell stays when the settings say to ignore such cells on update.
                If sheet(rowIndex, column.GetColumnIndex()).HasFormula AndAlso My.Settings.GlobalSettings.IgnoreCellWithFormulaOnUpdate Then Continue For
                sheet(rowIndex, column.GetColumnIndex()).SetValue(value)
            Next
        End Sub

        Private Shared Function Calculate(calculation As CalculationType, values As List(Of Object)) As Object
            Dim numbers As List(Of Double) = values.Where(Function(v) v IsNot Nothing AndAlso Utils.Helpers.IsNumericType(v)).Select(Function(v) Convert.ToDouble(v)).ToList()
            Select Case calculation
                Case CalculationType.Count
                    Return values.Count
                Case CalculationType.Sum
                    Return numbers.Sum()
                Case CalculationType.Average
                    Return If(numbers.Count = 0, Nothing, CObj(numbers.Average()))
                Case CalculationType.Max
                    Return If(numbers.Count = 0, Nothing, CObj(numbers.Max()))
                Case CalculationType.Min
                    Return If(numbers.Count = 0, Nothing, CObj(numbers.Min()))
                Case Else
                    Return values.FirstOrDefault()
            End Select
        End Function

        ''' <summary> The grand total row: its title and every calculated column over all objects. </summary>
        Private Sub WriteGrandTotal(rowIndex As Integer, objects As List(Of Object))
            Dim first As Boolean = True
            For Each column As TableColumn In Columns.Where(Function(c) c.Visible AndAlso c.DefinedName IsNot Nothing AndAlso Not c.IsKey)
                Dim cell As Cell = Worksheet(rowIndex, column.GetColumnIndex())
                If column.CalculationType <> CalculationType.Standard Then
                    cell.SetValue(Calculate(column.CalculationType, objects.Select(Function(o) Utils.Helpers.GetDisplayValue(column.BoundAttribute.GetValue(o), column)).ToList()))
                ElseIf first AndAlso (ShowGrandTotalTitle OrElse ShowGrandTotalCount) Then
                    cell.SetValue(String.Join(" ", {If(ShowGrandTotalTitle, GrandTotalTitle, Nothing), If(ShowGrandTotalCount, objects.Count.ToString(), Nothing)}.Where(Function(s) Not String.IsNullOrEmpty(s))))
                End If
                first = False
            Next
        End Sub

        ''' <summary>
        ''' The values of a row's visible, non-key cells, each with its attribute and sheet column.
        ''' </summary>
        Private Function GetObjectAttributes(sheet As Worksheet, rowIndex As Integer) As List(Of ObjectAttributeData)
            Return Columns.Where(AddressOf IsValueColumn).Select(
                Function(c) New ObjectAttributeData With {
                    .Attribute = c.BoundAttribute,
                    .Cell = sheet(rowIndex, c.GetColumnIndex()),
                    .Column = c.GetColumnIndex(),
                    .Value = sheet(rowIndex, c.GetColumnIndex()).Value.ToObject()}).ToList()
        End Function

        ''' <summary>
        ''' Writes the row's values into the object's attributes; read-only attributes are left out,
        ''' and a new object skips empty values. A failing value throws AttributeException.
        ''' </summary>
        Private Sub SetObjectAttributes(obj As Object, data As List(Of ObjectAttributeData), isNew As Boolean)
            For Each item As ObjectAttributeData In data.Where(Function(d) Not d.Attribute.Readonly)
                Try
                    item.SaveData(obj, isNew)
                Catch ex As Exception
                    item.Exception = ex
                    Throw New Exceptions.AttributeException(ex.Message, item)
                End Try
            Next
        End Sub

        ''' <summary> Marks a cell whose value could not be written: red fill and the error as comment. </summary>
        Private Sub MarkError(cell As Cell, ex As Exception)
            cell.Fill.BackgroundColor = System.Drawing.Color.LightCoral
            cell.Worksheet.Comments.Add(cell, My.Application.Info.ProductName, If(ex.InnerException, ex).Message)
        End Sub

        Private Function IsKeyColumn(column As TableColumn) As Boolean
            Return column.IsKey
        End Function

        Private Function IsValueColumn(column As TableColumn) As Boolean
            Return column.IsDataLinked
        End Function

        Private Function IsTableEnd(rowIndex As Integer) As Boolean
            Return IsInsertableColumn(rowIndex)
        End Function

        Private Function IsTablePicture(picture As Picture) As Boolean
            Return picture.Name IsNot Nothing AndAlso picture.Name.StartsWith(Name & "_")
        End Function

        ''' <summary> Connects the column to its header cell on the sheet. </summary>
        Private Sub SetTableFormatting(column As TableColumn, sheet As Worksheet, cell As Cell)
            column.ConnectDefinedName(sheet, cell)
        End Sub

        ''' <summary> Restyles the table and, with updateColumns, writes the columns' settings to the sheet. </summary>
        Private Sub ApplyFormat(updateColumns As Boolean)
            If updateColumns Then
                For Each c As TableColumn In Columns.Where(Function(x) x.Visible AndAlso x.DefinedName IsNot Nothing).ToList()
                    ' A column without a stored width takes the width that fits its cells.
                    If c.WidthInPixel = 0 Then
                        Worksheet.Columns(c.GetColumnIndex()).AutoFit()
                        c.WidthInPixel = Worksheet.Columns(c.GetColumnIndex()).WidthInPixels
                    End If
                    c.UpdateSheet(False)
                Next
                ' The key column is hidden again, and columns without a stored width are fitted.
                UpdateColumns2()
            End If
            UpdateStyle()
        End Sub

        Private Sub EndSheetUpdate(updateColumns As Boolean)
            ApplyFormat(updateColumns)
        End Sub

        Private Sub OnFirstColumnAdded(onlyVisible As Boolean)
            RefreshData(onlyVisible)
        End Sub

        Private Sub RefreshLayout()
            UpdateSheetIndexes(True, True)
            ApplyFormat(False)
        End Sub

        Private Function HasSummarySection() As Boolean
            Return ShowGrandTotal AndAlso mFooterRowIndex >= 0
        End Function

        ''' <summary> The table's chart, when enabled, shows its description and value columns. </summary>
        Private Sub RefreshChart()
            If Not ChartOptions.Enabled OrElse mDataFirstRowIndex < 0 Then Return
            Dim description As TableColumn = Columns.FirstOrDefault(Function(c) c.ID = ChartOptions.DescriptionColumnID)
            Dim value As TableColumn = Columns.FirstOrDefault(Function(c) c.ID = ChartOptions.ValueColumnID)
            If description Is Nothing OrElse value Is Nothing Then Return
            Dim chart As Charts.Chart = Worksheet.Charts.GetChartById(ChartOptions.ChartID)
            If chart Is Nothing Then
                chart = Worksheet.Charts.Add(ChartOptions.ChartType)
                ChartOptions.ChartID = chart.Id
            End If
            chart.SelectData(Worksheet.Range.FromLTRB(description.GetColumnIndex(), mDataFirstRowIndex, description.GetColumnIndex(), mDataLastRowIndex).Union(
                             Worksheet.Range.FromLTRB(value.GetColumnIndex(), mDataFirstRowIndex, value.GetColumnIndex(), mDataLastRowIndex)))
        End Sub

        ''' <summary>
        ''' Cell changes the table makes itself are kept out of the workbook's undo history, so
        ''' refreshing a table does not count as a user edit.
        ''' </summary>
        Private Sub SetDoNotTrackObjects(doNotTrack As Boolean)
            Worksheet.Workbook.History.IsEnabled = Not doNotTrack
        End Sub

        Private Sub SetCellChangesRaiseEvents(raiseEvents As Boolean)
            SetDoNotTrackObjects(Not raiseEvents)
        End Sub

        ''' <summary>
        ''' With remove, the frozen panes are lifted while rows are rewritten; otherwise the
        ''' table's stored split position is frozen again.
        ''' </summary>
        Private Sub SetSplits(remove As Boolean, withColumns As Boolean)
            If remove Then
                Worksheet.UnfreezePanes()
            ElseIf FormatOptions.SplitTopPosition > 0 OrElse FormatOptions.SplitLeftPosition > 0 Then
                Worksheet.FreezePanes(FormatOptions.SplitTopPosition - 1, If(withColumns, FormatOptions.SplitLeftPosition - 1, -1))
            End If
        End Sub

        Private Sub RestoreSplits()
            SetSplits(False, True)
        End Sub

        Private Shared Function GetSplitTopPosition(sheet As Worksheet) As Integer
            Return sheet.ActiveView.FrozenRows
        End Function

        Private Shared Function GetSplitLeftPosition(sheet As Worksheet) As Integer
            Return sheet.ActiveView.FrozenColumns
        End Function

        ''' <summary> The formats a row kind takes: the table's row style and each column's cell format. </summary>
        Private Function GetRowFormats(kind As RowType) As Tuple(Of RangeFormat, Func(Of TableColumnFormatOptions, CellFormat), Action(Of TableColumnFormatOptions, CellFormat))
            Select Case kind
                Case RowType.Header
                    Return Tuple.Create(FormatOptions.HeaderStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.HeaderFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.HeaderFormatting = f))
                Case RowType.Footer, RowType.GrandTotal, RowType.BottomRow
                    Return Tuple.Create(FormatOptions.FooterStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.FooterFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.FooterFormatting = f))
                Case RowType.SortGroupHeader, RowType.GrandTotalHeader, RowType.CategoryRow
                    Return Tuple.Create(FormatOptions.GroupHeaderStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.GroupHeaderFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.GroupHeaderFormatting = f))
                Case RowType.SortGroupFooter, RowType.SummaryRow
                    Return Tuple.Create(FormatOptions.GroupFooterStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.GroupFooterFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.GroupFooterFormatting = f))
                Case RowType.SortGroupData, RowType.FlaggedRow
                    Return Tuple.Create(FormatOptions.GroupBlankStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.GroupBlankFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.GroupBlankFormatting = f))
                Case RowType.EvenDataRow
                    Return Tuple.Create(FormatOptions.EvenRowStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.EvenRowFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.EvenRowFormatting = f))
                Case Else
                    Return Tuple.Create(FormatOptions.OddRowStyle, New Func(Of TableColumnFormatOptions, CellFormat)(Function(o) o.OddRowFormatting), New Action(Of TableColumnFormatOptions, CellFormat)(Sub(o, f) o.OddRowFormatting = f))
            End Select
        End Function

        ''' <summary> Formats a sheet row of the table as the given row kind. </summary>
        Private Sub FormatRow(sheet As Worksheet, kind As RowType, rowIndex As Integer)
            Dim formats = GetRowFormats(kind)
            If formats.Item1 IsNot Nothing Then
                formats.Item1.ApplyTo(sheet.Range.FromLTRB(mLeftColumnIndex, rowIndex, mRightColumnIndex, rowIndex))
            End If
            For Each column As TableColumn In Columns.Where(Function(c) c.Visible AndAlso Not c.IsHiddenInSheet AndAlso c.DefinedName IsNot Nothing)
                Dim columnFormat As CellFormat = If(column.FormatOptions Is Nothing, Nothing, formats.Item2.Invoke(column.FormatOptions))
                If columnFormat IsNot Nothing Then
                    columnFormat.ApplyTo(sheet(rowIndex, column.GetColumnIndex()))
                End If
            Next
        End Sub

        ''' <summary> Reads a sheet row's formatting back into the row kind's table and column formats. </summary>
        Private Sub ReadRowFormat(kind As RowType, rowIndex As Integer)
            Dim formats = GetRowFormats(kind)
            If formats.Item1 IsNot Nothing Then
                formats.Item1.SetFormat(Worksheet.Range.FromLTRB(mLeftColumnIndex, rowIndex, mRightColumnIndex, rowIndex))
            End If
            For Each column As TableColumn In Columns.Where(Function(c) c.Visible AndAlso Not c.IsHiddenInSheet AndAlso c.DefinedName IsNot Nothing AndAlso c.FormatOptions IsNot Nothing)
                formats.Item3.Invoke(column.FormatOptions, CellFormat.ReadFrom(Worksheet(rowIndex, column.GetColumnIndex())))
            Next
        End Sub

        Private Sub ReadColumnFormat(column As TableColumn)
            column.ReadFromSheet()
        End Sub
    End Class
End Namespace
