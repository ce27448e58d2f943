Imports DevExpress.XtraGrid.Views.Grid
Imports System.Windows.Forms
Namespace GridTools
Module GridKeySearch

    ''' <summary>
    ''' Sets gridview focus to the given column of the auto filter row
    ''' and opens its cell editor.
    ''' </summary>
    ''' <param name="gridView"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Public Sub FocusCellForEdit(ByVal gridView As GridView, ByVal column As Integer)
        gridView.FocusedColumn = gridView.Columns(column)
        gridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle
        ' Column and row are both set first because the editor opens on the focused cell.
        gridView.ShowEditor()
    End Sub

    ''' <summary>
    ''' Updates grid view's focused row based on the pressed key.
    ''' Starting after the focused row, the focus moves to the next visible row whose value
    ''' in the given column starts with the pressed letter or digit, wrapping around to the top.
    ''' Beeps when no row matches.
    ''' </summary>
    ''' <param name="gridView"></param>
    ''' <param name="colIndex"></param>
    ''' <param name="e"></param>
    ''' <param name="boolSearchFromFirstRow">when true, the matching row is also selected</param>
    ''' <remarks></remarks>
    Public Sub SearchRowOnKeyPress(ByVal gridView As GridView, ByVal colIndex As Integer, ByVal e As KeyEventArgs, ByVal boolSearchFromFirstRow As Boolean)
        ' KeyData includes modifier flags, so Shift, Ctrl or Alt combinations fall outside these
        ' ranges and start no search.
        If gridView.RowCount > 0 AndAlso
            ((e.KeyData >= Keys.A AndAlso e.KeyData <= Keys.Z) OrElse
             (e.KeyData >= Keys.D0 AndAlso e.KeyData <= Keys.D9) OrElse
             (e.KeyData >= Keys.NumPad0 AndAlso e.KeyData <= Keys.NumPad9)) Then
            Try
                Dim keyValue As Integer = e.KeyValue
                If keyValue >= CInt(Keys.NumPad0) AndAlso keyValue <= CInt(Keys.NumPad9) Then
                    ' Numpad codes are shifted onto the digit-row codes so ChrW yields the digit,
                    ' e.g. NumPad5 (101) - 96 + 48 = 53, which gives "5".
                    keyValue = keyValue - CInt(Keys.NumPad0) + CInt(Keys.D0)
                End If
                ' Letter key codes equal uppercase characters, so the case-sensitive StartsWith
                ' only matches values beginning with an uppercase letter.
                Dim str As String = CStr(ChrW(keyValue))
                Dim isFound As Boolean = False
                Dim startRowHandle As Integer = gridView.FocusedRowHandle
                Dim checkedRows As Integer = 0
                Dim visibleRowHandle As Integer = gridView.GetNextVisibleRow(startRowHandle)
                Do
                    ' Integer.MinValue is treated as the end of the visible rows, and the search
                    ' wraps to handle 0.
                    If visibleRowHandle = Integer.MinValue Then
                        visibleRowHandle = 0
                    End If
                    ' Returning to the starting row ends the loop after one full pass, so the
                    ' starting row itself is never tested.
                    If visibleRowHandle = startRowHandle OrElse checkedRows >= gridView.RowCount Then Exit Do
                    checkedRows += 1
                    If Convert.ToString(gridView.GetRowCellValue(visibleRowHandle, gridView.Columns(colIndex))).StartsWith(str) Then
                        isFound = True
                        gridView.FocusedRowHandle = visibleRowHandle
                        If boolSearchFromFirstRow Then
                            gridView.ClearSelection()
                            gridView.SelectRow(visibleRowHandle)
                        End If
                        Exit Do
                    End If
                    visibleRowHandle = gridView.GetNextVisibleRow(visibleRowHandle)
                Loop
                If Not isFound Then
                    Beep()
                End If
            Catch ex As Exception
            End Try
            e.Handled = True
        End If
    End Sub

End Module
End Namespace
