' Keeps a spreadsheet table in step with its bound objects: it styles data rows, connects and
' disconnects the table and its visible columns, turns the worksheet selection into source
' objects, and rebuilds the column layout. The methods share the header, data and footer row
' indexes, which UpdateSheetIndexes refreshes. ConnectDefinedName sets the header row index, and
' UpdateStyle does nothing until that index is zero or more. The hidden key column links each
' sheet row to an object in Datasource by its key text.
Namespace Wellalor.RevitAddin.Tables.Data
	''' <summary>
	''' Object Model for all tables in spreadsheet.
	''' </summary>
	Partial Public Class Table
		Inherits ConnectedObject

		''' <summary>
		''' <see cref="Table.UpdateStyle"/>
		''' Update a table's primary formatting 
		''' </summary>
		Public Sub UpdateStyle()
			Dim rowc As Integer
			Dim rowstyle As RowType
			If Not (mHeaderRowIndex >= 0) Then
				Return
			End If
			' The Finally block makes sure EndUpdate matches this BeginUpdate even when formatting
			' fails.
			Worksheet.Workbook.BeginUpdate()
			Try
				' This flag is not cleared here; ConnectDefinedName sets it back to False.
				SetDoNotTrackObjects(True)
				If mDataFirstRowIndex >= 0 And mDataLastRowIndex >= 0 Then
					' Only visible rows advance rowc, so stripes stay even after filtering: rows
					' 10, 11 (hidden) and 12 get odd, skipped and even. Group rows also advance
					' the count.
					rowc = 1
					For row As Integer = mDataFirstRowIndex To mDataLastRowIndex
						If Worksheet.Rows(row).Visible Then
							' A row found in more than one group list takes the first match:
							' flagged, then category, then summary.
							If mSortGroupDataRowIndex.Contains(row) Then
								rowstyle = RowType.FlaggedRow
							ElseIf mSortGroupHeaderRowIndex.Contains(row) Then
								rowstyle = RowType.CategoryRow
							ElseIf mSortGroupFooterRowIndex.Contains(row) Then
								rowstyle = RowType.SummaryRow
							Else
								If (rowc Mod 2 = 0) Then
									rowstyle = RowType.EvenDataRow
								Else
									rowstyle = RowType.OddDataRow
								End If
							End If
							FormatRow(Worksheet, rowstyle, row)
							rowc += 1
						End If
					Next
				End If
				' The footer is styled even when it is hidden.
				If (mFooterRowIndex >= 0) Then
					FormatRow(Worksheet, RowType.BottomRow, mFooterRowIndex)
				End If
			Catch ex As Exception
				Throw New Exceptions.ApplicationException(My.Resources.TableApplicationException, ex)
			Finally
				Worksheet.Workbook.EndUpdate()
			End Try
		End Sub

		''' <summary>
		''' The base object connects first, then each visible column. Hidden columns are skipped
		''' here and in the other per-column loops below.
		''' </summary>
		Public Overrides Sub ConnectWorkbook(ByVal wb As DevExpress.Spreadsheet.IWorkbook)
			MyBase.ConnectWorkbook(wb)
			For Each column As TableColumn In Columns
				If column.Visible Then
					column.ConnectWorkbook(wb)
				End If
			Next
		End Sub

		Public Overrides Sub DisconnectWorkbook(wb As DevExpress.Spreadsheet.IWorkbook)
			Dim chart As DevExpress.Spreadsheet.Charts.Chart
			' Indexes and the chart are refreshed before the chart is removed by its id. Columns
			' disconnect before the base, the reverse of ConnectWorkbook.
			UpdateSheetIndexes(True, True)
			RefreshChart()
			chart = Worksheet.Charts.GetChartById(ChartOptions.ChartId)
			If chart IsNot Nothing Then
				Worksheet.Charts.Remove(chart)
			End If

			For Each column As TableColumn In Me.Columns
				If column.Visible Then
					column.DisconnectWorkbook(wb)
				End If
			Next

			MyBase.DisconnectWorkbook(wb)
		End Sub


		''' <summary>
		''' <see cref="Table.ConnectDefinedName"/>
		''' Set the top row associated with a table and format its column headers
		''' </summary>
		Public Overrides Sub ConnectDefinedName(ByVal worksheet As DevExpress.Spreadsheet.Worksheet, ByVal range As DevExpress.Spreadsheet.Range)
			Dim columnindex As Integer
			Dim cell As DevExpress.Spreadsheet.Cell
			MyBase.ConnectDefinedName(worksheet, range)
			' Header cells sit side by side from the range's left column, one per visible column:
			' left column 2 with three visible columns gives columns 2, 3 and 4.
			mHeaderRowIndex = range.TopRowIndex
			columnindex = range.LeftColumnIndex
			For Each column As TableColumn In Columns
				If Not column.Visible Then
					Continue For
				End If
				cell = worksheet(mHeaderRowIndex, columnindex)
				SetTableFormatting(column, worksheet, cell)
				' The key column is hidden on the sheet, but its cells are still read to find row
				' objects.
				If column.IsKey Then
					worksheet.Columns(column.GetColumnIndex()).Visible = False
				End If
				columnindex += 1
			Next
			UpdateSheetIndexes(True, True)
			SetDoNotTrackObjects(False)
			RefreshLayout()
		End Sub

		Public Overrides Sub UpdateNameToSheet(ByVal tosheet As DevExpress.Spreadsheet.Worksheet)
			MyBase.UpdateNameToSheet(tosheet)
			For Each column As TableColumn In Columns
				If Not column.Visible Then
					Continue For
				End If
				column.UpdateNameToSheet(tosheet)
			Next
		End Sub

		Public Overrides Function Clone() As Object
			' The cloned columns are pointed at the new table and their bound attributes at their
			' own column.
			Dim newtable As Table = DirectCast(MyBase.Clone, Table)
			For Each column As TableColumn In newtable.Columns
				column.Table = newtable
				column.BoundAttribute.Host = column
			Next
			Return newtable
		End Function

		''' <summary>
		''' Maps each selected, in-range data row to the object whose key is in that row's key
		''' column. The result is empty when there is no key column or no datasource.
		''' </summary>
		Public Function GetSelectedObjectsWithRowindex(Optional ByVal includeInvisible As Boolean = False, Optional includeNestedObject As Boolean = False) As Dictionary(Of Integer, Object)
			Dim objs As Dictionary(Of Integer, Object) = New Dictionary(Of Integer, Object)()
			Dim keycolumn As TableColumn = Me.GetKeyColumn()

			If (keycolumn Is Nothing) Or (Datasource Is Nothing) Then
				Return objs
			End If

			If (keycolumn IsNot Nothing) Then
				' The data row bounds are refreshed before they are used to filter the selection.
				UpdateSheetIndexes(False, True)
				For Each range As DevExpress.Spreadsheet.Range In Worksheet.GetSelectedRanges()
					' col is Nothing unless a column's defined-name range is this same range
					' object, and then no nested lookup happens.
					Dim col As TableColumn = Me.Columns.FirstOrDefault(Function(c) c.DefinedName IsNot Nothing AndAlso c.DefinedName.Range Is range)
					For rowno As Integer = range.TopRowIndex To range.BottomRowIndex

						' Rows above the data are skipped. Rows below it end this range, because
						' the row numbers only increase.
						If rowno < Me.mDataFirstRowIndex Then
							Continue For
						End If

						If rowno > Me.mDataLastRowIndex Then
							Exit For
						End If

						If Not Me.Worksheet.Rows(rowno).Visible AndAlso Not includeInvisible Then
							Continue For
						End If

						' When selected ranges overlap, the first entry for a row is kept.
						If objs.ContainsKey(rowno) Then
							Continue For
						End If

						Dim keyval As String = Me.Worksheet(rowno, keycolumn.GetColumnIndex()).Value.ToString()
						Dim obj As Object = Datasource.GetObjectByKey(keyval)
						If obj IsNot Nothing Then
							' If the column's parameter holds an ElementId, the element it names
							' replaces the row object. An invalid id skips the row, and an element
							' that can't be found adds nothing. Every other case adds obj.
							If includeNestedObject AndAlso col IsNot Nothing Then
								Dim nestedObj As Object = col.BoundAttribute.GetObjectFromSource(obj)
								If nestedObj IsNot Nothing AndAlso TypeOf nestedObj Is Autodesk.Revit.DB.Element AndAlso TypeOf col.BoundAttribute Is ElementParameter Then
									Dim param As Autodesk.Revit.DB.Parameter = DirectCast(col.BoundAttribute, ElementParameter).GetParameter(DirectCast(nestedObj, Autodesk.Revit.DB.Element))
									If param IsNot Nothing AndAlso param.StorageType = Autodesk.Revit.DB.StorageType.ElementId Then
										Dim elementId As Autodesk.Revit.DB.ElementId = param.AsElementId()
										If Not (elementId <> Autodesk.Revit.DB.ElementId.InvalidElementId) Then
											Continue For
										End If

										Dim element As Autodesk.Revit.DB.Element = Utils.MyRegistry.ActiveUIDocument.Document.GetElement(elementId)
										If element IsNot Nothing Then
											objs.Add(rowno, element)
										End If
										Continue For
									End If
								End If
							End If
							objs.Add(rowno, obj)
						End If
					Next
				Next
			End If

			Return objs
		End Function

		Public Function GetSelectedObjects(Optional ByVal includeInvisible As Boolean = False, Optional includeNestedObject As Boolean = False) As List(Of Object)
			Return Me.GetSelectedObjectsWithRowindex(includeInvisible, includeNestedObject).Values.ToList()
		End Function

		Public Function GetObjectByRow(ByVal rowindex As Integer) As Object
			Dim keycolumn As TableColumn = Me.GetKeyColumn()

			If (keycolumn IsNot Nothing) Then
				If Me.Datasource IsNot Nothing Then
					' Returns Nothing when there is no key column or no datasource. The key cell's
					' value is cast straight to String.
					Dim keyval As String = DirectCast(Me.Worksheet(rowindex, keycolumn.GetColumnIndex()).Value.ToObject(), String)
					Return Me.Datasource.GetObjectByKey(keyval)
				End If
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Walks Columns in order and places each visible column at the left column plus the number
		''' of visible columns already placed. Left 3 puts the second visible column at 4.
		''' </summary>
		Public Sub UpdateColumns()
			Dim docmgr As DevExpress.Spreadsheet.IWorkbook = Me.Worksheet.Workbook
			Try
				UpdateSheetIndexes(True, True)
				Dim startrow As Integer = mHeaderRowIndex
				Dim insertcount As Integer = 0
				Dim endrow As Integer
				' With a summary section, the moved range reaches down to the footer row.
				If HasSummarySection Then
					endrow = mFooterRowIndex
				Else
					endrow = mDataLastRowIndex
				End If

				Dim processedFieldcount As Integer = 0
				Dim column As TableColumn
				Dim insertpos, columnPos As Integer
				Dim deleterange, formatrange As DevExpress.Spreadsheet.Range
				Dim cell As DevExpress.Spreadsheet.Cell
				For Each column In Columns
					insertpos = mLeftColumnIndex + processedFieldcount
					formatrange = Worksheet.Range.FromLTRB(insertpos, startrow, insertpos, endrow)
					If column.ValidateDefinedName(docmgr) Then
						columnPos = column.GetColumnIndex()
						If column.Visible Then
							' Inserting at insertpos pushes the column's cells one place right,
							' which is why columnPos + 1 is moved back into insertpos and then
							' removed.
							If insertpos <> columnPos Then
								Worksheet.Columns.Insert(insertpos)
								Dim moverange As DevExpress.Spreadsheet.Range = Worksheet.Range.FromLTRB(columnPos + 1, startrow, columnPos + 1, endrow)
								moverange.MoveTo(formatrange)
								Worksheet.Delete(moverange, DevExpress.Spreadsheet.DeleteMode.ShiftCellsUp)
							End If
							processedFieldcount = processedFieldcount + 1
						Else
							' A hidden column that still has a defined name loses its cells and
							' its name, and does not count toward placement.
							deleterange = Worksheet.Range.FromLTRB(columnPos, startrow, columnPos, endrow)
							Worksheet.Delete(deleterange, DevExpress.Spreadsheet.DeleteMode.ShiftCellsUp)
							Worksheet.DefinedNames.Remove(column.DefinedName)
						End If
					ElseIf column.Visible Then
						Worksheet.Columns.Insert(insertpos)
						insertcount = insertcount + 1
						cell = Worksheet(startrow, insertpos)
						SetTableFormatting(column, Worksheet, cell)
						processedFieldcount = processedFieldcount + 1
					End If
				Next
				UpdateSheetIndexes(True, False)
				RefreshLayout()
				' Cell-change events are turned off only when new columns were inserted.
				If insertcount > 0 Then
					SetCellChangesRaiseEvents(False)
				End If
			Catch ex As Exception
				Throw New Exceptions.ApplicationException(My.Resources.TableColumnException, ex)
			End Try
		End Sub

		Public Sub ClearColumnFormat()
			Columns.ForEach(Sub(c) c.FormatOptions.Clear())
		End Sub

		Public Sub ResetSplitRow()
			FormatOptions.SplitLeftPosition = 0
			' The label heading ends one row below the header, e.g. mHeaderRowIndex 4 gives 5.
			FormatOptions.SplitTopPosition = mHeaderRowIndex + 1
		End Sub

	End Class
End Namespace
