' Drives a table editing dialog. Sort and group rows are edited in a grid bound to
' _sortGroupColumns, and reordering goes through MoveSortGroupColumn, which changes that list
' directly. After a move, the handlers look the item up again so the selection follows it. Grand
' total check boxes take their restored values from _table, and turning a parent option off
' disables and clears the options under it. The validation handlers reject empty cells and show
' the stored error texts, and spreadsheet styles are previewed as row fonts, colours and heights.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraBars
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.RevitAddin.Tables.Extensions

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class TableEditDialog
        Inherits XtraForm

        ''' <summary>
        ''' Shown by GridViewFormat_ValidatingEditor when a required format cell is left empty.
        ''' </summary>
        Private _formatErrorText As String
        ''' <summary>
        ''' Shown by GridView_SortGroup_ValidateRow when a row's required cell is empty.
        ''' </summary>
        Private _sortGroupErrorText As String
        ''' <summary>
        ''' Holds the saved grand total settings, which are put back into the check boxes and title
        ''' editor when their options are turned on again.
        ''' </summary>
        Private _table As Table
        ''' <summary>
        ''' Row order in this list is the sort and group order, so moving an item here also moves
        ''' its grid row.
        ''' </summary>
        Private _sortGroupColumns As SortedBindingList(Of SortGroupColumn)

        ''' <summary>
        ''' Blocks editing of cells that have no meaning for the current row's settings, so values
        ''' cannot be entered for options that are turned off.
        ''' </summary>
        Private Sub GridView_SortGroup_ShowingEditor(sender As Object, e As CancelEventArgs) Handles GridView_SortGroup.ShowingEditor
            Dim view As GridView = DirectCast(sender, GridView)
            Dim item As SortGroupColumn = TryCast(view.GetRow(view.FocusedRowHandle), SortGroupColumn)

            If item Is Nothing Then Return

            Dim fieldName As String = view.FocusedColumn.FieldName

            Select Case fieldName
                Case "", ""
                    ' Not binds more tightly than Or, so editing is cancelled when the row is
                    ' unsorted or has no header.
                    e.Cancel = Not item.IsSorted Or Not item.ShowHeader
                Case "", "", ""
                    e.Cancel = Not item.IsGrouped
            End Select
        End Sub

        Private Sub GridView_SortGroup_ValidateRow(sender As Object, e As ValidateRowEventArgs)
            ' A row whose checked cell has zero length cannot be committed, and the grid keeps
            ' focus on it until the cell is filled.
            e.Valid = Not (Len(GridView_SortGroup.GetRowCellValue(e.RowHandle, GridView_SortGroup.Columns(""))) = 0)

            If Not e.Valid Then
                e.ErrorText = _sortGroupErrorText
            End If
        End Sub

        ''' <summary>
        ''' Turning grand totals off both disables and unchecks the title and count options. Turning
        ''' them back on reloads the values saved in _table rather than keeping the cleared ones.
        ''' </summary>
        Private Sub CheckEditShowGrandTotals_CheckedChanged(sender As Object, e As EventArgs)
            Dim isChecked As Boolean = DirectCast(sender, CheckEdit).Checked

            CheckEditShowGrandTotalTitle.Enabled = isChecked
            CheckEditShowGrandTotalCount.Enabled = isChecked

            If isChecked Then
                CheckEditShowGrandTotalTitle.Checked = _table.ShowGrandTotalTitle
                CheckEditShowGrandTotalCount.Checked = _table.ShowGrandTotalCount
            Else
                CheckEditShowGrandTotalTitle.Checked = False
                CheckEditShowGrandTotalCount.Checked = False
            End If
        End Sub

        ''' <summary>
        ''' When the custom title is turned off, the editor is blanked. When it is turned on, the
        ''' title saved in _table is restored.
        ''' </summary>
        Private Sub CheckEditCustomGrandTotalTitle_CheckedChanged(sender As Object, e As EventArgs)
            Dim isChecked As Boolean = DirectCast(sender, CheckEdit).Checked

            ButtonEditCustomGrandTotalTitle.Enabled = isChecked
            ButtonEditCustomGrandTotalTitle.Text = If(isChecked, _table.GrandTotalTitle, String.Empty)
        End Sub

        Private Sub ButtonEditCustomGrandTotalTitle_ButtonClick(sender As Object, e As ButtonPressedEventArgs)
            Dim buttonIndex As Integer = e.Button.Index

            ' Only the first button clears the text. Focus goes back to the editor so the user can
            ' type a new title at once.
            If buttonIndex = 0 Then
                ButtonEditCustomGrandTotalTitle.Text = String.Empty
                ButtonEditCustomGrandTotalTitle.Focus()
            End If
        End Sub

        Private Sub BarButtonItemAdd_ItemClick(sender As Object, e As ItemClickEventArgs)
            GridView_SortGroup.AddNewRow()
        End Sub

        Private Sub BarButtonItemDelete_ItemClick(sender As Object, e As ItemClickEventArgs)
            GridView_SortGroup.DeleteSelectedRows()
        End Sub

        Private Sub BarButtonItemMoveUp_ItemClick(sender As Object, e As ItemClickEventArgs)
            ' Only the first selected row is moved. The item is found again after the move because
            ' its index in the list has changed.
            If GridView_SortGroup.GetSelectedRows().Count() = 0 Then Return

            Dim item As SortGroupColumn = TryCast(GridView_SortGroup.GetRow(GridView_SortGroup.GetSelectedRows()(0)), SortGroupColumn)

            If item IsNot Nothing Then
                MoveSortGroupColumn(MoveDirection.Up, item)
                ' The row handle is worked out again from the item's new list index, so the
                ' selection and focus follow the moved row.
                Dim rowHandle As Integer = GridView_SortGroup.GetRowHandle(_sortGroupColumns.IndexOf(item))
                GridView_SortGroup.SelectRow(rowHandle)
                GridView_SortGroup.FocusedRowHandle = rowHandle
            End If
        End Sub

        Private Sub BarButtonItemMoveDown_ItemClick(sender As Object, e As ItemClickEventArgs)
            If GridView_SortGroup.GetSelectedRows().Count() = 0 Then Return

            Dim item As SortGroupColumn = TryCast(GridView_SortGroup.GetRow(GridView_SortGroup.GetSelectedRows()(0)), SortGroupColumn)

            If item IsNot Nothing Then
                MoveSortGroupColumn(MoveDirection.Down, item)
                Dim rowHandle As Integer = GridView_SortGroup.GetRowHandle(_sortGroupColumns.IndexOf(item))
                GridView_SortGroup.SelectRow(rowHandle)
                GridView_SortGroup.FocusedRowHandle = rowHandle
            End If
        End Sub

        ''' <summary>
        ''' Removes the column from the list and inserts it again at the target index. A newIndex of
        ''' -1 means no move, for example Up at index 0 or Down at the last index. For Bottom with
        ''' three items and the column at 0, newIndex is 2. After the removal the list holds two
        ''' items, so inserting at 2 appends it at the end.
        ''' </summary>
        Private Sub MoveSortGroupColumn(direction As MoveDirection, column As SortGroupColumn)
            Dim currentIndex As Integer = _sortGroupColumns.IndexOf(column)
            Dim newIndex As Integer = -1

            Select Case direction
                Case MoveDirection.Top
                    newIndex = 0
                Case MoveDirection.Up
                    If currentIndex > 0 Then
                        newIndex = currentIndex - 1
                    End If
                Case MoveDirection.Down
                    If currentIndex < _sortGroupColumns.Count - 1 Then
                        newIndex = currentIndex + 1
                    End If
                Case MoveDirection.Bottom
                    newIndex = _sortGroupColumns.Count - 1
            End Select

            If newIndex >= 0 Then
                _sortGroupColumns.Remove(column)
                _sortGroupColumns.Insert(newIndex, column)
            End If
        End Sub

        Private Sub GridViewColumns_CustomUnboundColumnData(sender As Object, e As CustomColumnDataEventArgs)
            ' Only reads are served here. Values written to this unbound column are ignored.
            If e.Column.FieldName = "" And e.IsGetData Then
                Dim column As TableColumn = DirectCast(e.Row, TableColumn)
                e.Value = column.BoundAttribute.Name
            End If
        End Sub

        Private Sub GridViewFormat_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs)
            Dim column As GridColumn = GridViewFormat.FocusedColumn

            If column IsNot Nothing Then
                If column.FieldName = "" Then
                    ' A null value becomes Nothing through ?. and so is rejected the same way as
                    ' an empty string.
                    e.Valid = Not String.IsNullOrEmpty(e.Value?.ToString())

                    If Not e.Valid Then
                        e.ErrorText = _formatErrorText
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sizes each row to the font of the style it previews, so larger fonts are not clipped.
        ''' </summary>
        Private Sub GridViewStyles_CalcRowHeight(sender As Object, e As RowHeightEventArgs)
            Dim view As GridView = TryCast(sender, GridView)
            If view Is Nothing Then Return

            Dim style As DevExpress.Spreadsheet.Style = TryCast(view.GetRow(e.RowHandle), DevExpress.Spreadsheet.Style)
            If style Is Nothing Then Return

            Using styleFont As Font = style.ToFont()
            ' This em height, taken in font design units, stays in effect only when the grid's
            ' view info cannot be obtained.
            e.RowHeight = styleFont.FontFamily.GetEmHeight(styleFont.Style)

            Dim viewInfo As GridViewInfo = TryCast(view.GetViewInfo(), GridViewInfo)
            If viewInfo Is Nothing Then Return

            ' The pixel height of the font on the grid's graphics, plus a 10% margin, is used
            ' instead. A font that is 20 pixels high gives a row height of 22.
            e.RowHeight = CInt(1.1 * styleFont.GetHeight(viewInfo.GInfo.Graphics))
            End Using
        End Sub

        Private Sub ceUseStyles_CheckedChanged(sender As Object, e As EventArgs) Handles ceUseStyles.CheckedChanged
            gcStyles.Enabled = ceUseStyles.Checked
        End Sub

#Region "Appearance--SortGroup "
#Region "  DevExpress.XtraGrid.Views.Grid.GridView.RowCellStyle Event"

        Private Sub GridLookUpEdit_GridView_Appearance_HeaderStyle_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles GridLookUpEdit_GridView_Appearance_HeaderStyle.RowCellStyle
            Dim view As GridView = TryCast(sender, GridView)

            If view Is Nothing Then Return

            Dim style As DevExpress.Spreadsheet.Style = TryCast(view.GetRow(e.RowHandle), DevExpress.Spreadsheet.Style)

            If style Is Nothing Then
                Return
            End If

            ' Grouping the changes in BeginUpdate and EndUpdate applies the fill colour, font and
            ' font colour as one update, so each row looks like the spreadsheet style it holds.
            e.Appearance.BeginUpdate()
            e.Appearance.BackColor = style.Fill.BackgroundColor
            e.Appearance.Font = style.ToFont()
            e.Appearance.ForeColor = style.Font.Color
            e.Appearance.EndUpdate()
        End Sub

#End Region '  DevExpress.XtraGrid.Views.Grid.GridView.RowCellStyle Event
#End Region

        Private Sub CheckEdit_UseDiagram_CheckedChanged(sender As Object, e As EventArgs)
            ' The diagram type can be chosen only while the diagram option is checked.
            LookUpEdit_DiagramType.Enabled = CheckEdit_UseDiagram.Checked
        End Sub

    End Class
End Namespace
