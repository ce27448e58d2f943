' Validates and commits a table-editing dialog. On an OK close, it checks the current tab first
' and then the table info, fields and diagram tabs through ValidTab. The first tab that fails
' becomes selected and the close is cancelled; only when every check passes are the control values
' copied into Table. ValidTab also rebuilds the column-derived data sources when the attribute tab
' passes, so the grouping, diagram and format pickers and the final commit all use columns that
' match the chosen attributes. Switching tabs calls the same checks with ignoreFilters True, which
' softens some of them. Any exception during the commit is logged and the dialog result becomes
' Cancel.
Imports System.ComponentModel
Imports DevExpress.Spreadsheet.Charts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class TableEditDialog
    Inherits XtraForm

    ''' <summary>
    ''' Text shown by ValidTab when a check fails.
    ''' </summary>
    Dim SelectAttributesMessage, TableNameMessage, VisibleColumnMessage, DiagramColumnsMessage, DiagramSameColumnsMessage As String
    ''' <summary>
    ''' Working column set, rebuilt from ObjectAttributes in ValidTab's attribute case and handed to
    ''' Table.UpdateColumns on an OK close.
    ''' </summary>
    Dim Columns As TableColumnCollection
    ''' <summary>
    ''' Diagram-eligible columns, shared as the data source of both diagram lookups; ValidTab case 6
    ''' also uses it to confirm that the picked IDs still exist.
    ''' </summary>
    Dim FilteredColumns As SortedBindingList(Of TableColumn)
    ''' <summary>
    ''' May be Nothing; the close writes scope and phase settings only when both it and its
    ''' FilterData exist.
    ''' </summary>
    Dim ElementFilterData As ElementCollection
    Dim ObjectAttributes As SortedBindingList(Of ObjectAttribute)
    ''' <summary>
    ''' Copy of ObjectAttributes taken whenever the attribute tab passes with at least one
    ''' attribute.
    ''' </summary>
    Dim ObjectAttributesAdded As List(Of ObjectAttribute)
    ''' <summary>
    ''' Written to Table.Datasource.AttributeFilters on close; ValidTab case 2 requires every field
    ''' of every filter to be non-empty.
    ''' </summary>
    Dim TableFilters As SortedBindingList(Of AttributeFilter)
    ''' <summary>
    ''' Pruned in ValidTab case 1 so that it only refers to columns that can still be sorted.
    ''' </summary>
    Dim Groupingcolumns As SortedBindingList(Of SortGroupColumn)

    Private Sub StyleDropDown(sender As Object, e As EventArgs)
        Helper.DropdownSourceStyle3(GridViewAvailableFields, 0)
    End Sub

    Private Sub SettingsDialog_FormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Dim fieldsTabIndex As Integer = xtcMain.TabPages.IndexOf(XtraTabPageFields)
                Dim tableInfoTabIndex As Integer = xtcMain.TabPages.IndexOf(XtraTabPageTableInfo)
                Dim diagramTabIndex As Integer = xtcMain.TabPages.IndexOf(XtraTabPageDiagram)

                ' The visible tab is checked first, with full messages, so an error is reported
                ' where the user already is.
                e.Cancel = Not ValidTab(xtcMain.SelectedTabPageIndex, False)
                ' Each remaining tab is skipped if it is the selected one, because it was just
                ' checked. On failure that tab is brought forward so the message matches the
                ' visible page; the order is table info, fields, then diagram.
                If Not e.Cancel AndAlso tableInfoTabIndex <> xtcMain.SelectedTabPageIndex Then
                    e.Cancel = Not ValidTab(tableInfoTabIndex, False)
                    If e.Cancel Then xtcMain.SelectedTabPageIndex = tableInfoTabIndex
                End If
                If Not e.Cancel AndAlso fieldsTabIndex <> xtcMain.SelectedTabPageIndex Then
                    e.Cancel = Not ValidTab(fieldsTabIndex, False)
                    If e.Cancel Then xtcMain.SelectedTabPageIndex = fieldsTabIndex
                End If
                If Not e.Cancel AndAlso diagramTabIndex <> xtcMain.SelectedTabPageIndex Then
                    e.Cancel = Not ValidTab(diagramTabIndex, False)
                    If e.Cancel Then xtcMain.SelectedTabPageIndex = diagramTabIndex
                End If

                ' Nothing is written to Table unless all the checks above passed.
                If e.Cancel Then Exit Sub

                ' Clearing borders and resetting the split row only take effect as part of a
                ' formatting reset.
                If CheckEdit_ResetFormatting.Checked Then
                    Table.ResetFormatting()
                    If CheckEdit_ClearBorders.Checked Then
                        Table.FormatOptions.ClearBorder()
                    End If
                    If CheckEdit_ResetSplitRow.Checked Then
                        Table.ResetSplitRow()
                    End If
                End If

                'Appearance
                Table.FormatOptions.HeaderStyle.StyleName = GridLookUpEdit_Appearence_HeaderStyle.EditValue.ToString()

                ' Each style lookup must hold a value; a Nothing EditValue raises in ToString,
                ' which the Catch turns into a cancelled dialog.
                Table.FormatOptions.FooterStyle.StyleName = GridLookUpEdit_Appearence_FooterStyle.EditValue.ToString()
                Table.FormatOptions.GroupHeaderStyle.StyleName = GridLookUpEdit_Appearence_GroupHeaderStyle.EditValue.ToString()
                Table.FormatOptions.GroupsFooterStyle.StyleName = GridLookUpEdit_Appearence_GroupFooterStyle.EditValue.ToString()

                Table.FormatOptions.GroupBlankStyle.StyleName = GridLookUpEdit_Appearence_GroupBlankStyle.EditValue.ToString()

                Table.FormatOptions.EvenRowStyle.StyleName = GridLookUpEdit_Appearence_EvenRowStyle.EditValue.ToString()
                Table.FormatOptions.OddRowStyle.StyleName = GridLookUpEdit_Appearence_OddRowStyle.EditValue.ToString()

                Table.FormatOptions.ShowGridLines = CheckEdit_AppearanceShowGridlines.Checked
                Table.FormatOptions.ShowSheetHeadings = CheckEdit_AppearanceShowSheetHeadings.Checked
                Table.ShowGrandTotalTitle = CheckEditShowGrandTotalTitle.Checked

                ' The title text box is ignored unless the table uses a custom title.
                If Table.UseCustomTitle Then
                    Table.Title = TextEdit_Title.Text
                End If
                Table.ShowGrandTotal = CheckEdit_ShowGrandTotal.Checked
                Table.ShowHeaders = CheckEdit_ShowHeaders.Checked
                Table.Itemize = CheckEditItemize.Checked

                Table.UpdateColumns(Columns)
                ' ToList hands the table new lists, separate from the dialog's binding lists.
                Table.Datasource.AttributeFilters = TableFilters.ToList()

                'Grouping and Sorting
                Table.SortGroupColumns = Groupingcolumns.ToList()
                Table.SetTableName(ButtonEdit_TableName.Text)

                'Filtering and Datasource
                If ElementFilterData IsNot Nothing Then
                    If ElementFilterData.FilterData IsNot Nothing Then
                        ' CStr of a Nothing combo value yields Nothing, so an empty phase or phase
                        ' filter is stored as Nothing.
                        ElementFilterData.FilterData.Scope = CType(LookUpEdit_Datasource.EditValue, FilterScope)
                        ElementFilterData.FilterData.IncludeLinkedElement = CheckEdit_IncludeLinkElements.Checked
                        ElementFilterData.FilterData.PhaseName = CStr(ComboBoxEdit_Phase.EditValue)
                        ElementFilterData.FilterData.PhasFilterName = CStr(ComboBoxEdit_PhaseFilter.EditValue)
                    End If
                End If

                'Diagram
                Table.ChartOptions.UseDiagram = CheckEdit_UseDiagram.Checked
                ' Chart type and column IDs are written only while the diagram is enabled;
                ' otherwise the earlier values stay. ValidTab case 6 has already ensured that both
                ' IDs are set, so CInt does not meet Nothing here.
                If CheckEdit_UseDiagram.Checked Then
                    Table.ChartOptions.ChartType = CType(GridLookUpEdit_DiagramTypes.EditValue, ChartType)
                    Table.ChartOptions.DescriptionColumnID = CInt(GridLookUpEdit_DiagramDescription.EditValue)
                    Table.ChartOptions.ValueColumnID = CInt(GridLookUpEdit_DiagramValue.EditValue)
                End If
            End If
        Catch ex As Exception
            Logger.Log(ex)
            ' Writes made to Table before the exception are kept; only the dialog result is
            ' downgraded.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Try

    End Sub


    ''' <summary>
    ''' Returns whether the tab at tabIndex is acceptable. ignoreFilters True, used when switching
    ''' tabs, suppresses the empty-attribute and empty-name failures and skips the diagram check;
    ''' the other cases ignore it. An index with no case returns bRet's default of False.
    ''' </summary>
    Private Function ValidTab(tabIndex As Integer, ignoreFilters As Boolean) As Boolean
        Dim bRet As Boolean

        Select Case tabIndex
            Case 1
                ' With no attributes and ignoreFilters True the case returns True without
                ' rebuilding, so the derived lists keep their previous contents.
                If ObjectAttributes.Count = 0 Then
                    If Not ignoreFilters Then
                        MessageHelper.ShowInformation(SelectAttributesMessage)
                        Return False
                    End If
                End If
                If ObjectAttributes.Count > 0 Then
                    ObjectAttributesAdded = New List(Of ObjectAttribute)(ObjectAttributes)
                    Columns.UpdateColumns(ObjectAttributes)
                    riLookUpEditSortAttribute.DataSource = Columns.Where(AddressOf IsSortColumn).ToList()
                    ' The loop walks backwards so that RemoveAt does not shift items not yet
                    ' visited. A grouping entry is dropped when its ColumnID is no longer a
                    ' sortable column, for example after its attribute was deselected.
                    For index = Groupingcolumns.Count - 1 To 0 Step -1
                        If riLookUpEditSortAttribute.GetDataSourceRowByKeyValue(Groupingcolumns(index).ColumnID) Is Nothing Then
                            Groupingcolumns.RemoveAt(index)
                        End If
                    Next
                    ' A new list is built on each pass, and both diagram lookups share it.
                    FilteredColumns = New SortedBindingList(Of TableColumn)(Columns.Where(AddressOf IsDiagramColumn))
                    GridLookUpEdit_DiagramDescription.Properties.DataSource = FilteredColumns
                    GridLookUpEdit_DiagramValue.Properties.DataSource = FilteredColumns
                    GridControlFormat.DataSource = New SortedBindingList(Of TableColumn)(Columns.Where(AddressOf IsFormatColumn).ToList())
                End If
                Return True

            Case 3
                Return True

            Case 4
                Dim visibleColumnFound As Boolean = False
                ' This checks Table.Columns, not the dialog's working Columns.
                For Each column As TableColumn In Table.Columns
                    If column.Visible Then
                        visibleColumnFound = True
                        Exit For
                    End If
                Next
                If Not visibleColumnFound Then
                    MessageHelper.ShowInformation(VisibleColumnMessage)
                    Return False
                End If
                Return True

            Case 5
                Return True

            Case 6
                If ignoreFilters Then Return True
                If Not CheckEdit_UseDiagram.Checked Then Return True

                ' For example, description 3 and value 3 pass the existence check below, then fail
                ' the same-column test.
                If GridLookUpEdit_DiagramDescription.EditValue Is Nothing OrElse GridLookUpEdit_DiagramValue.EditValue Is Nothing Then
                    MessageHelper.ShowWarning(DiagramColumnsMessage)
                    Return False
                End If

                Dim descriptionID As Integer = CInt(GridLookUpEdit_DiagramDescription.EditValue)
                Dim valueID As Integer = CInt(GridLookUpEdit_DiagramValue.EditValue)
                ' A saved ID can be absent from FilteredColumns after case 1 has rebuilt it from a
                ' changed attribute set.
                If FilteredColumns.FirstOrDefault(Function(column) column.ColumnID = descriptionID) Is Nothing OrElse
                   FilteredColumns.FirstOrDefault(Function(column) column.ColumnID = valueID) Is Nothing Then
                    MessageHelper.ShowWarning(DiagramColumnsMessage)
                    Return False
                End If

                If descriptionID = valueID Then
                    MessageHelper.ShowInformation(DiagramSameColumnsMessage)
                    Return False
                End If
                Return True

            Case 0
                ' A table name is required only when it is also used as the sheet name.
                If CheckEdit_TableNameAsSheetName.Checked Then
                    If String.IsNullOrEmpty(ButtonEdit_TableName.Text) AndAlso Not ignoreFilters Then
                        MessageHelper.ShowInformation(TableNameMessage)
                        Return False
                    End If
                End If
                Return True

            Case 2
                ' The checks read from TableFilters, so the row loop repeats them once per data
                ' row. With no rows or no filters the tab passes; a single empty field in any
                ' filter fails it.
                For rowhandle = 0 To GridView_Filters.DataRowCount - 1
                    For Each filter As AttributeFilter In TableFilters
                        For Each column As GridColumn In GridView_Filters.Columns
                            Dim ObjectValue As String = filter.GetFieldValue(column.FieldName)
                            If Not String.IsNullOrEmpty(ObjectValue) Then
                                Continue For
                            Else
                                bRet = False
                                Return bRet
                            End If
                        Next
                    Next
                Next
                Return True
        End Select

        Return bRet
    End Function

    ''' <summary>
    ''' Blocks leaving a tab whose content fails the lenient check.
    ''' </summary>
    Private Sub xtcMain_Validating(sender As Object, e As CancelEventArgs)
        e.Cancel = Not ValidTab(xtcMain.SelectedTabPageIndex, True)
    End Sub

    Private Sub PhaseDropDown(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles ButtonEdit_Category.ButtonClick
        Dim index = e.Button.Index
        If index = 0 Then

        End If
    End Sub

    Private Sub ButtonEditTableName(sender As Object, e As ButtonPressedEventArgs)
        Dim index = e.Button.Index

        ' Button 0 clears the name and returns focus to the editor.
        If (index = 0) Then
            ButtonEdit_TableName.Text = ""
            ButtonEdit_TableName.Select()
        End If
    End Sub
End Class
End Namespace
