' Moves values between worksheet cells and the table's bound Revit data, in both directions, and
' also builds the table's chart. Writing sends images to named pictures anchored on the cell,
' colors to the cell fill, and every other value to formatted text. Reading back goes column by
' column through the bound attributes and counts the values each one accepted. A cell that fails
' is given the built-in Bad style and a hidden comment holding the error, and its earlier style is
' kept in the cell Tag until a later success restores it. The four row and column fields must be
' set before FormatChart runs, because they fix the chart's data range and its position.
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils


Imports DevExpress.Spreadsheet
Imports System.Drawing

Namespace Wellalor.RevitAddin.Tables.Data

   Partial Public Class Table
      Inherits ConnectedObject

      ''' <summary>
      ''' Table row bounds used by FormatChart: startRowIndex anchors the chart's top row, while
      ''' rows dataStartRowIndex through endRowIndex form the category and value series.
      ''' </summary>
      Private startRowIndex As Integer
      Private dataStartRowIndex As Integer
      Private endRowIndex As Integer
      ''' <summary>
      ''' Last table column; a new chart is placed ChartOptions.DistanceToTable columns to its
      ''' right.
      ''' </summary>
      Private endColIndex As Integer

      ''' <summary>
      ''' A null value clears the fill on color-bound columns and clears the value elsewhere. Any
      ''' exception falls back to writing data.ToString(), so a failing null leaves the cell
      ''' untouched.
      ''' </summary>
      Private Sub SetDataIntoCell(cell As Cell, Column As TableColumn, data As Object)
         Try
            If data Is Nothing Then
               Dim t As Type = GetBoundAttributeDataType(Column.BoundAttribute)
               If t Is GetType(Drawing.Color) Then
                  cell.FillColor = Nothing
               Else
                  SetCellValue(cell, Nothing)
               End If
            Else
               Dim t As Type = data.GetType()
               If TypeOf data Is Image Then
                  ' The name combines table, attribute and row, so deleting pictures by that name
                  ' first leaves one picture per attribute and row. The DirectCast expects an
                  ' ObjectAttribute; anything else throws and ends in the ToString fallback.
                  Dim imgName As String = FormatImageName(DirectCast(Column.BoundAttribute, ObjectAttribute).Name, cell.RowIndex)
                  ' Remove all associated pictures
                  For Each p As DevExpress.Spreadsheet.Picture In Worksheet.Pictures.GetPicturesByName(imgName)
                     p.Delete()
                  Next
                  Dim pic As DevExpress.Spreadsheet.Picture = Me.Worksheet.Pictures.AddPicture(DirectCast(data, Image), cell)
                  pic.Name = imgName
                  pic.SetSize(5.0F, 5.0F)
               ElseIf t Is GetType(Drawing.Color) Then
                  cell.FillColor = DirectCast(data, Drawing.Color)
               ElseIf t Is GetType(Autodesk.Revit.DB.Color) Then
                  Dim revitColor As Autodesk.Revit.DB.Color = DirectCast(data, Autodesk.Revit.DB.Color)
                  ' An invalid Revit color clears the fill instead of converting its channels.
                  If revitColor.IsValid Then
                     cell.FillColor = Drawing.Color.FromArgb(revitColor.Red, revitColor.Green, revitColor.Blue)
                  Else
                     cell.FillColor = Nothing
                  End If
               Else
                  ' Other values, including numbers and strings, are formatted by the application
                  ' UI using the column's settings before being written.
                  SetCellValue(cell, MyRegistry.ApplicationUI.DoFormatting(data, Column))
               End If
            End If
         Catch ex As Exception
            If data IsNot Nothing Then cell.SetValue(data.ToString())
         End Try
      End Sub

      ''' <summary>
      ''' The resource format receives the table name, the attribute name and the row index as
      ''' arguments 0, 1 and 2.
      ''' </summary>
      Private Function FormatImageName(attributeName As String, row As Integer) As String
         Return String.Format(My.Resources.WellalorImageNameFormat, Me.Name, attributeName, row)
      End Function

      ''' <summary>
      ''' Reads one sheet row back into the data object, skipping hidden and separator columns. It
      ''' returns how many attributes reported that SetValue succeeded, and each visited cell ends
      ''' up either restored or marked as failed.
      ''' </summary>
      Private Function SetDataIntoSheet(sheet As Worksheet, startRowIndex As Integer, data As Object) As Integer
         Dim dataSetCount As Integer = 0
         For Each column As TableColumn In Columns
            If Not column.Visible Or column.Type Is GetType(ColumnSeparator) Then Continue For
            Dim cell As Cell = sheet(startRowIndex, column.GetColumnIndex())
            Try
               If DirectCast(column.BoundAttribute, ObjectAttribute).SetValue(data, cell.Value.ToObject()) Then
                  dataSetCount = dataSetCount + 1
               End If
               PostFormatCell(cell)
            Catch ex As Exception
               PostFormatCell(cell, ex)
            End Try
         Next
         Return dataSetCount
      End Function

      ''' <summary>
      ''' Success path: it restores any style that the error path saved in Tag, then clears the
      ''' comments and Tag so the next error saves a fresh style.
      ''' </summary>
      Private Sub PostFormatCell(cell As Cell)
         If cell.Tag IsNot Nothing Then
            Dim savedStyle As Style = TryCast(cell.Tag, Style)
            If savedStyle IsNot Nothing Then
               cell.Style = savedStyle
            End If
         End If

         RemoveCellComments(cell)
         cell.Tag = Nothing
      End Sub

      Private Sub PostFormatCell(cell As Cell, E As Exception)
         If E Is Nothing Then
            PostFormatCell(cell)
            Return
         End If

         ' The current style is stashed before the Bad style replaces it, so a later successful
         ' write can put it back.
         cell.Tag = cell.Style
         cell.Style = Worksheet.Workbook.Styles(BuiltInStyleId.Bad)
         RemoveCellComments(cell)

         ' The product name serves as the comment author and also as the bold first line inserted
         ' below.
         Dim author As String = My.Application.Info.ProductName
         Dim cellComment As Comment = Worksheet.Comments.Add(cell, author, E.Message)
         ' Add some text formatting
         cellComment.Visible = False
         Dim commentRuns = cellComment.Runs

         ' Inserting author text at index 0 shifts the other runs, and the run now at index 1 is
         ' styled red, 14-point and bold.
         commentRuns.Insert(0, author + vbCr)
         commentRuns(0).Font.Bold = True

         commentRuns(1).Font.Color = Drawing.Color.Red
         commentRuns(1).Font.Name = "FontName"
         commentRuns(1).Font.Size = 14
         commentRuns(1).Font.Bold = True
      End Sub

      ''' <summary>
      ''' Pairs each visible column's cell in the given row with its bound attribute; the resulting
      ''' list is what SaveDataFromSheet consumes.
      ''' </summary>
      Private Function ReadDataFromSheet(sheet As Worksheet, rowIndex As Integer) As List(Of ObjectAttributeData)
         Return Me.Columns.Where(Function(c) c.IsVisible).Select(Function(c) New ObjectAttributeData() With {.Cell = sheet(rowIndex, c.StartIndex), .ObjectAttribute = c.BoundAttribute}).ToList()
      End Function

      ''' <summary>
      ''' Saves each paired cell into elem, passing force through to SaveData, and counts the saves
      ''' that report success. Each cell is restored on success or marked with the exception message
      ''' on failure.
      ''' </summary>
      Private Function SaveDataFromSheet(elem As Object, columnDatas As List(Of ObjectAttributeData), force As Boolean) As Integer
         Dim dataCount As Integer = 0
         For Each data In columnDatas
            Dim cell As Cell = data.Cell
            Try
               If data.SaveData(elem, force) Then dataCount += 1

               ' Post format the cell
               PostFormatCell(data.Cell)

            Catch ex As Exception
               PostFormatCell(cell, ex)
            End Try

         Next

         Return dataCount
      End Function

      ''' <summary>
      ''' Reduces a group of objects to one value for the column. A null or empty group throws. Min,
      ''' Max, Average and Sum are allowed only on Double or Integer attributes and throw for other
      ''' types before any calculation runs.
      ''' </summary>
      Private Function getGroupByKey(column As TableColumn, obj As ICollection(Of Object)) As Object
         If obj Is Nothing OrElse obj.Count = 0 Then Throw New InvalidArgumentException(My.Resources.NullArgument)
         Dim dataType As Type = column.BoundAttribute.GetAttributeType()
         Dim boundData As List(Of Object) = obj.Select(Function(n) column.BoundAttribute.GetData(n)).ToList()

         ' Check if we have a valid calculation for the current column type
         If (column.CalculationType <> CalculationType.Standard And column.CalculationType <> CalculationType.Count) AndAlso
            (dataType <> GetType(Double) And dataType <> GetType(Integer)) Then
            Throw New Wellalor.RevitAddin.Tables.Exceptions.InvalidOperationException(String.Format(My.Resources.FormatColumnCalculationTypeNotSupported, column.CalculationType, dataType.Name))
         End If

         Select Case column.CalculationType
            Case CalculationType.Standard
               ' A Count special parameter yields the group size even under Standard. Otherwise a
               ' shared value is returned: 3,3,3 gives 3, but 3,4 gives Nothing.
               If TypeOf column.BoundAttribute Is SpecialParameter AndAlso DirectCast(column.BoundAttribute, SpecialParameter).SpecialType = SpecialParameterType.Count Then
                  Return obj.Count
               ElseIf boundData.Distinct().Count() = 1 Then
                  Return boundData(0)
               Else
                  Return Nothing
               End If
            Case CalculationType.Count
               Return obj.Count
            Case CalculationType.Min
               Return boundData.Min()
            Case CalculationType.Max
               Return boundData.Max
            Case CalculationType.Average
               ' Nullable Average and Sum skip Nothing entries, so the values 2, 4 and Nothing
               ' average to 3. An Integer average comes back as a Double.
               If dataType Is GetType(Double) Then
                  Return boundData.Cast(Of Double?).Average()
               Else
                  Return boundData.Cast(Of Integer?).Average()
               End If
            Case CalculationType.Sum
               If dataType Is GetType(Double) Then
                  Return boundData.Cast(Of Double?).Sum()
               Else
                  Return boundData.Cast(Of Integer?).Sum()
               End If
            Case Else
               Throw New NotSupportedException(My.Resources.UnableToApplyCalculation)
         End Select
      End Function

      ''' <summary>
      ''' Runs only when some column is bound to the chart category or material and the datasource
      ''' is an ElementCollection with filter data. Categories already set plus new DocData means no
      ''' update. Without categories, they are taken from the DocData elements, which must all be
      ''' Elements for the Cast to succeed.
      ''' </summary>
      Private Sub RequestChartData(DocData As List(Of Object))

         If Columns.Exists(Function(col) col.BoundAttribute Is Revit.ChartCategory Or col.BoundAttribute Is Revit.ChartMaterial) Then
            Dim FilterDatasource As ElementCollection = TryCast(Datasource, ElementCollection)
            If FilterDatasource IsNot Nothing AndAlso FilterDatasource.FilterData IsNot Nothing Then
               Dim FilterCategories = FilterDatasource.FilterData.Categories
               ' Categories list not empty and new doc data not empty, or
               ' categories list empty and new doc data empty, don't update
               If FilterCategories.Count > 0 And DocData IsNot Nothing Then Return
               If FilterCategories.Count = 0 AndAlso DocData IsNot Nothing Then
                  FilterCategories = DocData _
                    .Cast(Of Element)() _
                    .Where(Function(e) e.Category IsNot Nothing) _
                    .Select(Function(e) CType(e.Category.Id.IntegerValue, BuiltInCategory)) _
                    .Distinct().ToList()
               End If
               ' With DocData Nothing, the filter's own categories are used unchanged.
               For Each builtInCategory In FilterCategories
                  MyRegistry.DocumentDataSupplier.SetupChartOptions(MyRegistry.ActiveUIDocument.Document, builtInCategory)
               Next
            End If
         End If
      End Sub

      ''' <summary>
      ''' Looks up the existing chart by its stored ID. When charting is enabled it requires a
      ''' visible category column and uses the first column bound to neither chart attribute as the
      ''' values, throwing if either column is missing or hidden. When disabled, it removes any
      ''' existing chart.
      ''' </summary>
      Private Sub FormatChart()
         Dim Chart As DevExpress.Spreadsheet.Charts.Chart = Worksheet.Charts(ChartOptions.ChartID)

         If ChartOptions.Enabled Then
            Dim catCol As TableColumn = Columns.FirstOrDefault(Function(c) c.BoundAttribute Is Revit.ChartCategory)
            If catCol Is Nothing OrElse Not catCol.Visible Then Throw New InvalidDataException(My.Resources.NoDocument)

            Dim catRange As Range = Worksheet.Range.FromLTRB(catCol.GetColumnIndex(),
                                                             dataStartRowIndex,
                                                             catCol.GetColumnIndex(),
                                                             endRowIndex)

            Dim valCol As TableColumn = Columns.FirstOrDefault(Function(c) c.BoundAttribute IsNot Revit.ChartCategory AndAlso c.BoundAttribute IsNot Revit.ChartMaterial)
            If valCol Is Nothing OrElse Not valCol.Visible Then Throw New InvalidDataException(My.Resources.ChartVisibleCategoryMaterial)

            Dim valRange As Range = Worksheet.Range.FromLTRB(valCol.GetColumnIndex(),
                                                             dataStartRowIndex,
                                                             valCol.GetColumnIndex(),
                                                             endRowIndex)
            If Chart Is Nothing Then
               Chart = Worksheet.Charts.Add(ChartOptions.ChartType)
               Chart.TopLeftCell = Me.Worksheet(startRowIndex, endColIndex + ChartOptions.DistanceToTable)

               ' The chart height follows the table's row count, clamped to 5–20: rows 10 to 12
               ' give 3, raised to 5, while 50 rows are cut to 20. The chart is 12 columns wide.
               Dim serieRangeSpan As Integer = Math.Min(Math.Max(endRowIndex - startRowIndex + 1, 5), 20)

               Chart.BottomRightCell = Me.Worksheet(Chart.TopLeftCell.RowIndex + serieRangeSpan, Chart.TopLeftCell.ColumnIndex + 12)
               Chart.Style = DevExpress.Spreadsheet.Charts.ChartStyle.Color
               Chart.Outline.SetNoFill()
               Chart.Outline.SetNoFill()
               ' Storing the generated name lets later calls find and reuse this chart instead of
               ' adding another.
               ChartOptions.ChartID = Chart.Name
            End If
            ' Clearing before adding keeps exactly one series that reflects the current range.
            Chart.Series.Clear()
            Chart.Series.Add(catRange, valRange)
         Else
            If Chart IsNot Nothing Then
               Worksheet.Charts.Remove(Chart)
            End If
         End If
      End Sub

      ''' <summary>
      ''' Normalizes a value into a plain comparable form. Colors become ARGB integers, so an opaque
      ''' pure red becomes -65536, and an invalid Revit color becomes Nothing. Materials, categories
      ''' and ids become their integer id; enums, numbers, Booleans and dates pass through
      ''' unchanged; anything else becomes its string.
      ''' </summary>
      Private Function ConvertFromRevitData(data As Object) As Object
         If data Is Nothing Then Return Nothing
         Dim dataType As Type = data.GetType()

         Select Case True
            Case dataType Is GetType(Drawing.Color)
               Dim val As Drawing.Color = DirectCast(data, Drawing.Color)
               Return val.ToArgb
            Case dataType Is GetType(Autodesk.Revit.DB.Color)
               Dim val As Autodesk.Revit.DB.Color = DirectCast(data, Autodesk.Revit.DB.Color)
               If val.IsValid = False Then Return Nothing
               Dim newVal = Drawing.Color.FromArgb(val.Red, val.Green, val.Blue)
               Return newVal.ToArgb
            ' Matching is on the exact runtime type, so a type that only derives from these falls
            ' through to the later cases.
            Case dataType Is GetType(Material)
               Return DirectCast(data, Element).Id.IntegerValue
            Case dataType Is GetType(Category)
               Return DirectCast(data, Category).Id.IntegerValue
            Case dataType Is GetType(ElementId)
               Return DirectCast(data, ElementId).IntegerValue
            Case dataType.IsEnum
               Return data
            Case MyRegistry.ApplicationUI.IsNumeric(data)
               Return data
            Case dataType Is GetType(Boolean)
               Return data
            Case dataType Is GetType(DateTime)
               Return data
            Case Else
               Return data.ToString()
         End Select
      End Function


   End Class

End Namespace
