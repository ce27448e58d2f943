' Handles the filter grid and the sort/group grid of the table edit dialog. The filter toolbar
' buttons reorder filters in listFilters through MoveFilter and then reselect the moved row. Grid
' events coerce a filter's check value to its attribute's type, pick the filter-type editor, and
' gray out and lock cells that don't apply. They also reject rows whose filter reports per-field
' error text. RowCellStyle and ShowingEditor test the same conditions, so the grayed cells are
' exactly the ones that refuse editing.
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs
  Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub bbiDeleteFilter_ItemClick(
        ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

      ' Deletes every selected row, not only the focused one.
      Me.GridView_Filters.DeleteSelectedRows()

    End Sub

    Private Sub bbiFilterUp_ItemClick(
        ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles bbiFilterUp.ItemClick

      ' The move buttons are enabled only for a single selection, but this guard still covers an
      ' empty selection reaching the handler.
      If Me.GridView_Filters.GetSelectedRows().Count = 0 Then
        Return
      End If

      Dim rowHandle As Integer = Me.GridView_Filters.GetSelectedRows()(0)
      ' The new-item row has no filter in listFilters yet, so there is nothing to move.
      If Me.GridView_Filters.IsNewItemRow(rowHandle) Then
        Return
      End If

      Dim filter As AttributeFilter = TryCast(
            Me.GridView_Filters.GetRow(rowHandle), AttributeFilter)
      If filter Is Nothing Then
        Return
      End If

      MoveFilter(MoveDirection.Up, filter)

      ' Remove and Insert changed the filter's list index, so the old handle is stale. The handle
      ' is recomputed from the new index before the row is selected and focused again.
      rowHandle =
            Me.GridView_Filters.GetRowHandle(listFilters.IndexOf(filter))
      Me.GridView_Filters.SelectRow(rowHandle)
      Me.GridView_Filters.FocusedRowHandle = rowHandle

    End Sub

    Private Sub bbiFilterDown_ItemClick(
      ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
      Handles bbiFilterDown.ItemClick

      If Me.GridView_Filters.GetSelectedRows().Count = 0 Then
        ' nothing is selected
        Return
      End If

      Dim rowHandle As Integer = Me.GridView_Filters.GetSelectedRows()(0)
      If Me.GridView_Filters.IsNewItemRow(rowHandle) Then
        Return
      End If

      Dim filter As AttributeFilter = TryCast(
            Me.GridView_Filters.GetRow(rowHandle),
            AttributeFilter)
      If filter Is Nothing Then
        Return
      End If

      ' Mirrors the Up handler; MoveFilter itself ignores a filter that is already last.
      MoveFilter(MoveDirection.Down, filter)

      rowHandle =
            Me.GridView_Filters.GetRowHandle(
                  listFilters.IndexOf(filter))
      Me.GridView_Filters.SelectRow(rowHandle)
      Me.GridView_Filters.FocusedRowHandle = rowHandle

    End Sub

    Private Sub GridView_Filters_PostEditor(
        ByVal sender As Object, ByVal e As System.EventArgs)

      ' Posts the active editor's value to the bound filter before the editor closes, so later
      ' handlers see the edited value.
      Me.GridView_Filters.PostEditor()

    End Sub

    ''' <summary>
    ''' Reorders listFilters in place by removing the filter and reinserting it at the target index;
    ''' Up and Down return early at the list ends, while Top and Bottom always move.
    ''' </summary>
    Private Sub MoveFilter(
        ByVal direction As MoveDirection, ByVal filter As AttributeFilter)
      Dim index As Integer = listFilters.IndexOf(filter)
      Dim targetIndex As Integer = -1
      Select Case direction
        Case MoveDirection.Top
          targetIndex = 0
        Case MoveDirection.Up
          If index <= 0 Then
            Return
          End If

          targetIndex = index - 1
        Case MoveDirection.Down
          If index >= listFilters.Count - 1 Then
            Return
          End If

          targetIndex = index + 1
        Case MoveDirection.Bottom
          targetIndex = listFilters.Count - 1
      End Select

      ' A target of -1 remains for Bottom on an empty list, and for any direction value not listed
      ' above.
      If targetIndex < 0 Then
        Return
      End If

      ' Example: three filters, moving index 2 Up gives target 1; after Remove the list has two
      ' items, and Insert at 1 places the filter between them. For Bottom, Count - 1 is computed
      ' before Remove, which after removal equals the new end.
      listFilters.Remove(filter)
      listFilters.Insert(targetIndex, filter)

    End Sub

    Private Sub GridView_Filters_CellValueChanged(
        ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)

      Dim filter As AttributeFilter = TryCast(Me.GridView_Filters.GetRow(e.RowHandle), AttributeFilter)
      If filter Is Nothing Then
        Return
      End If

      ' Only edits to the check value column are coerced; other columns are left alone.
      If Not e.Column.FieldName = columnCheckValue.FieldName Then
        Return
      End If

      If filter.ObjAttribute Is Nothing Then
        Return
      End If

      Dim attributeType As Type = filter.ObjAttribute.GetAttributeType()
      If attributeType Is Nothing Then
        Return
      End If

      ' Coerces CheckValue to the attribute's type: Nothing becomes an empty string, 0 or True,
      ' and unparsable text is reset the same way. For an Integer attribute, "abc" becomes 0.
      If attributeType Is GetType(String) Then
        If filter.CheckValue Is Nothing Then
          filter.CheckValue = String.Empty
        End If

      ElseIf attributeType Is GetType(Integer) Then
        If filter.CheckValue Is Nothing Then
          filter.CheckValue = 0
        Else
          Dim intValue As Integer = 0
          ' The parsed number is discarded: a parsable value such as "12" is kept as entered, not
          ' replaced by the Integer 12.
          If Not Integer.TryParse(filter.CheckValue.ToString(), intValue) Then
            filter.CheckValue = 0
          End If
        End If

      ElseIf attributeType Is GetType(Double) Then
        If filter.CheckValue Is Nothing Then
          filter.CheckValue = 0
        Else
          Dim doubleValue As Double = 0
          If Not Double.TryParse(filter.CheckValue.ToString(), doubleValue) Then
            filter.CheckValue = 0
          End If
        End If

      ElseIf attributeType Is GetType(Boolean) Then
        If filter.CheckValue Is Nothing Then
          ' Boolean filters default to True, both for a missing value and for text that isn't
          ' "True" or "False".
          filter.CheckValue = True
        Else
          Dim boolValue As Boolean = False
          If Not Boolean.TryParse(filter.CheckValue.ToString(), boolValue) Then
            filter.CheckValue = True
          End If
        End If

      End If

    End Sub

    Private Sub GridView_Filters_CustomRowCellEdit(
        ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs)

      ' Only the filter type column gets a per-row editor; every other column keeps its own.
      If (Not e.Column.FieldName = columnFilterType.
          FieldName) Then
        Return
      End If

      ' ObjAttribute is not checked here; any exception is swallowed and leaves the column's
      ' default editor in place.
      Try
        Dim filter As AttributeFilter =
              TryCast(Me.GridView_Filters.GetRow(e.RowHandle),
                      AttributeFilter)
        If filter Is Nothing Then
          ' skip
        ElseIf filter.ObjAttribute.GetAttributeType() Is
                GetType(String) Then

          e.RepositoryItem = riLookUpEdit_FilterType_String
        Else

          ' Every non-String type, Boolean included, gets the numeric filter-type lookup.
          e.RepositoryItem = riLookUpEdit_FilterType_Numbers
        End If
      Catch ex As Exception
      End Try

    End Sub

    ''' <summary>
    ''' Shows LabelHelper's label for AttributeSource values; any other value keeps its default
    ''' display text.
    ''' </summary>
    Private Sub RepositoryItemGridLookUpEdit1View_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles RepositoryItemGridLookUpEdit1View.CustomColumnDisplayText
      If TypeOf e.Value Is AttributeSource Then
        e.DisplayText = LabelHelper.GetLabelFor(CType(e.Value, AttributeSource))
      End If
    End Sub

    ''' <summary>
    ''' Grays the same cells that ShowingEditor refuses to open: the filter type with no attribute
    ''' chosen, and the check value of a HasAttribute filter.
    ''' </summary>
    Private Sub GridView_Filters_RowCellStyle(
        ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)

      Try
        Dim filter As AttributeFilter =
              TryCast(Me.GridView_Filters.GetRow(
                   e.RowHandle), AttributeFilter)

        If filter Is Nothing Then
          ' skip
        Else

          Dim fieldName As String = CStr(e.Column.FieldName)
          Select Case fieldName

            Case (columnFilterType.FieldName)
              If (filter.ObjAttribute Is Nothing) Then
                e.Appearance.BackColor = System.Drawing.Color.LightGray
              End If

            Case (columnCheckValue.FieldName)
              If filter.FilterType = AttributeFilterType.HasAttribute Then
                e.Appearance.BackColor =
                System.Drawing.Color.LightGray
              End If

          End Select
        End If
      Catch ex As Exception
      End Try

    End Sub

    Private Sub GridView_Filters_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView_Filters.SelectionChanged
      ' Enabled only for exactly one selected row, because the move handlers act on the first
      ' selected row alone.
      Me.bbiFilterUp.Enabled =
      Me.GridView_Filters.SelectedRowsCount = 1

      Me.bbiFilterDown.Enabled =
      (Me.GridView_Filters.SelectedRowsCount = 1)

    End Sub

    ''' <summary>
    ''' Reads the focused row and column, since CancelEventArgs carries no row or column of its own.
    ''' </summary>
    Private Sub GridView_Filters_ShowingEditor(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GridView_Filters.ShowingEditor
      Try

        Dim filter As AttributeFilter =
              TryCast(Me.GridView_Filters.GetRow(
                  Me.GridView_Filters.FocusedRowHandle) _
                , AttributeFilter)
        If filter Is Nothing Then
          Return
        End If

        Dim fieldName As String = CStr(Me.GridView_Filters.FocusedColumn.FieldName)
        Select Case fieldName
          Case (columnFilterType.FieldName)
            ' disable the filter type editor
            ' while no attribute is chosen
            e.Cancel =
            (filter.ObjAttribute Is Nothing)
          Case (columnCheckValue.FieldName)
            ' disable editing check value when
            ' filter type is "has attribute"
            e.Cancel =
            filter.FilterType =
                AttributeFilterType.HasAttribute
        End Select
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' The filter's indexer returns error text for a field name. The first column with non-empty
    ''' text rejects the row and shows that text, and columns after it are not checked.
    ''' </summary>
    Private Sub GridView_Filters_RowValidating(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ValidateRowEventArgs)
      Dim filter As AttributeFilter = TryCast(e.Row, AttributeFilter)
      If filter Is Nothing Then
        Return
      End If

      Dim col As DevExpress.XtraGrid.Columns.GridColumn
      For Each col In Me.GridView_Filters.Columns

        If Not String.IsNullOrEmpty(filter(col.FieldName)) Then
          e.ErrorText = CStr(filter(col.FieldName))
          e.Valid = False
          Return
        End If

      Next

    End Sub

#Region "Sort Group Page"

    Private Sub GridView_SortGroup_PostEditor(
           ByVal sender As Object, ByVal e As System.EventArgs)

      Me.GridView_SortGroup.PostEditor()

    End Sub

    Private Sub GridView_SortGroup_RowCellStyle(
           ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)

      ' Takes the view from sender rather than the form field.
      Dim gridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
      Dim sortGroupColumn As SortGroupColumn = TryCast(gridView.GetRow(e.RowHandle), SortGroupColumn)
      If sortGroupColumn Is Nothing Then
        Return
      End If

      Dim fieldName As String = e.Column.FieldName
      Select Case fieldName

        ' These two fields are grayed when the rule has no column or is not valid; Or evaluates
        ' both properties every time.
        Case "â‰Ÿ.â€·â„¢âƒ¢ï¿¦", "â‰Ÿ.â€·â„¢âƒ¢ऄ"
          If Not sortGroupColumn.HasColumn Or Not sortGroupColumn.IsValid Then
            e.Appearance.BackColor =
            System.Drawing.Color.LightGray
          End If

        ' These three fields apply only to grouped rules, so they are grayed for rules that are
        ' not grouped.
        Case "â‰Ÿ.â€·â„¢âƒ¢", "â‰Ÿ.â€·â„¢âƒ¢â…¤", "â‰Ÿ.â€·â„¢âƒ¢ेत"
          If Not sortGroupColumn.IsGrouped Then
            e.Appearance.BackColor =
            System.Drawing.Color.LightGray
          End If

      End Select
    End Sub

    Private Sub GridView_SortGroup_SelectionChanged(
        ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) _
        Handles GridView_SortGroup.SelectionChanged

      ' Same single-selection rule as the filter page's move buttons.
      Me.bbiMoveSortRuleUp.Enabled =
      Me.GridView_SortGroup.SelectedRowsCount() = 1

      Me.bbiMoveSortRuleDown.Enabled =
      (Me.GridView_SortGroup.SelectedRowsCount = 1)

    End Sub

#End Region

  End Class

End Namespace
