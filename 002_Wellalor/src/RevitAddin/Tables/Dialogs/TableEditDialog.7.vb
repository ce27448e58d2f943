' Backs the table edit dialog's field-picking grids, where attributes move between an available
' list and an ordered selected list that the Move buttons reorder. The Add and Remove handlers
' collect the highlighted rows and pass each attribute to AddSelectedField or RemoveSelectedField,
' which transfer it between listAvailableAttributes and listSortGroupAttributes while both grid
' views are held in an update block. The four Move handlers route every shift through
' MoveSelectedDefinedAttributeRow, then map the attribute's new list index back to a row handle to
' reselect and refocus it. The grids' tooltip shows the hovered row's attribute text.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs
 Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Member Variables"
    ''' <summary>
    ''' Set from the include-elements-in-links checkbox each time its value changes, so it holds the
    ''' box's latest state.
    ''' </summary>
    Private _includeElementsInLinks As Boolean
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Handles the ToolTipControllerGetActiveObjectInfo event of the toolTipController control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ToolTipControllerGetActiveObjectInfoEventArgs" /> instance containing the event data.</param>
    Private Sub toolTipController_GetActiveObjectInfo(sender As Object, e As ToolTipControllerGetActiveObjectInfoEventArgs)
        ' Builds a cell tooltip whose title is "rowHandle: column" and whose text is the row
        ' attribute's ToString(). For example, hovering row 3 in a column shown as Name gives the
        ' title "3: Name".
        Try
            ' Another handler already supplied tooltip info for this position, so it is kept
            ' unchanged.
            If e.Info IsNot Nothing Then
                Return
            End If
            If TypeOf e.SelectedControl IsNot GridControl Then
                Return
            End If
            Dim grid = TryCast(e.SelectedControl, GridControl)
            Dim view = TryCast(grid.FocusedView, GridView)
            ' Only the mouse position over a data cell produces a tooltip; headers, indicators and
            ' empty space fall out at the InRowCell test.
            Dim hi = view.CalcHitInfo(e.ControlMousePosition)
            If Not hi.InRowCell Then
                Return
            End If
            Dim obj = TryCast(view.GetRow(hi.RowHandle), ObjectAttribute)
            Dim rowIndex As Integer = hi.RowHandle
            Dim column = hi.Column.ToString()
            Dim infoText = rowIndex.ToString() & ": " & column
            If obj IsNot Nothing Then
                ' The "row: column" string acts as the tooltip's identifying object, so it differs
                ' for each cell. Rows that are not ObjectAttribute get no tooltip.
                e.Info = New ToolTipControlInfo(CObj(infoText), obj.ToString())
            End If
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the ItemClick event of the bbiAddCalculationAttribute control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiAddCalculationAttribute_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAddCalculationAttribute.ItemClick
        ' The dialog receives a copy of the currently selected attributes. The new attribute joins
        ' the selected list only when the user confirms with OK.
        Using dlg = New CalculationAttributeEditDialog(Nothing, listSortGroupAttributes.ToList())
            If dlg.ShowDialog(CType(Me, IWin32Window)) = DialogResult.OK Then
                AddSelectedField(dlg.Attribute)
            End If
        End Using
    End Sub
    Private Sub bbiEditCalculationAttribute_ItemClick(sender As Object, e As ItemClickEventArgs)
        Try
            ' Only the first highlighted row of the selected-fields grid is opened for editing.
            Dim calcAttribute = TryCast(Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(0)), ObjectAttribute)
            If calcAttribute IsNot Nothing Then
                Using dlg = New CalculationAttributeEditDialog(calcAttribute, listSortGroupAttributes.ToList())
                    If dlg.ShowDialog(CType(Me, IWin32Window)) = DialogResult.OK Then
                    End If
                End Using
            End If
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Handles the ItemClick event of the bbiRemoveFromAvailable control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiRemoveFromAvailable_ItemClick(sender As Object, e As ItemClickEventArgs)
        ' Collects the highlighted attributes first and then transfers them all to the selected
        ' list. Rows are gathered before any transfer because AddSelectedField alters the lists
        ' the grids show, which would shift later row handles.
        Dim attribsToRemove As New List(Of ObjectAttribute)()
        Dim rows As Integer() = Me.GridViewAvailableFields.GetSelectedRows()
        Dim rowHandle As Integer
        For i As Integer = 0 To rows.Length - 1
            rowHandle = rows(i)
            Dim row As ObjectAttribute = TryCast(Me.GridViewAvailableFields.GetRow(rowHandle), ObjectAttribute)
            attribsToRemove.Add(row)
        Next i
        AddSelectedFields(attribsToRemove)
    End Sub
    ''' <summary>
    ''' Handles the ItemClick event of the bbiRemoveFromSelected control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiRemoveFromSelected_ItemClick(sender As Object, e As ItemClickEventArgs)
        ' Gathers every highlighted attribute before removing any, so the removals do not shift
        ' row handles that are still to be read. Attributes marked IsRequired are skipped further
        ' down and stay selected.
        Dim attribsToRemove As New List(Of ObjectAttribute)()
        Dim rows As Integer() = Me.GridViewSelectedFields.GetSelectedRows()
        Dim rowHandle As Integer
        For i As Integer = 0 To rows.Length - 1
            rowHandle = rows(i)
            Dim row As ObjectAttribute = TryCast(Me.GridViewSelectedFields.GetRow(rowHandle), ObjectAttribute)
            attribsToRemove.Add(row)
        Next i
        RemoveSelectedFields(attribsToRemove)
    End Sub

    ''' <summary>
    ''' Moves one attribute from the available list to the end of the selected list, and ignores
    ''' Nothing. Both views stay inside BeginUpdate/EndUpdate while the two lists change, so neither
    ''' redraws between the Add and the Remove.
    ''' </summary>
    Private Sub AddSelectedField(objAttrib As ObjectAttribute)
        If objAttrib IsNot Nothing Then
            Me.GridViewAvailableFields.BeginUpdate()
            Me.GridViewSelectedFields.BeginUpdate()
            listSortGroupAttributes.Add(objAttrib)
            listAvailableAttributes.Remove(objAttrib)
            Me.GridViewAvailableFields.EndUpdate()
            Me.GridViewSelectedFields.EndUpdate()
        End If
    End Sub
    Private Sub AddSelectedFields(objAttribs As List(Of ObjectAttribute))
        For Each objAttrib As ObjectAttribute In objAttribs
            AddSelectedField(objAttrib)
        Next
    End Sub
    Private Sub RemoveSelectedField(objAttrib As ObjectAttribute)
        ' Required attributes never leave the selected list, and Nothing is ignored.
        If objAttrib Is Nothing OrElse objAttrib.IsRequired Then
            Return
        End If
        Me.GridViewAvailableFields.BeginUpdate()
        Me.GridViewSelectedFields.BeginUpdate()
        ' The attribute is appended to the end of the available list, not put back where it used
        ' to be.
        listAvailableAttributes.Add(objAttrib)
        listSortGroupAttributes.Remove(objAttrib)
        Me.GridViewAvailableFields.EndUpdate()
        Me.GridViewSelectedFields.EndUpdate()
    End Sub
    Private Sub RemoveSelectedFields(objAttribs As List(Of ObjectAttribute))
        For Each objAttrib As ObjectAttribute In objAttribs
            RemoveSelectedField(objAttrib)
        Next
    End Sub

    ''' <summary>
    ''' Handles the ItemClick event of the bbiMoveToTop control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiMoveToTop_ItemClick(sender As Object, e As ItemClickEventArgs)
        ' Each attribute is moved to index 0, working from the last entry gathered back to the
        ' first. Moving the earlier ones last keeps their relative order. With selection [A at 2,
        ' B at 5], B goes first and then A, so the list begins A, B.
        Try
            Dim objAttribsToMove As New List(Of ObjectAttribute)()
            For i As Integer = 0 To Me.GridViewSelectedFields.GetSelectedRows().Count() - 1
                objAttribsToMove.Add(CType(Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(i)), ObjectAttribute))
            Next i
            Dim rowHandle As Integer
            For n As Integer = objAttribsToMove.Count - 1 To 0 Step -1
                Dim objAttribToMove As ObjectAttribute = objAttribsToMove(n)
                MoveSelectedDefinedAttributeRow(MoveDirection.Top, objAttribToMove)
                ' The new list index is turned into a row handle so the moved row can be
                ' reselected and focused.
                rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                Me.GridViewSelectedFields.SelectRow(rowHandle)
                Me.GridViewSelectedFields.FocusedRowHandle = rowHandle
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the ItemClick event of the bbiMoveToBottom control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiMoveToBottom_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Each attribute is sent to the end, working from the first entry gathered to the last,
        ' which keeps their relative order. With selection [A, B], A is appended first and then B,
        ' so the list ends A, B.
        Try
            Dim objAttribsToMove As New List(Of ObjectAttribute)()
            For i As Integer = 0 To Me.GridViewSelectedFields.GetSelectedRows().Count() - 1
                objAttribsToMove.Add(CType(Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(i)), ObjectAttribute))
            Next i
            Dim rowHandle As Integer
            For n As Integer = 0 To objAttribsToMove.Count - 1
                Dim objAttribToMove As ObjectAttribute = objAttribsToMove(n)
                MoveSelectedDefinedAttributeRow(MoveDirection.Bottom, objAttribToMove)
                rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                Me.GridViewSelectedFields.SelectRow(rowHandle)
                Me.GridViewSelectedFields.FocusedRowHandle = rowHandle
            Next

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Handles the ItemClick event of the bbiMoveUp control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiMoveUp_ItemClick(sender As Object, e As ItemClickEventArgs)
        Try
            Dim objAttribToMove As ObjectAttribute
            Dim rowHandle As Integer
            ' Shifts each highlighted row up one place, taking them in the order GetSelectedRows
            ' returns them.
            For n As Integer = 0 To Me.GridViewSelectedFields.GetSelectedRows().Count() - 1
                objAttribToMove = TryCast(Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(n)), ObjectAttribute)
                rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                ' If a highlighted attribute is already at the top, the whole loop stops and no
                ' later rows move, so a block that touches the top stays where it is.
                If rowHandle = 0 Then
                    Return
                End If
                If objAttribToMove IsNot Nothing Then
                    MoveSelectedDefinedAttributeRow(MoveDirection.Up, objAttribToMove)
                    rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                    Me.GridViewSelectedFields.SelectRow(rowHandle)
                    Me.GridViewSelectedFields.FocusedRowHandle = rowHandle
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the ItemClick event of the bbiMoveDown control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ItemClickEventArgs" /> instance containing the event data.</param>
    Private Sub bbiMoveDown_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim objAttribToMove As ObjectAttribute
            Dim rowHandle As Integer
            ' Works backwards through the selection so that a lower highlighted row moves before
            ' the one above it. This keeps adjacent selected rows from swapping with each other.
            For n As Integer = Me.GridViewSelectedFields.GetSelectedRows().Count() - 1 To 0 Step -1
                objAttribToMove = TryCast(Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(n)), ObjectAttribute)
                rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                ' When a highlighted attribute is already the last row, the handler stops before
                ' moving any remaining rows.
                If rowHandle = Me.GridViewSelectedFields.RowCount - 1 Then
                    Return
                End If
                If objAttribToMove IsNot Nothing Then
                    MoveSelectedDefinedAttributeRow(MoveDirection.Down, objAttribToMove)
                    rowHandle = Me.GridViewSelectedFields.GetRowHandle(listSortGroupAttributes.IndexOf(objAttribToMove))
                    Me.GridViewSelectedFields.SelectRow(rowHandle)
                    Me.GridViewSelectedFields.FocusedRowHandle = rowHandle
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works out the target index in listSortGroupAttributes, then removes the attribute and
    ''' reinserts it there. Up at index 0 and Down at the last index leave newIndex at -1, so
    ''' nothing changes.
    ''' </summary>
    Private Sub MoveSelectedDefinedAttributeRow(direction As MoveDirection, objAttrib As ObjectAttribute)
        Dim currentIndex As Integer = listSortGroupAttributes.IndexOf(objAttrib)
        Dim newIndex As Integer = -1
        Select Case direction
            Case MoveDirection.Top
                newIndex = 0
            Case MoveDirection.Up
                If currentIndex > 0 Then
                    newIndex = currentIndex - 1
                End If
            Case MoveDirection.Down
                ' Removing the attribute before inserting it at currentIndex+1 places it after its
                ' former neighbour. For example, [A,B,C] with A moving down gives index 1, then
                ' [B,C], then [B,A,C].
                If currentIndex < listSortGroupAttributes.Count - 1 Then
                    newIndex = currentIndex + 1
                End If
            Case MoveDirection.Bottom
                ' Count-1 is taken before the removal, so after the Remove it equals the shortened
                ' count and the Insert appends. For example, [A,B,C] with A going to the bottom
                ' gives 2, then [B,C], then [B,C,A].
                newIndex = listSortGroupAttributes.Count - 1
        End Select
        If newIndex >= 0 Then
            listSortGroupAttributes.Remove(objAttrib)
            listSortGroupAttributes.Insert(newIndex, objAttrib)
        End If
    End Sub

    Private Sub LookUpEditSourceFilter_EditValueChanged(sender As Object, e As EventArgs) Handles LookUpEditSourceFilter.EditValueChanged
        ' Makes the available-fields view re-read its rows after the source selection changes.
        Me.GridViewAvailableFields.RefreshData()
    End Sub
    Private Sub CheckEditIncludeElementsInLinks_EditValueChanged(sender As Object, e As EventArgs)
        _includeElementsInLinks = CheckEditIncludeElementsInLinks.Checked
    End Sub
    Private Sub sbAuto_ItemClick(sender As Object, e As ItemClickEventArgs)
        SetAvailableDefintionSources(Me)
    End Sub
#End Region

End Class
End Namespace
