' Handles the user's work with two field grids in the table edit dialog: one grid of available
' attributes and one of selected attributes. Double-clicking a row moves that attribute to the
' other grid through AddSelectedField or RemoveSelectedField. Pressing Right in the available
' grid, or Left in the selected grid, does the same after the selection first moves to a
' neighbouring visible row. Ctrl+F puts column 0 into edit mode, and other keys drive a row search
' through GridKeySearch. Row filters narrow the available attributes by the entry chosen in
' LookUpEditSourceFilter. Selection changes decide whether the calculation edit button is enabled.
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Data.Admin
Imports Wellalor.RevitAddin.Tables.Utils
Imports DevExpress.Data
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Localization
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace Wellalor.RevitAddin.Tables.Dialogs

    Partial Public Class TableEditDialog
        Inherits DevExpress.XtraEditors.XtraForm

#Region " Declarations "


        ''' <summary>
        ''' While this flag is True, the next KeyPress on the selected-fields grid is consumed and
        ''' the flag is cleared. This swallows exactly one keystroke.
        ''' </summary>
        Private _keyDownSelected As Boolean
        ''' <summary>
        ''' This flag does the same for the available-fields grid: the next KeyPress is consumed and
        ''' the flag is reset.
        ''' </summary>
        Private _keyDownAvailable As Boolean
#End Region

#Region " Private Methods "

        Private Sub GridViewAvailableFields_CustomRowFilter(sender As Object, e As RowFilterEventArgs)
            Dim _afElem As ObjectAttribute
            Try
                ' The lookup returns the data object of its chosen row. If that object is not an
                ' AttributeItem, CType throws, and the Catch below passes the error to
                ' HandleException.
                Dim _cmbTmpFilterSource = CType(LookUpEditSourceFilter.GetSelectedDataRow(), AttributeItem)
                _afElem = TryCast(GridViewAvailableFields.DataController.GetListSourceRow(e.ListSourceRow), ObjectAttribute)
                If _cmbTmpFilterSource Is Nothing Then Exit Sub
                If _afElem Is Nothing Then Exit Sub
                ' If no filter entry is chosen, or the row has no attribute, the handler exits and
                ' the grid's default filtering applies. The All category exits the same way.
                Select Case _cmbTmpFilterSource.Category
                    Case AttributeCategory.All
                        Exit Sub
                    Case AttributeCategory.Document
                        e.Visible = _afElem.FilterTag.HasFlag(AttributeFilterTag.IsFeature)
                    Case AttributeCategory.Source
                        e.Visible = _cmbTmpFilterSource.Source = _afElem.Source
                End Select
                ' Handled is set only when the row is hidden, and then it forces the row out. A
                ' visible result leaves Handled False, so the grid's own filter still decides. For
                ' example, with a Source filter whose Source equals the row's Source, Visible is
                ' True and Handled is False.
                e.Handled = Not e.Visible
            Catch _ex As Exception
                Utils.Helpers.HandleException(_ex)
            End Try
        End Sub

        Private Sub GridViewAvailableFields_DoubleClick(sender As Object, e As EventArgs) Handles GridViewAvailableFields.DoubleClick
            Dim _pt As System.Drawing.Point
            Dim _gv As GridView
            _gv = CType(sender, GridView)
            ' MousePosition is in screen coordinates. CalcHitInfo needs coordinates relative to
            ' the grid control, so the point is converted first.
            _pt = _gv.GridControl.PointToClient(MousePosition)
            Call AddAttributeAtPoint(_gv, _pt)
        End Sub

        Private Sub AddAttributeAtPoint(gv As GridView, pt As System.Drawing.Point)
            Dim _hitInfo As GridHitInfo
            Dim _afElem As ObjectAttribute
            _hitInfo = gv.CalcHitInfo(pt)
            If _hitInfo.Column Is Nothing Then Exit Sub
            ' The hit must land on a visible column and on a row with a non-negative handle. In
            ' DevExpress, negative handles mark group rows and other special rows.
            If _hitInfo.Column.VisibleIndex < 0 OrElse _hitInfo.RowHandle < 0 Then Exit Sub
            _afElem = TryCast(GridViewAvailableFields.GetRow(_hitInfo.RowHandle), ObjectAttribute)
            ' TryCast can yield Nothing here, and that value is passed on to AddSelectedField
            ' unchanged.
            AddSelectedField(_afElem)
        End Sub

        Private Sub GridControlAvailableFields_KeyPress(sender As Object, e As KeyPressEventArgs)
            If _keyDownAvailable Then
                _keyDownAvailable = False
                e.Handled = True
            End If
        End Sub

        Private Sub GridControlAvailableFields_ProcessGridKey(sender As Object, e As KeyEventArgs)
            Dim _gv As GridView
            ' Only Ctrl combinations are handled. The focused view must also be a GridView before
            ' any key is acted on.
            If Not e.Control Then Exit Sub
            _gv = TryCast(GridControlAvailableFields.FocusedView, GridView)
            If _gv Is Nothing Then Exit Sub
            Select Case e.KeyCode
                Case Keys.F '<== CTRL + F
                    ' Setting Handled stops the grid from also processing Ctrl+F.
                    GridTools.GridKeySearch.FocusCellForEdit(GridViewAvailableFields, 0)
                    e.Handled = True
            End Select
        End Sub

        Private Sub GridViewAvailableFields_KeyUp(sender As Object, e As KeyEventArgs) Handles GridViewAvailableFields.KeyUp
            Select Case e.KeyCode
                Case Keys.Right
                    Dim _afElem As ObjectAttribute
                    Dim _nextRowNbr As Integer
                    Try
                        ' Only the first selected row is moved. If nothing is selected, indexing
                        ' the empty array throws, and the empty Catch ignores it.
                        Dim _selRowIdx As Integer = GridViewAvailableFields.GetSelectedRows()(0)
                        _afElem = TryCast(GridViewAvailableFields.GetRow(_selRowIdx), ObjectAttribute)
                        If _afElem Is Nothing Then Exit Sub
                        _nextRowNbr = GridViewAvailableFields.GetNextVisibleRow(_selRowIdx)
                        ' Integer.MinValue means no visible row follows. The selection then falls
                        ' back to the previous visible row. For example, if the last row has
                        ' handle 3, handle 2 becomes selected.
                        If _nextRowNbr = Integer.MinValue Then
                            _nextRowNbr = GridViewAvailableFields.GetPrevVisibleRow(_selRowIdx)
                        End If
                        ' The selection moves to the neighbouring row before the attribute is
                        ' added. This lets repeated Right presses work down the list.
                        GridViewAvailableFields.SelectRow(_nextRowNbr)
                        AddSelectedField(_afElem)
                    Catch ex As Exception
                    End Try
                Case Else
                    ' Every key other than Right feeds the incremental search over column 0.
                    GridTools.GridKeySearch.SearchRowOnKeyPress(GridViewAvailableFields, 0, e, True)
            End Select
        End Sub

        Private Sub OnGridViewAvailableFieldsPopupMenuSShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs)
            Try
                Dim _menu As GridViewColumnMenu = TryCast(e.Menu, GridViewColumnMenu)
                If _menu Is Nothing Then Exit Sub
                For Each _dxItem As DXMenuItem In _menu.Items
                    ' Any column-menu item whose Tag matches either of these two GridStringId
                    ' values is hidden. All other items stay as they are.
                    If Object.Equals(_dxItem.Tag, CType(37, GridStringId)) OrElse Object.Equals(_dxItem.Tag, CType(76, GridStringId)) Then
                        _dxItem.Visible = False
                    End If
                Next _dxItem
            Catch _ex As Exception
            End Try
        End Sub

        Private Sub OnGridViewSelectedFieldsCustomRowFilter(sender As Object, e As RowFilterEventArgs)
            Try
                ' The row index goes straight into listSortGroupAttributes, so that list must be the
                ' grid's data source in the same order.
                Dim _afElem As ObjectAttribute = listSortGroupAttributes(e.ListSourceRow)
                ' When the name check matches, the row is hidden and marked as handled. Otherwise
                ' the grid's normal filtering applies. Any exception, such as an index outside the
                ' list, is ignored.
                If _afElem.Name.ToLowerInvariant() = "" Then
                    e.Visible = False
                    e.Handled = True
                End If
            Catch _ex As Exception
            End Try
        End Sub

        Private Sub OnGridViewSelectedFieldsDoubleClick(sender As Object, e As EventArgs)
            Dim _pt As System.Drawing.Point
            Dim _gv As GridView
            _gv = CType(sender, GridView)
            _pt = _gv.GridControl.PointToClient(MousePosition)
            Call RemoveAttributeAtPoint(_gv, _pt)
        End Sub

        Private Sub RemoveAttributeAtPoint(gv As GridView, pt As System.Drawing.Point)
            Dim _hitInfo As GridHitInfo
            _hitInfo = gv.CalcHitInfo(pt)
            If _hitInfo.Column Is Nothing Then Exit Sub
            ' The same hit rules apply as when adding: the column must be visible and the row
            ' handle non-negative.
            If _hitInfo.Column.VisibleIndex < 0 OrElse _hitInfo.RowHandle < 0 Then Exit Sub
            Dim _afElem = TryCast(GridViewSelectedFields.GetRow(_hitInfo.RowHandle), ObjectAttribute)
            RemoveSelectedField(_afElem)
        End Sub

        Private Sub GridControlSelectedFields_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControlSelectedFields.KeyPress
            If _keyDownSelected Then
                _keyDownSelected = False
                e.Handled = True
            End If
        End Sub

        Private Sub GridControlSelectedFields_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles GridControlSelectedFields.ProcessGridKey
            Dim _gv As GridView
            If Not e.Control Then Exit Sub
            _gv = TryCast(GridControlSelectedFields.FocusedView, GridView)
            If _gv Is Nothing Then Exit Sub
            Select Case e.KeyCode
                Case Keys.F '<== CTRL + F
                    GridTools.GridKeySearch.FocusCellForEdit(GridViewSelectedFields, 0)
                    e.Handled = True
            End Select
        End Sub

        Private Sub GridControlSelectedFields_KeyUp(sender As Object, e As KeyEventArgs) Handles GridControlSelectedFields.KeyUp
            Select Case e.KeyCode
                Case Keys.Left
                    Dim _afElem As ObjectAttribute
                    Dim _nextRowNbr As Integer
                    Try
                        Dim _selRowIdx As Integer = GridViewSelectedFields.GetSelectedRows()(0)
                        _afElem = TryCast(GridViewSelectedFields.GetRow(_selRowIdx), ObjectAttribute)
                        If _afElem Is Nothing Then Exit Sub
                        _nextRowNbr = GridViewSelectedFields.GetNextVisibleRow(_selRowIdx)
                        ' This mirrors the Right-key path. If no visible row follows, the previous
                        ' visible row is selected before the attribute is removed.
                        If _nextRowNbr = Integer.MinValue Then
                            _nextRowNbr = GridViewSelectedFields.GetPrevVisibleRow(_selRowIdx)
                        End If
                        GridViewSelectedFields.SelectRow(_nextRowNbr)
                        RemoveSelectedField(_afElem)
                    Catch ex As Exception
                    End Try
                Case Else
                    ' Every key other than Left feeds the incremental search over column 0 of the
                    ' selected grid.
                    GridTools.GridKeySearch.SearchRowOnKeyPress(GridViewSelectedFields, 0, e, True)
            End Select
        End Sub

        Private Sub OnGridViewSelectedFieldsPopupMenuSShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs)
            Try
                Dim _menu As GridViewColumnMenu = TryCast(e.Menu, GridViewColumnMenu)
                If _menu Is Nothing Then Exit Sub
                For Each _dxItem As DXMenuItem In _menu.Items
                    If Object.Equals(_dxItem.Tag, CType(37, GridStringId)) OrElse Object.Equals(_dxItem.Tag, CType(76, GridStringId)) Then
                        _dxItem.Visible = False
                    End If
                Next _dxItem
            Catch _ex As Exception
            End Try
        End Sub

        Private Sub OnGridViewSelectedFieldselectionChanged(sender As Object, e As SelectionChangedEventArgs)
            Dim _afElem As ObjectAttribute
            ' The button is disabled first, so every early exit below leaves it off.
            bbiEditCalculationAttribute.Enabled = False
            ' The button can be enabled only when exactly one row is selected.
            If GridViewSelectedFields.SelectedRowsCount <> 1 Then Exit Sub
            _afElem = TryCast(GridViewSelectedFields.GetRow(GridViewSelectedFields.GetSelectedRows()(0)), ObjectAttribute)
            If _afElem Is Nothing Then Exit Sub
            ' The button is enabled for an attribute with no CalcFunction, or for any
            ' CalculationAttribute. Because Or is used, both sides are evaluated.
            If String.IsNullOrEmpty(_afElem.CalcFunction) Or TypeOf _afElem Is CalculationAttribute Then
                bbiEditCalculationAttribute.Enabled = True
            End If
        End Sub

#End Region

    End Class

End Namespace
