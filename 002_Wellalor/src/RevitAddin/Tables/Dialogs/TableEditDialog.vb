' Partial form class for editing a table. It declares designer controls for diagram, appearance
' and grid-column settings, along with private state. When the form loads, it binds the field
' grids to attribute lists. It writes the edited columns, filters and sort/group rules back to the
' table only when the dialog closes with OK. Nothing reaches the table while the dialog is open,
' and all changes are applied together at closing.
Imports System.ComponentModel

Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTab

Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents CheckEdit_UseDiagram As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl_Diagram As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl_DiagramValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_DiagramDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_DiagramDescription As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControl_DiagramDatasource As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_DiagramType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LookUpEdit_DiagramType As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents CheckEdit_AppearanceShowHeadings As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit_AppearanceShowGridlines As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GridColumnIsGrouped As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIsHiddenInSheet As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcStyles As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ceRemoveBorder As DevExpress.XtraEditors.CheckEdit


#Region "***** Fields *****"

    ''' <summary>
    ''' This is a plain List, unlike the SortedBindingList fields. Adding or removing
    ''' items raises no list-change notification.
    ''' </summary>
    Private listBoundAttributes As List(Of ObjectAttribute)
    Private pauseSourceFilterEdits As Boolean
    Private pauseSourceFilterListSelections As Boolean
    Private _enumMapperNumber As List(Of EnumDisplayItem(Of AttributeFilterType))
    Private _enumMapperString As List(Of EnumDisplayItem(Of AttributeFilterType))
    Private pauseFilterEdits As Boolean
    Private pauseFormatEdits As Boolean
    Private _hasDuplicatedColumns As Boolean

#End Region

    ''' <summary> Shows the attributes to choose from and the chosen ones; a double-click moves one across. </summary>
    Private Sub TableEditDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        GridControlAvailableFields.DataSource = listAvailableAttributes
        ' The selected grid shows listSortGroupAttributes itself, the same list that FormClosing
        ' later passes to tableColumns.UpdateColumns, so edits made through this grid are what the
        ' table receives.
        GridControlSelectedFields.DataSource = listSortGroupAttributes
        ' The double-click handler is attached in code rather than through a Handles clause, and
        ' because Load runs once per form instance it is registered a single time per dialog.
        AddHandler GridViewSelectedFields.DoubleClick, AddressOf OnGridViewSelectedFieldsDoubleClick
        SetAvailableDefintionSources(Me)
    End Sub

    ''' <summary> On OK the chosen fields, the filters and the sort and group rules go to the table. </summary>
    Private Sub TableEditDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any result other than OK, including closing with the window's close button, returns here
        ' and leaves the table unchanged.
        If DialogResult <> DialogResult.OK Then Return
        ' Order matters: tableColumns is rebuilt from the selected attributes first, so the next
        ' line hands the table the updated column set.
        tableColumns.UpdateColumns(listSortGroupAttributes)
        table.UpdateColumns(tableColumns)
        ' ToList gives the table new lists, so later changes to the dialog's own lists do not
        ' alter the table's collections.
        table.Datasource.AttributeFilters = listFilters.ToList()
        table.SortGroupColumns = listSortGroupColumns.ToList()
    End Sub
End Class
End Namespace
