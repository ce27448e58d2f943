' Rebuilds a table's worksheet layout after its column set changes, keeping the table's defined
' name, its cached row and column indexes and each column's defined name in step with the sheet.
' UpdateColumns does the work inside one workbook update. It refreshes cached indexes through
' UpdateSheetIndexes, then moves, inserts or deletes sheet columns for each requested column. It
' then recomputes column indexes and sets visibility and width in UpdateColumns2.
' UpdateSheetIndexes finds the data rows by walking down from the header until IsInsertableColumn
' holds, and moves stored sort-group rows and the grand-total range by the header's shift.
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Data

	Partial Public Class Table
		Inherits ConnectedObject


		''' <summary>
		''' Replaces the column set, matching requested columns to current Columns by ID. It throws
		''' when changes are not allowed or the list is null or empty. Without a defined name the
		''' list is only stored. Failures inside the update are wrapped in an ApplicationException,
		''' and EndUpdate always runs.
		''' </summary>
		Public Sub UpdateColumns(ByVal tablecolumns As TableColumnCollection)
			If Not AllowChangeColumns Then
				Throw New Exceptions.InvalidOperationException("")
			End If

			If tablecolumns Is Nothing OrElse tablecolumns.Count = 0 Then
				Throw New Exceptions.InvalidArgumentException("")
			End If

			If DefinedName Is Nothing Then
				Columns = tablecolumns
				Return
			End If

			Dim workbook As IWorkbook = Worksheet.Workbook
			workbook.BeginUpdate()
			Try
				' Both index sets are refreshed first, so ri, rcol and mLeftColumnIndex describe
				' the sheet as it is now.
				Worksheet.Workbook.Calculate()
				UpdateSheetIndexes(True, True)

				Dim ri As Integer = mHeaderRowIndex
				Dim colcursor As Integer = 0
				' Each moved, inserted or deleted column spans from the header down to the footer
				' when a grand total is shown, else to the last data row.
				Dim rcol As Integer = If(ShowGrandTotal, mFooterRowIndex, mDataLastRowIndex)

				Dim insertcolindexspan As Integer = 0
				Dim objcol As TableColumn = GetKeyColumn()
				' The key column is unhidden before rearranging; UpdateColumns2 hides it again.
				If objcol IsNot Nothing Then
					Worksheet _
						.Columns(objcol.GetColumnIndex()) _
						.Visible = True
				End If

				Dim i As Integer
				Dim newcolindex As Integer

				For index As Integer = 0 To tablecolumns.Count - 1
					' Columns are laid out left to right from the table's leftmost column in the
					' order of tablecolumns. With mLeftColumnIndex = 3 and two columns already placed,
					' the next one goes to column 5.
					newcolindex = mLeftColumnIndex + insertcolindexspan
					Dim newcolrange As Range = Worksheet _
						.Range _
						.FromLTRB(newcolindex, ri, newcolindex, rcol)

					Dim tblcol As TableColumn = tablecolumns(index)
					Dim column As TableColumn = Columns _
						.FirstOrDefault(
						Function(col As TableColumn)
							Return col.ID = tblcol.ID
						End Function)

					' For an existing column, a key column stays in place and remains in Columns.
					' Otherwise a column whose defined name still validates is moved or deleted,
					' and one whose name does not validate gets a fresh sheet column.
					If column IsNot Nothing Then
						If column.IsKey Then
							Continue For
						End If

						If column.ValidateDefinedName(workbook) Then
							Dim existingcolindex As Integer = column.GetColumnIndex()
							If tblcol.IsDataLinked Then
								If newcolindex <> existingcolindex Then
									Dim existingcolrange As Range

									' Inserting at newcolindex pushes the old column one right,
									' hence existingcolindex + 1. E.g. existing 7, target 4:
									' insert at 4, move cells now at 8 to 4, then delete 8
									' shifting left.
									Worksheet.Columns.Insert(newcolindex)
									existingcolrange = Worksheet _
										.Range _
										.FromLTRB(
											existingcolindex + 1,
											ri, existingcolindex + 1,
											rcol)
									existingcolrange.MoveTo(newcolrange)
									Worksheet.DeleteCells(
										existingcolrange,
										DeleteMode.ShiftCellsLeft)
								End If

								' The requested column takes over the existing defined name, so
								' the sheet cells keep their name.
								tblcol.ConnectDefinedName(column.DefinedName)
								insertcolindexspan += 1
							Else
								' A column no longer data-linked loses its cells and defined name
								' and takes no slot, so insertcolindexspan does not grow.
								Dim todeletecolrange As Range = Worksheet _
									.Range _
									.FromLTRB(
										existingcolindex,
										ri,
										existingcolindex,
										rcol)
								Worksheet.DeleteCells(todeletecolrange, DeleteMode.ShiftCellsLeft)
								Worksheet.DefinedNames.Remove(column.DefinedName)
							End If
						Else
							If tblcol.IsDataLinked Then
								Worksheet.Columns.Insert(newcolindex)
								' colcursor counts inserted sheet columns; any count above zero
								' triggers OnFirstColumnAdded at the end.
								colcursor += 1
								Dim targetcell As Cell = Worksheet(ri, newcolindex)
								tblcol.ConnectDefinedName(
										Worksheet,
										targetcell)
								insertcolindexspan += 1
							End If
						End If

						' After matching, Columns holds only old columns absent from tablecolumns,
						' plus skipped key columns, for the next loop.
						Columns.Remove(column)
					Else
						Worksheet.Columns.Insert(newcolindex)
						colcursor += 1
						Dim targetcell As Cell = Worksheet(ri, newcolindex)
						tblcol.ConnectDefinedName(
								Worksheet,
								targetcell)
						insertcolindexspan += 1
					End If
				Next

				' Leftover old data-linked columns lose their cells and defined names; key columns
				' are skipped.
				For Each tblcol As TableColumn In Columns
					If tblcol.IsKey Then
						Continue For
					End If

					If Not tblcol.IsDataLinked Then
						Continue For
					End If

					i = tblcol.GetColumnIndex()
					Worksheet.DeleteCells(
						Worksheet _
							.Range _
							.FromLTRB(i, ri, i, rcol),
						DeleteMode.ShiftCellsLeft)

					Worksheet.DefinedNames.Remove(tblcol.DefinedName)
				Next

				Columns = tablecolumns

				' Only column indexes are recomputed, since the loops insert and delete columns
				' but no rows.
				UpdateSheetIndexes(True, False)
				EndSheetUpdate(True)
				UpdateColumns2()

				If colcursor > 0 Then
					OnFirstColumnAdded(False)
				End If
			Catch ex As Exception
				Throw New Exceptions.ApplicationException(
					"", ex)
			Finally
				workbook.EndUpdate()
			End Try
		End Sub

		Private Function GetCurrentSelection() As Boolean
		End Function

		''' <summary>
		''' Key and hidden-in-sheet columns are hidden; a visible column uses a positive
		''' WidthInPixel as-is, and zero or less falls back to AutoFit.
		''' </summary>
		Private Sub UpdateColumns2()
			For Each tblcol As TableColumn In Columns
				If Not tblcol.IsDataLinked Then
					Continue For
				End If

				Dim column As Column = Worksheet.Columns(tblcol.GetColumnIndex())
				column.Visible = Not (tblcol.IsKey Or tblcol.IsHiddenInSheet)
				If Not column.Visible Then
					Continue For
				End If

				If tblcol.WidthInPixel > 0 Then
					column.WidthInPixels = tblcol.WidthInPixel
					Continue For
				End If

				column.AutoFit()
			Next
		End Sub

		''' <summary>
		''' Column indexes are recomputed when asked or when either cached edge is -1; row indexes
		''' when asked or when the header is -1. Columns whose GetColumnIndex throws are skipped.
		''' The defined name's range is then reset from the cached indexes.
		''' </summary>
		Private Sub UpdateSheetIndexes(ByVal updatecolumns As Boolean, ByVal updaterows As Boolean)
			Dim ld As List(Of Integer)
			Dim lt As List(Of Integer)
			Dim shift As RowShiftAction
			Dim tblrange As Range
			Dim rowindex As Integer

			If updatecolumns Or mLeftColumnIndex = -1 Or mRightColumnIndex = -1 Then
				ld = New List(Of Integer)
				lt = New List(Of Integer)

				For Each tcol As TableColumn In Columns
					Try
						Dim ColIndex As Integer = tcol.GetColumnIndex()
						ld.Add(ColIndex)
						If tcol.IsDataLinked Then
							If Worksheet.Columns(ColIndex).Visible Then
								lt.Add(ColIndex)
							End If
						End If
					Catch ex As Exception
					End Try
				Next

				' With no visible data-linked column, the visible span is the table's own span.
				If ld.Count > 0 Then
					mLeftColumnIndex = ld.Min()
					' ld holds every column index and sets the left and right edges; lt holds
					' visible data-linked columns and sets mTopRowIndex and mBottomRowIndex, which
					' GetRowRange and GetTableRange use as column bounds.
					mTopRowIndex = If(lt.Count > 0, lt.Min(), mLeftColumnIndex)
					mRightColumnIndex = ld.Max()
					mBottomRowIndex = If(lt.Count > 0, lt.Max(), mRightColumnIndex)
				End If
			End If

			If updaterows Or mHeaderRowIndex = -1 Then
				shift = New RowShiftAction()
				tblrange = DefinedName.Range
				' rowShift is how far the header moved since the last refresh, zero on the first
				' call. E.g. cached header 10, defined name now at 13 gives 3.
				shift.rowShift = If(mHeaderRowIndex = -1, 0, tblrange.TopRowIndex - mHeaderRowIndex)
				mHeaderRowIndex = tblrange.TopRowIndex

				mDataFirstRowIndex = tblrange.TopRowIndex + 1
				rowindex = mDataFirstRowIndex
				' Data rows run from below the header down to the first row where
				' IsInsertableColumn holds.
				Do While Not IsInsertableColumn(rowindex)
					rowindex += 1
				Loop

				' With no data rows only mDataFirstRowIndex keeps -1; the footer and last data row
				' are set again below.
				If rowindex = mDataFirstRowIndex Then
					mFooterRowIndex = -1
					mDataFirstRowIndex = -1
					mDataLastRowIndex = -1
				End If

				If Not ShowGrandTotal Then
					mFooterRowIndex = -1
					mDataLastRowIndex = rowindex - 1
				Else
					' E.g. header 10, stop row 15: with a grand total the footer is 14 and data is
					' 11 to 13; without one data is 11 to 14.
					mFooterRowIndex = rowindex - 1
					mDataLastRowIndex = mFooterRowIndex - 1
				End If

				' Sort-group rows and the grand-total range move by the same offset so they follow
				' the header.
				If shift.rowShift <> 0 Then
					If mSortGroupFooterRowIndex.Count > 0 Then
						mSortGroupFooterRowIndex = mSortGroupFooterRowIndex.Select(Function(i) i + shift.rowShift).ToList()
					End If

					If mSortGroupDataRowIndex.Count > 0 Then
						mSortGroupDataRowIndex = mSortGroupDataRowIndex.Select(Function(i) i + shift.rowShift).ToList()
					End If

					If mSortGroupHeaderRowIndex.Count > 0 Then
						mSortGroupHeaderRowIndex = mSortGroupHeaderRowIndex.Select(Function(i) i + shift.rowShift).ToList()
					End If

					If mGrandTotalRange IsNot Nothing Then
						mGrandTotalRange = Worksheet.Range.FromLTRB(
							mGrandTotalRange.LeftColumnIndex,
							mGrandTotalRange.TopRowIndex + shift.rowShift,
							mGrandTotalRange.RightColumnIndex,
							mGrandTotalRange.BottomRowIndex + shift.rowShift)
					End If
				End If
			End If

			' The bottom row is the footer if set, else the last data row, else the header; 0
			' counts like -1.
			Dim lastrowindex As Integer = If(mFooterRowIndex > 0, mFooterRowIndex, If(mDataLastRowIndex > 0, mDataLastRowIndex, mHeaderRowIndex))
			DefinedName.Range = Worksheet.Range.FromLTRB(mLeftColumnIndex, mHeaderRowIndex, mRightColumnIndex, lastrowindex)
		End Sub

		Private Function GetRowRange(ByVal rowindex As Integer) As Range
			Return Worksheet.Range.FromLTRB(mTopRowIndex, rowindex, mBottomRowIndex, rowindex)
		End Function

		Private Function GetTableRange(startrow As Integer, endrow As Integer) As Range
			Dim Rp As IRangeProvider = _
				Worksheet.Range

			' An empty span returns Nothing, e.g. startrow 8 and endrow 7.
			If endrow < startrow Then
				Return Nothing
			End If
			Return Rp.FromLTRB(mTopRowIndex,
				startrow, mBottomRowIndex, endrow)
		End Function

		Private Function GetTableRange() As Range
			Dim Rp As IRangeProvider = _
				Worksheet.Range
			Dim Range_Renamed As Range = Rp.FromLTRB(mTopRowIndex,
				DefinedName.Range.TopRowIndex, mBottomRowIndex,
				DefinedName.Range.BottomRowIndex)
			Return Range_Renamed
		End Function

		''' <summary>
		''' A null target takes source; a null source changes nothing. Same columns with source
		''' starting right below target merge into one rectangle, e.g. rows 5–9 and 10–12 give 5–12;
		''' anything else is joined with Union.
		''' </summary>
		Private Sub UpdateRange(ByRef target As Range, ByVal source As Range)
			If target Is Nothing Then
				target = source
				Exit Sub
			End If
			If source Is Nothing Then
				Exit Sub
			End If
			If target.LeftColumnIndex <> source.LeftColumnIndex Then
				target = target.Union(source)
				Return
			End If
			If target.RightColumnIndex <> source.RightColumnIndex Then
				target = target.Union(source)
				Return
			End If
			If target.BottomRowIndex + 1 <> source.TopRowIndex Then
				target = target.Union(source)
				Return
			End If
			target = Worksheet.Range.FromLTRB(target.LeftColumnIndex,
				target.TopRowIndex, target.RightColumnIndex, source.BottomRowIndex)
		End Sub

		''' <summary>
		''' Returns the trailing run of headers whose caption at level equals the last one's, in
		''' original order. E.g. captions A, B, B, B yield the last three.
		''' </summary>
		Private Function keepHeadersOnly(ByVal headers As List(Of ExportFileHeader), ByVal level As Integer) As List(Of ExportFileHeader)
			If headers Is Nothing OrElse headers.Count = 0 Then _
				Throw New System.ArgumentNullException(exc_paramheaderemptyornull)
			Dim caption As String = headers.Last().GetHeaderCaptions()(level)
			Dim filteredheaders As List(Of ExportFileHeader)
			Dim i As Integer
			Dim headerlist As New List(Of ExportFileHeader)
			headerlist.Add(headers.Last())
			filteredheaders = headerlist
			For i = headers.Count - 2 To 0 Step -1
				If Not Object.Equals(caption, headers(i).GetHeaderCaptions()(level)) Then
					Exit For
				End If
				filteredheaders.Add(headers(i))
			Next
			filteredheaders.Reverse()
			Return filteredheaders
		End Function

		Friend Sub AddTableColumns()
			Dim objattrib As ObjectAttribute = Me.Datasource.GetKeyAttribute()
			If objattrib Is Nothing Then
				Exit Sub
			End If
			' A key column is added only when the data source has a key attribute and no key
			' column exists yet.
			If Columns.Exists(AddressOf IsKeyColumn) Then
				Exit Sub
			End If
			Columns.Add(New TableColumn(objattrib, True), True)
		End Sub

		Private Sub ClearDataRows()
			Dim rowcount As Integer = 0
			' Data rows are counted as UpdateSheetIndexes finds them, then removed in one call.
			Do While Not IsInsertableColumn(mDataFirstRowIndex + rowcount)
				rowcount += 1
			Loop

			If rowcount > 0 Then
				Worksheet.Rows.Remove(mDataFirstRowIndex, rowcount)
			End If

			Dim picture As Picture
			' Pictures are re-queried after each delete instead of enumerated, so the collection
			' never changes mid-enumeration.
			Do
				picture = Worksheet.Pictures _
					.Where(AddressOf IsTablePicture) _
					.FirstOrDefault()
				If picture Is Nothing Then
					Exit Do
				End If
				picture.Delete()
			Loop
		End Sub

		''' <summary>
		''' True when every value column reports the index insertable; with no value columns it is
		''' true at once, so callers find no data rows.
		''' </summary>
		Private Function IsInsertableColumn(ByVal columnindex As Integer) As Boolean
			Dim column As TableColumnAdditinalAction = New TableColumnAdditinalAction()

			column.pivottable = Me
			column.columnIndex = columnindex
			Return Columns _
				.Where(AddressOf IsValueColumn) _
				.All(AddressOf column.IsInsertable)
		End Function
	End Class
End Namespace
