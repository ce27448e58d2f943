' Fills every control of the table edit dialog when its control panel loads, reading the table's
' stored settings from tableName and the schedule's source and filter settings from
' m_scheduleData. Phases and phase filters come from the active Revit document through MyRegistry,
' and the grids bind to collections kept elsewhere on the form (SelectedFields, filtersView,
' SortGroupColumns, TableColumns and others). Where one control's state depends on another, such
' as the grand total options or the chart series, the order of assignments matters. Change
' handlers for filter types, sort columns and tab validation are attached here. Any exception
' stops the rest of the setup and is only logged.
#Region "Imports"

Imports System.ComponentModel
Imports System.Data
Imports System.Text
Imports System.Xml.Serialization

Imports DevExpress.Spreadsheet.Charts
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTab
Imports DevExpress.XtraTreeList.Nodes

Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Model
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.Spreadsheet.Utils

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

#End Region ' Imports

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class TableEditDialog
        Inherits XtraForm

#Region "User Control Events"

        ''' <summary>
        ''' Data Binding of Controls on the Form
        ''' </summary>
        ''' <param name="sender">Event source</param>
        ''' <param name="e">Event Argument</param>
        Private Sub ControlPanel_Loaded(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Every step below runs inside one Try, so an exception at any point leaves the later
            ' controls unbound and the dialog only partly filled, with the error passed to
            ' LogError.
            Try
                ' Data bind (one-way bind) table name (schedule name) to tool window.
                ButtonEdit_TableName.Text = tableName.Caption

                ' A built-in description is recorded only when GetTableName returns a non-empty
                ' name for tableName.
                If Not String.IsNullOrEmpty(GetTableName(tableName)) Then
                    ' Save the built-in description when the table has a name.
                    AddTableBuiltInDescription(Me, String.Format("TableEditDialog.BuiltInDescription.SaveinDB", _
                        GetTableName(Me), tableName.Caption))
                End If

                ' The lookup shows the LIT_DISPLAY member of each enum item but stores its
                ' LIT_VALUE, so EditValue holds a FilterScope value.
                LookUpEdit_Datasource.Properties.DisplayMember = LIT_DISPLAY
                LookUpEdit_Datasource.Properties.ValueMember = LIT_VALUE

                LookUpEdit_Datasource.Properties.DataSource = EnumDisplayItem(Of FilterScope).GetFilterScopeTypes()

                ' Project is only a default; when schedule filter data exists, the scope is
                ' overwritten from it further down.
                LookUpEdit_Datasource.EditValue = FilterScope.Project

                ' Phase names are added in the order the document returns them, and that order is
                ' what the next step relies on.
                For Each ph As Phase In MyRegistry.ActiveUIDocument.Document.Phases
                    ComboBox_Phase.Properties.Items.Add(ph.Name)
                Next

                ' The last one is always the phase in which the schedule is created
                ComboBox_Phase.SelectedIndex = ComboBox_Phase.Properties.Items.Count - 1

                ' When several phase filters pass IsDefaultPhaseFilter, each match moves the
                ' selection to itself, so the last match stays selected.
                For Each phf As Autodesk.Revit.DB.PhaseFilter In MyRegistry.PhaseFilters
                    ComboBox_PhaseFilter.Properties.Items.Add(phf.Name)
                    If IsDefaultPhaseFilter(phf) Then
                        ComboBox_PhaseFilter.SelectedIndex = ComboBox_PhaseFilter.Properties.Items.Count - 1
                    End If
                Next

                ' Set the values in UI Elements
                If (Not (m_scheduleData Is Nothing)) AndAlso _
                        (Not (m_scheduleData.FilterData Is Nothing)) Then

                    'Source Group Box
                    ComboBox_Phase.Enabled = Not m_scheduleData.IsKeySchedule
                    ' Key schedules have no phase settings, so both phase controls are disabled
                    ' for them.
                    ComboBox_PhaseFilter.Enabled = Not m_scheduleData.IsKeySchedule
                    ' The stored scope is cast back to the FilterScope enum so it matches the
                    ' lookup's LIT_VALUE values.
                    LookUpEdit_Datasource.EditValue = CType(m_scheduleData.FilterData.FilterScope, FilterScope)

                    ' Phase Group Box
                    If ComboBox_Phase.Properties.Items.Contains(m_scheduleData.FilterData.PhaseData) Then
                        ' The stored phase is applied only when its name is in the list; otherwise
                        ' the last phase picked above stays selected.
                        ComboBox_Phase.SelectedItem = m_scheduleData.FilterData.PhaseData
                    End If

                    ' FilterData has to be an ElementFilterData for this cast and the next ones to
                    ' succeed; a failed cast goes to the Catch and ends the setup.
                    If ComboBox_PhaseFilter.Properties.Items.Contains(CType(m_scheduleData.FilterData, ElementFilterData).PhaseFilterName) Then
                        ComboBox_PhaseFilter.EditValue = CType(m_scheduleData.FilterData, ElementFilterData).PhaseFilterName
                    End If

                    CheckEditIncludeElementsInLinks.Checked = CType(m_scheduleData.FilterData, ElementFilterData).IncludeLinkedElement

                    ' Categories
                    Dim categoriesToolTipText As New StringBuilder()
                    ' The names go into two outputs: an inline string for the text box and a
                    ' tooltip with one name per line.
                    Dim categoriesNames As String = String.Empty
                    For Each bic As BuiltInCategory In m_scheduleData.FilterData.Categories
                        ' The separator is added only before the second and later names. For
                        ' example, Walls and Doors give "Walls", then the separator, then "Doors",
                        ' and the tooltip gets two lines.
                        If Not String.IsNullOrEmpty(categoriesNames) Then
                            ' Separate the category names.
                            categoriesNames = categoriesNames & "TableEditDialog.Categories.Elipsis"
                        End If
                        Dim bicName As String = GetCategoryName(bic)
                        categoriesNames = categoriesNames & bicName
                        categoriesToolTipText.AppendLine(bicName)
                    Next

                    ' Display the category names in the fields text edit
                    TextEditCategories.Text = categoriesNames
                    ' The multi-line list is shown as a SuperToolTip because a long single-line
                    ' category string may be cut off in the text box.
                    Dim superToolTipArgs As New SuperToolTipSetupArgs()
                    superToolTipArgs.Contents.Text = categoriesToolTipText.ToString()
                    Dim categoriesToolTip As New SuperToolTip()
                    categoriesToolTip.Setup(superToolTipArgs)
                    TextEditCategories.SuperTip = categoriesToolTip
                Else
                    ' Without schedule filter data, the source, category and phase controls are
                    ' disabled, although the data source lookup still shows its Project default.
                    LookUpEdit_Datasource.Enabled = False
                    TextEditCategories.Enabled = False
                    ButtonEditCategories.Enabled = False
                    ComboBox_Phase.Enabled = False
                    Me.ComboBox_PhaseFilter.Enabled = False
                End If

                'Data Bind ListGrid Controls
                ' Data bind GridControlTableSortGroups to TableSortGroups.
                GridControlTableSortGroups.DataSource = TableSortGroups

                ' The grids bind straight to the form's collections, so edits in the grids change
                ' those collections.
                GridControlSelectedFields.DataSource = SelectedFields

                ' Source filter
                LookUpEditSourceFilter.Properties.DisplayMember = LIT_COLUMN_TITLE
                ' Each entry shows its column title but stores its field id, so the lookup's value
                ' is a field id.
                LookUpEditSourceFilter.Properties.ValueMember = LIT_FIELD_ID

                ' A single column with an empty caption makes the dropdown list only the titles.
                LookUpEditSourceFilter.Properties.Columns.Add(New LookUpColumnInfo(LIT_COLUMN_TITLE, ""))

                LookUpEditSourceFilter.Properties.DataSource = ScheduleableFields

                ' ForceInitialize loads the data source first, so that selecting by ItemIndex on
                ' the next line finds the first field.
                LookUpEditSourceFilter.Properties.ForceInitialize()

                ' Index 0 preselects the first schedulable field.
                LookUpEditSourceFilter.ItemIndex = 0

                ' The edit button starts disabled and is enabled only when exactly one row is
                ' selected and that row is a CalculationAttribute.
                bbiEditCalculationAttribute.Enabled = False
                If Me.GridViewSelectedFields.SelectedRowsCount = 1 Then
                    Dim attribute As ObjectAttribute = TryCast( _
                        Me.GridViewSelectedFields.GetRow(Me.GridViewSelectedFields.GetSelectedRows()(0)), _
                        ObjectAttribute)
                    If (Not attribute Is Nothing) Then
                        If (TypeOf attribute Is CalculationAttribute) Then
                            bbiEditCalculationAttribute.Enabled = True
                        End If
                    End If
                End If

                'Initialise Filters
                GridControl_Filters.DataSource = filtersView

                ' Filter's Attributes
                RepositoryItemGridLookUpEdit_Filter_Attribute.DataSource = FilteredScheduleableFields

                ' for filter rules.
                ' Bind the Filter Type.
                riLookUpEdit_FilterType_String.DisplayMember = LIT_DISPLAY
                ' Text and number attributes get different rule lists, and Equal and HasAttribute
                ' appear in both.
                riLookUpEdit_FilterType_String.ValueMember = LIT_VALUE
                ' The text list holds the string comparisons: BeginsWith, Contains, EndsWith,
                ' Equal and HasAttribute.
                AttributeFilterTypesText = EnumDisplayItem(Of AttributeFilterType).GetAttributeFilterTypes(AttributeFilterType.BeginsWith, _
                                                                          AttributeFilterType.Contains, _
                                                                          AttributeFilterType.EndsWith, _
                                                                          AttributeFilterType.Equal, _
                                                                          AttributeFilterType.HasAttribute)

                ' The number list holds the ordering comparisons Greater, GreaterOrEqual, Less and
                ' LessOrEqual, plus Equal and HasAttribute.
                AttributeFilterTypesNumbers = EnumDisplayItem(Of AttributeFilterType).GetAttributeFilterTypes(AttributeFilterType.Greater, _
                                                                                     AttributeFilterType.GreaterOrEqual, _
                                                                                     AttributeFilterType.Less, _
                                                                                     AttributeFilterType.LessOrEqual, _
                                                                                     AttributeFilterType.Equal, _
                                                                                     AttributeFilterType.HasAttribute)
                riLookUpEdit_FilterType_String.DataSource = AttributeFilterTypesText
                riLookUpEdit_FilterType_Numbers.DataSource = AttributeFilterTypesNumbers

                ' Both repository editors share one handler, so a rule-type change is handled the
                ' same way for text and number attributes.
                AddHandler riLookUpEdit_FilterType_String.EditValueChanged, AddressOf GridControlFilters_LookUpEdit_FilterType_EditValueChanged
                AddHandler riLookUpEdit_FilterType_Numbers.EditValueChanged, AddressOf GridControlFilters_LookUpEdit_FilterType_EditValueChanged

                'Initialise Sorting
                GridControl_SortGroup.DataSource = SortGroupColumns

                ' Only columns for which IsSortableColumn returns True are offered as sort
                ' attributes, and the result is copied into a new list.
                riLookUpEditSortAttribute.DataSource = TableColumns.Where(AddressOf IsSortableColumn).ToList()

                ' The sort order lookup offers just two items, Ascending and Descending, shown
                ' with the header display texts.
                riLookUpEditSortOrder.DataSource = New SortedBindingList(Of EnumDisplayItem(Of SortingOrder))(New EnumDisplayItem(Of SortingOrder)() {New EnumDisplayItem(Of SortingOrder)(SortingOrder.Ascending, HeaderDisplayOrderAscending), New EnumDisplayItem(Of SortingOrder)(SortingOrder.Descending, HeaderDisplayOrderDescending)})
                For Each col As GridColumn In Me.GridView_SortGroup.Columns
                    ' Each sort grid column's editor reports edits to
                    ' GridControl_SortGroup_EditValueChanged; a column without a ColumnEdit would
                    ' throw here and end the setup.
                    AddHandler col.ColumnEdit.EditValueChanged, AddressOf GridControl_SortGroup_EditValueChanged

                Next col

                ' Appearance
                ' Grand Total Title
                ButtonEditCustomGrandTotalTitle.Text = tableName.GrandTotalTitle

                ' The stored checkbox values are loaded first, and the dependency rules below may
                ' then override them.
                CheckEditShowGrandTotalTitle.Checked = tableName.ShowGrandTotalTitle

                'Data Bind Check Edits
                CheckEditShowGrandTotalCount.Checked = tableName.ShowGrandTotalCount
                CheckEditShowGrandTotal.Checked = tableName.ShowGrandTotal
                CheckEditItemize.Checked = tableName.ItemizeAppearance

                ' Enable the Grand Total Title checkbox depending upon whether or not 
                ' Grand Total checkbox is checked.
                CheckEditShowGrandTotalTitle.Enabled = CheckEditShowGrandTotal.Checked

                ' Enable the Grand Total Count checkbox depending upon whether or not 
                ' Grand Total checkbox is checked.
                CheckEditShowGrandTotalCount.Enabled = CheckEditShowGrandTotal.Checked

                ' If Grand Total is not shown, the grand total title and
                ' grand total count checkboxes need to be un-checked.
                If Not CheckEditShowGrandTotal.Checked Then
                    ' When the grand total is hidden, a stored title or count flag is cleared. For
                    ' example, ShowGrandTotal False with ShowGrandTotalTitle True leaves the title
                    ' unchecked, and the title edit below becomes disabled and empty.
                    CheckEditShowGrandTotalTitle.Checked = False
                    CheckEditShowGrandTotalCount.Checked = False
                End If

                ' ButtonEditCustomGrandTotalTitle's enable status depends on CheckEditShowGrandTotalTitle.
                ButtonEditCustomGrandTotalTitle.Enabled = CheckEditShowGrandTotalTitle.Checked

                ' Clear the control's content if no grand total title is shown.
                ButtonEditCustomGrandTotalTitle.Text = If(CheckEditShowGrandTotalTitle.Checked, _
                        tableName.GrandTotalTitle, String.Empty)

                ' Calculation types are wrapped in a SortedBindingList so the format grid's lookup
                ' can sort them.
                riLookUpEditFormatCalculationType.DataSource = _
                    New SortedBindingList(Of EnumDisplayItem(Of CalculationType))(EnumDisplayItem(Of CalculationType).GetCalculationTypes())

                ' The format grid lists only columns whose Hidden flag is False.
                GridControlFormatColumns.DataSource = _
                    New SortedBindingList(Of TableColumn)(TableColumns.Where(Function(tc As TableColumn) tc.Hidden = False).ToList())

                ' Appearence
                gcStyles.Enabled = ceUseStyles.Checked

                ' These are the seven appearance lookups, with the header style first.
                AppearanceStyleEdits = New GridLookUpEdit() _
                        {GridLookUpEdit_Appearence_HeaderStyle, GridLookUpEdit_Appearence_FooterStyle, _
                            GridLookUpEdit_Appearence_GroupHeaderStyle, _
                            GridLookUpEdit_Appearence_GroupFooterStyle, _
                            GridLookUpEdit_Appearence_GroupBlankStyle, GridLookUpEdit_Appearence_EvenRowStyle, _
                            GridLookUpEdit_Appearence_OddRowStyle}

                ' The loop starts at 1, so each of the other six editors copies the popup view
                ' layout of the first one.
                For index As Integer = 1 To AppearanceStyleEdits.Count() - 1
                    AppearanceStyleEdits(index).Properties.View.Assign(AppearanceStyleEdits(0).Properties.View, True)
                Next

                For Each gridLookUpEditAppearence As GridLookUpEdit In AppearanceStyleEdits
                    gridLookUpEditAppearence.Properties.DisplayMember = LIT_DISPLAY
                    ' Value and display both use LIT_DISPLAY, so EditValue is the style name,
                    ' which matches the StyleName values assigned below.
                    gridLookUpEditAppearence.Properties.ValueMember = LIT_DISPLAY
                    gridLookUpEditAppearence.Properties.DataSource = AppearanceStyleListTable
                Next

                ' Header
                GridLookUpEdit_Appearence_HeaderStyle.EditValue = tableName.FormatOptions.HeaderStyle.StyleName

                ' Footer
                GridLookUpEdit_Appearence_FooterStyle.EditValue = tableName.FormatOptions.FooterStyle.StyleName

                ' Group Header
                GridLookUpEdit_Appearence_GroupHeaderStyle.EditValue = tableName.FormatOptions.GroupHeaderStyle.StyleName

                ' Group Footer
                GridLookUpEdit_Appearence_GroupFooterStyle.EditValue = tableName.FormatOptions.GroupFooterStyle.StyleName

                ' Group Blank characters
                GridLookUpEdit_Appearence_GroupBlankStyle.EditValue = tableName.FormatOptions.BlankLinesStyle.StyleName

                ' Items
                ' Even Row
                GridLookUpEdit_Appearence_EvenRowStyle.EditValue = tableName.FormatOptions.EvenRowStyle.StyleName

                ' Odd Row elements
                GridLookUpEdit_Appearence_OddRowStyle.EditValue = tableName.FormatOptions.OddRowStyle.StyleName

                ' Grid Lines check edit
                CheckEditGridLines.Checked = tableName.FormatOptions.ShowGridLines

                ' Headings check edit
                CheckEdit_AppearanceShowHeadings.Checked = tableName.FormatOptions.ShowTitle


                'Chart 
                CheckEditChart.Checked = tableName.ChartOptions.IsChart
                ' The series lookup follows the chart checkbox, so it is disabled when the table
                ' is not a chart.
                Me.GridLookUpEdit_DiagramSeries.Enabled = Me.CheckEditChart.Checked

                ' GridLookUp Diagram Description
                GridLookUpEdit_DiagramDescription.Properties.DisplayMember = LIT_COLUMN_NAME
                ' Both diagram lookups use SimpleFields, showing a column name and storing its
                ' LIT_VALUE, which is compared with the stored column ids.
                GridLookUpEdit_DiagramDescription.Properties.ValueMember = LIT_VALUE
                GridLookUpEdit_DiagramDescription.Properties.DataSource = SimpleFields

                ' A stored id of -1 means no description column was chosen, so the lookup is left
                ' empty.
                If (tableName.ChartOptions.DescriptionColumnID <> -1) Then
                    GridLookUpEdit_DiagramDescription.EditValue = _
                            tableName.ChartOptions.DescriptionColumnID
                End If

                ' GridLookUp Diagram Value
                GridLookUpEdit_DiagramValue.Properties.DisplayMember = LIT_COLUMN_NAME
                GridLookUpEdit_DiagramValue.Properties.ValueMember = LIT_VALUE
                GridLookUpEdit_DiagramValue.Properties.DataSource = SimpleFields

                ' As with the description, -1 leaves the value lookup without a selection.
                If (tableName.ChartOptions.ValueColumnID <> -1) Then
                    GridLookUpEdit_DiagramValue.EditValue = _
                            tableName.ChartOptions.ValueColumnID
                End If

                'LookUp Edit Diagram Type
                LookUpEdit_DiagramType.Properties.DisplayMember = LIT_DISPLAY
                LookUpEdit_DiagramType.Properties.ValueMember = LIT_VALUE
                ' The chart type lookup stores ChartType enum values, so the stored ChartType can
                ' be assigned to it directly.
                LookUpEdit_DiagramType.Properties.DataSource = EnumDisplayItem(Of ChartType).GetChartTypes()
                LookUpEdit_DiagramType.EditValue = tableName.ChartOptions.ChartType

                For Each xtraTabPage As XtraTabPage In xtcMain.TabPages
                    ' Each tab page gets the same Validating handler, so leaving any tab can run
                    ' validation.
                    AddHandler xtraTabPage.Validating, AddressOf xtraTabPage_Validating
                Next
                ' Select the first Tab Page.
                xtcMain.SelectedTabPage = XtraTabPageFields

            Catch ex As System.Exception
                ' The exception is only logged and not rethrown, so the dialog still opens with
                ' whatever was bound before the failure.
                LogError(ex)
            End Try
        End Sub

#End Region ' User Control Events

    End Class
End Namespace
