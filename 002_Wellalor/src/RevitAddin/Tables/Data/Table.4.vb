' Lays out a table's rows in a DevExpress worksheet and reads them back. It writes bound objects'
' values or calculation formulas into body rows, writes group header and summary rows with
' aggregate formulas, applies formats by row kind, reads formats back from the sheet, and converts
' cell contents into attribute values. Formatting is always two layers, chosen by a
' HeaderFooterOption: the table-level RangeFormat covers the whole row, then each shown column's
' CellFormat is applied to its own cell. The row index fields and mapping lists are shared state;
' they must be set before body rows are written with formatting.
#Region " Imports "

Imports DevExpress.Spreadsheet

Imports Wellalor.RevitAddin.Tables.Enums
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils

Imports Column = Wellalor.RevitAddin.Tables.Data.TableColumn

Imports ExcelCellRange = DevExpress.Spreadsheet.Range
Imports CellObject = DevExpress.Spreadsheet.Cell
Imports ExcelGrid = DevExpress.Spreadsheet.Worksheet

#End Region


Namespace Wellalor.RevitAddin.Tables.Data

    Partial Public Class Table
        Inherits ConnectedObject

#Region " Variables "

        ''' <summary>
        ''' Worksheet row of the column header; it is the fallback reference row for alternating
        ''' body shading when all three mapping lists are empty.
        ''' </summary>
        Private _headerCellRowIndex As Integer
        ''' <summary>
        ''' First and last body rows that UpdateRowValues walks; a negative value in either makes
        ''' UpdateRowValues do nothing.
        ''' </summary>
        Private _firstTableCellRowIndex As Integer
        Private _lastTableCellRowIndex As Integer
        ''' <summary>
        ''' Row indices whose last entry anchors the alternating shading in WriteRowValues. Header
        ''' rows are checked first, then detail rows, then footer rows. These lists are read without
        ''' a null check, so they must exist before any formatted write.
        ''' </summary>
        Private _headerMapping As List(Of Integer)
        Private _footerMapping As List(Of Integer)
        Private _detailMapping As List(Of Integer)

#End Region


        ''' <summary>
        ''' Returns True if the visible cells of the starting row and the next two rows are empty
        ''' </summary>
        ''' <param name="startingRow">Index of the starting row</param>
        ''' <returns></returns>
        Private Function AreRowsEmpty(ByVal startingRow As Integer) As Boolean
            ' A negative start row is treated as empty, so callers can probe above the sheet
            ' without an error. Otherwise three rows are checked: a start of 10 covers rows 10, 11
            ' and 12.
            Const ExtraRowsToCheck As Integer = 2
            If startingRow < 0 Then Return True

            For rowIndex As Integer = startingRow To startingRow + ExtraRowsToCheck
                For Each column As Column In Columns
                    If Not column.Visible Then Continue For

                    Dim colIndex As Integer = column.GetColumnIndex()
                    Dim cell As CellObject = Worksheet(rowIndex, colIndex)
                    ' A cell counts as filled if it has either a value or a formula, so a formula
                    ' that shows nothing still blocks. Only visible columns are looked at.
                    If Not (cell.Value.IsEmpty And String.IsNullOrEmpty(cell.Formula)) Then
                        Return False
                    End If
                Next
            Next

            Return True
        End Function

        ''' <summary>
        ''' Writes the values of the bound objects in every table row that has a key value
        ''' </summary>
        Private Sub UpdateRowValues(ByVal skipTaggedCells As Boolean)
            ' The grouping column's text is the key that links a sheet row to its bound object;
            ' without it no row can be matched.
            Dim keyColumn As Column = GroupingColumn
            If keyColumn Is Nothing Then Exit Sub

            If _firstTableCellRowIndex < 0 Or _lastTableCellRowIndex < 0 Then Exit Sub

            For rowIndex As Integer = _firstTableCellRowIndex To _lastTableCellRowIndex
                ' Rows with blank keys, such as header, summary or spacer rows inside the range,
                ' are skipped, as are keys that give no object.
                Dim keyValue As String = Worksheet(rowIndex, keyColumn.GetColumnIndex()).Value.ToString()
                If String.IsNullOrEmpty(keyValue) Then Continue For

                Dim dataObject As Object = DbObjects(keyValue)
                If dataObject Is Nothing Then Continue For

                ' valuesOnly is True, so the row's formatting, number formats and cell contents
                ' are not reset; only values and formulas are refreshed.
                WriteRowValue(Worksheet, rowIndex, dataObject, skipTaggedCells, True)
            Next
        End Sub

        Private Sub ApplyHeaderFormat(Optional ByVal applyToAll As Boolean = False)
            ' The header row gets the table and column formats first. Each column's own
            ' ApplyFormatting runs afterwards.
            ApplyRowFormat(Worksheet, HeaderFooterOption.Header, _headerCellRowIndex)
            Columns.ForEach(Sub(column) column.ApplyFormatting(applyToAll))
        End Sub

        Private Sub ApplyRowFormat(ByVal sheet As ExcelGrid, ByVal formatOption As HeaderFooterOption, ByVal rowIndex As Integer)
            ' Order matters: the table-wide format is laid over the whole row first, and the
            ' per-column cell formats are then applied on top of it.
            Dim rowRange As ExcelCellRange = GetRowRange(rowIndex)
            GetRangeFormatOption(formatOption).ApplyTo(rowRange)

            Columns.ForEach(Sub(column) ApplyCellFormat(rowIndex, column, formatOption))
        End Sub

        ''' <summary>
        ''' Maps a row kind to the table-level format. Header maps to HeaderStyle, while the
        ''' column-level counterpart uses HeaderFormatting. Any value not listed raises
        ''' InvalidDataException with the resource message.
        ''' </summary>
        Private Function GetRangeFormatOption(ByVal cellFormattingOption As HeaderFooterOption) As RangeFormat
            Select Case cellFormattingOption
                Case HeaderFooterOption.AlternateBody
                    Return FormatOptions.AlternateBodyTextFormatting
                Case HeaderFooterOption.Title
                    Return FormatOptions.TitleFormatting
                Case HeaderFooterOption.GroupFooter
                    Return FormatOptions.GroupFooterFormatting
                Case HeaderFooterOption.GroupHeader
                    Return FormatOptions.GroupHeaderFormatting
                Case HeaderFooterOption.Body
                    Return FormatOptions.BodyTextFormatting
                Case HeaderFooterOption.Footer
                    Return FormatOptions.FooterFormatting
                Case HeaderFooterOption.Header
                    Return FormatOptions.HeaderStyle
                Case Else
                    Throw New InvalidDataException(String.Format(My.Resources.InvalidRangeFormatType, cellFormattingOption))
            End Select
        End Function

        ''' <summary>
        ''' Column-level twin of GetRangeFormatOption. The result may be Nothing, and
        ''' ApplyCellFormat treats that as "leave the cell alone".
        ''' </summary>
        Private Function GetCellFormat(ByVal column As Column,
                                       ByVal cellFormattingOption As HeaderFooterOption) As CellFormat
            Select Case cellFormattingOption
                Case HeaderFooterOption.AlternateBody
                    Return column.FormatOptions.AlternateBodyTextFormatting
                Case HeaderFooterOption.Title
                    Return column.FormatOptions.TitleFormatting
                Case HeaderFooterOption.GroupFooter
                    Return column.FormatOptions.GroupFooterFormatting
                Case HeaderFooterOption.GroupHeader
                    Return column.FormatOptions.GroupHeaderFormatting
                Case HeaderFooterOption.Body
                    Return column.FormatOptions.BodyTextFormatting
                Case HeaderFooterOption.Footer
                    Return column.FormatOptions.FooterFormatting
                Case HeaderFooterOption.Header
                    Return column.FormatOptions.HeaderFormatting
                Case Else
                    Throw New InvalidDataException(String.Format(My.Resources.InvalidRangeFormatType, cellFormattingOption))
            End Select
        End Function

        ''' <summary>
        ''' Reads the formatting of a row back into the table and column format options
        ''' </summary>
        Private Sub ReadRowFormat(ByVal cellFormattingOption As HeaderFooterOption, ByVal rowIndex As Integer)
            ' Inverse of ApplyRowFormat: the row's current look is captured into the table format,
            ' then into each shown column's format for the same row kind.
            Dim rangeFormat As RangeFormat = GetRangeFormatOption(cellFormattingOption)
            rangeFormat.ReadFrom(GetRowRange(rowIndex))

            For Each column As Column In Columns
                ' Columns that are invisible or hidden in the sheet keep their stored format,
                ' because their cells are not displayed.
                If Not (column.Visible And Not column.IsHiddenInSheet) Then Continue For

                Dim cell As CellObject = Worksheet.Cells(rowIndex, column.GetColumnIndex())
                ' Cells tagged with a spreadsheet Style are skipped, so their formatting is not
                ' copied into the column's options.
                If TypeOf cell.Tag Is DevExpress.Spreadsheet.Style Then Continue For

                Dim columnFormat As CellFormat = CellFormat.FromCell(cell)
                Select Case cellFormattingOption
                    Case HeaderFooterOption.Header
                        column.FormatOptions.HeaderFormatting = columnFormat
                    Case HeaderFooterOption.Footer
                        column.FormatOptions.FooterFormatting = columnFormat
                    Case HeaderFooterOption.Title
                        column.FormatOptions.TitleFormatting = columnFormat
                    Case HeaderFooterOption.AlternateBody
                        column.FormatOptions.AlternateBodyTextFormatting = columnFormat
                    Case HeaderFooterOption.GroupFooter
                        column.FormatOptions.GroupFooterFormatting = columnFormat
                    Case HeaderFooterOption.GroupHeader
                        column.FormatOptions.GroupHeaderFormatting = columnFormat
                    Case HeaderFooterOption.Body
                        column.FormatOptions.BodyTextFormatting = columnFormat
                    Case Else
                        Throw New InvalidDataException(String.Format(My.Resources.InvalidRangeFormatType, cellFormattingOption))
                End Select
            Next
        End Sub

        Private Sub ApplyCellFormat(ByVal rowIndex As Integer, ByVal column As Column, ByVal cellFormattingOption As HeaderFooterOption)
            ' Same visibility rule as ReadRowFormat, so applying and reading formats touch the
            ' same set of cells.
            If Not (column.Visible And Not column.IsHiddenInSheet) Then Exit Sub

            Dim columnFormat As CellFormat = GetCellFormat(column, cellFormattingOption)
            If columnFormat Is Nothing Then Exit Sub

            Dim cell As CellObject = Worksheet.Cells(rowIndex, column.GetColumnIndex())
            columnFormat.ApplyTo(cell)
        End Sub

        ''' <summary>
        ''' Passing GroupHeader makes WriteSummaryRow stop before any formula. The 0..0 row range
        ''' and the count are therefore never used; only the text in the first column and the
        ''' formats are written.
        ''' </summary>
        Private Sub WriteGroupHeader(ByVal sheet As ExcelGrid, ByVal rowIndex As Integer, ByVal text As String)
            WriteSummaryRow(sheet, 0, 0, rowIndex, True, False, text, 0, HeaderFooterOption.GroupHeader)
        End Sub

        ''' <summary>
        ''' Writes a header or summary row with its text and the calculated totals of the columns
        ''' </summary>
        Private Sub WriteSummaryRow(ByVal sheet As ExcelGrid, ByVal startRow As Integer, ByVal endRow As Integer, ByVal rowIndex As Integer,
                                    ByVal showText As Boolean, ByVal showCount As Boolean, ByVal text As String, ByVal count As Integer,
                                    ByVal cellFormattingOption As HeaderFooterOption)
            ' Row and cell formats are applied before values, and each visible cell also receives
            ' its column's number format, including cells that get no content.
            ApplyRowFormat(sheet, cellFormattingOption, rowIndex)

            For Each column As Column In Columns
                If Not column.Visible Then Continue For

                Dim columnIndex As Integer = column.GetColumnIndex()
                Dim cell As CellObject = sheet(rowIndex, columnIndex)
                cell.NumberFormat = column.NumberFormat

                ' Columns after the first with Standard calculation get only formatting. The first
                ' column gets past this check even when it is Standard, so it can carry the label.
                If Columns.IndexOf(column) > 0 And column.CalculationType = CalculationType.Standard Then Continue For

                ' Index 0 means the first entry of Columns even when that column is invisible. In
                ' that case the earlier visibility check skips it and no label is written. When
                ' text or count is requested, the label replaces any total in that column.
                If Columns.IndexOf(column) = 0 Then
                    If showText Or showCount Then
                        cell.Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                        If Not showCount Then
                            cell.Value = text
                        Else
                            cell.SetValue(String.Format("", count, If(showText, String.Format("", text), String.Empty)))
                        End If
                        Continue For
                    End If
                End If

                If cellFormattingOption = HeaderFooterOption.GroupHeader Then Continue For

                ' Single-column range from startRow to endRow. For column index 3 and rows 5 to
                ' 12, it covers the cells of that column in rows 5 through 12.
                Dim totalRange As ExcelCellRange = sheet.Range.FromLTRB(columnIndex, startRow, columnIndex, endRow)
                Dim formulaType As Formulas = Formulas.None

                Select Case column.CalculationType
                    Case CalculationType.Average
                        formulaType = Formulas.AVERAGE
                    Case CalculationType.Max
                        formulaType = Formulas.MAX
                    ' Count and Sum share one aggregate. A Standard column is totalled only when
                    ' it is bound to a Count special parameter; every other Standard column, and
                    ' any unlisted calculation type, stays None and gets no formula.
                    Case CalculationType.Count, CalculationType.Sum
                        formulaType = Formulas.SUBSUM
                    Case CalculationType.Standard
                        If TypeOf column.BoundAttribute Is SpecialParameter AndAlso DirectCast(column.BoundAttribute, SpecialParameter).ParameterType = SpecialParameterType.Count Then
                            formulaType = Formulas.SUBSUM
                        End If
                    Case CalculationType.Min
                        formulaType = Formulas.MIN
                End Select

                If formulaType = Formulas.None Then Continue For

                cell.Formula = BuildFormula(formulaType, totalRange)
            Next
        End Sub

        ''' <summary>
        ''' Wraps one object in a list so single-object rows share the multi-object path. rowIndex
        ''' is passed by value here, so the ByRef on WriteRowValues cannot change the caller's
        ''' variable.
        ''' </summary>
        Private Sub WriteRowValue(ByVal sheet As ExcelGrid, ByVal rowIndex As Integer, ByVal value As Object,
                                  Optional ByVal skipTaggedCells As Boolean = False, Optional ByVal valuesOnly As Boolean = False)
            Dim values As New List(Of Object)
            values.Add(value)
            Me.WriteRowValues(sheet, rowIndex, values, skipTaggedCells, valuesOnly)
        End Sub

        ''' <summary>
        ''' Writes the values or calculation formulas of all visible columns in a row
        ''' </summary>
        Private Sub WriteRowValues(ByVal sheet As ExcelGrid, ByRef rowIndex As Integer, ByVal values As List(Of Object),
                                   Optional ByVal skipTaggedCells As Boolean = False, Optional ByVal valuesOnly As Boolean = False)
            If Not valuesOnly Then
                ' Shading parity is measured from the last recorded mapping row. Header mappings
                ' are checked first, then detail, then footer, and the header row is the fallback.
                Dim referenceRow As Integer = _headerCellRowIndex
                If _headerMapping.Count > 0 Then
                    referenceRow = _headerMapping.Last()
                ElseIf _detailMapping.Count > 0 Then
                    referenceRow = _detailMapping.Last()
                ElseIf _footerMapping.Count > 0 Then
                    referenceRow = _footerMapping.Last()
                End If

                ' An even distance from the reference gets AlternateBody and an odd one gets Body.
                ' With reference row 4, row 6 (distance 2) is AlternateBody and row 5 is Body.
                ' Negative distances keep the same parity, because -2 Mod 2 is 0.
                Dim rowFormat As HeaderFooterOption = If((rowIndex - referenceRow) Mod 2 = 0, HeaderFooterOption.AlternateBody, HeaderFooterOption.Body)
                ApplyRowFormat(sheet, rowFormat, rowIndex)
            End If

            For Each column As Column In Columns
                If Not column.Visible Then Continue For

                Dim cell As CellObject = sheet(rowIndex, column.GetColumnIndex())
                ' Tagged cells are left untouched when requested, so neither their value nor their
                ' formula is overwritten.
                If skipTaggedCells AndAlso cell.Tag IsNot Nothing Then Continue For

                ' A full write clears the cell before setting its number format; a values-only
                ' refresh keeps the existing content settings.
                If Not valuesOnly Then
                    ResetCell(cell)
                    cell.NumberFormat = column.NumberFormat
                End If

                ' Every visible column's BoundAttribute is dereferenced here, so it must not be
                ' Nothing. A calculated column always gets a fresh formula for this row, whatever
                ' the cell held before.
                If Not String.IsNullOrEmpty(column.BoundAttribute.CalcFunction) Then
                    Try
                        cell.Formula = CalculationAttribute.GetFormula(column.BoundAttribute, rowIndex, Columns)
                    Catch ex As Exception
                        SetCellError(cell, ex)
                    End Try
                    Continue For
                End If

                ' When the global setting to ignore formula cells is on, a formula already in the
                ' cell is kept and no value is written. Otherwise the formula is cleared and the
                ' bound value is written.
                If Not cell.HasFormula OrElse Not My.Settings.GlobalSettings.IgnoreCellWithFormulaOnUpdate Then
                    ' Remove existing calculation leftover if any
                    cell.Formula = String.Empty

                    Dim paramValue As Object = GetColumnValue(column, values)
                    SetCellValue(cell, column, paramValue)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Converts the content of a cell to a value of the attribute's type
        ''' </summary>
        Private Function ReadCellValue(ByVal cell As CellObject, ByVal calcAttribute As ObjectAttribute) As Object
            ' Colour attributes are read from the cell's fill, not its value. An empty fill yields
            ' Nothing, so an unfilled cell means "no colour".
            If calcAttribute.GetAttributeType() = GetType(System.Drawing.Color) Then
                If cell.FillColor = System.Drawing.Color.Empty Then Return Nothing
                Return cell.FillColor
            ElseIf calcAttribute.GetAttributeType() = GetType(Autodesk.Revit.DB.Color) Then
                If cell.FillColor = System.Drawing.Color.Empty Then Return Nothing
                Dim fillColor As System.Drawing.Color = cell.FillColor
                ' Only the red, green and blue channels are carried over to the Revit colour;
                ' alpha is dropped.
                Return New Autodesk.Revit.DB.Color(fillColor.R, cell.FillColor.G, cell.FillColor.B)
            ElseIf calcAttribute.GetAttributeType() = GetType(Autodesk.Revit.DB.Material) Then
                ' Materials are matched by name, using the cell's displayed text, in the active
                ' Revit document.
                Return ElementUtils.GetElementByName(Of Autodesk.Revit.DB.Material)(MyRegistry.ActiveUIDocument.Document, cell.Value.ToString())
            End If

            ' For any other attribute type, the underlying .NET object of the cell value is
            ' returned without conversion.
            Return cell.Value.ToObject()
        End Function

    End Class

End Namespace
