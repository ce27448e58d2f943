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
    ''' These are instance fields, not constants. Each holds Nothing until code assigns it, so a
    ''' read before assignment yields Nothing rather than any default text.
    ''' </summary>
    Private UNMAPSTR As String
    Private DEFAULT_WORKSHEET_NAME As String
    Private GRANDTOTAL_TITLE As String
    Private HEADERDEFAULT As String
    Private TABLEDATASOURCEDEFAULT As String
    Private SHEETNAMEDEFAULT As String
    Private CATEGORYDEFAULT As String
    Private GRANDTOTALTITLEDEFAULT As String
    Private HORIZON_ALIGN As String
    Private VERTICLE_ALIGN As String
    Private _Hint As String
#End Region

#Region "***** Fields *****"

    ''' <summary>
    ''' Each of these references starts as Nothing in a new dialog. Code that reads them has to run
    ''' only after they are assigned.
    ''' </summary>
    Private table As Table
    Private tableColumns As TableColumnCollection
    Private sortedTableColumns As SortedBindingList(Of TableColumn)
    Private elements As ElementCollection

    'Spreadsheet
    Private _workbook As DevExpress.Spreadsheet.IWorkbook
    Private _styles As StyleCollection

    Private listAvailableAttributes As SortedBindingList(Of ObjectAttribute)
    Private listSortGroupAttributes As SortedBindingList(Of ObjectAttribute)
    Private listFilterAttributes As SortedBindingList(Of ObjectAttribute)
    ''' <summary>
    ''' This is a plain List, unlike the SortedBindingList fields around it. Adding or removing
    ''' items raises no list-change notification.
    ''' </summary>
    Private listBoundAttributes As List(Of ObjectAttribute)
    ''' <summary>
    ''' Starts False in each new dialog instance. The same holds for
    ''' pauseSourceFilterListSelections, pauseFilterEdits, pauseFormatEdits and
    ''' _hasDuplicatedColumns.
    ''' </summary>
    Private pauseSourceFilterEdits As Boolean
    ''' <summary>
    ''' Nothing until a list is assigned. Calling Add or iterating before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private listLinks As List(Of NamedValue)
    Private pauseSourceFilterListSelections As Boolean
    Private listFilters As SortedBindingList(Of AttributeFilter)
    Private _enumMapperNumber As List(Of EnumDisplayItem(Of AttributeFilterType))
    Private _enumMapperString As List(Of EnumDisplayItem(Of AttributeFilterType))
    Private listSortGroupColumns As SortedBindingList(Of SortGroupColumn)
    Private pauseFilterEdits As Boolean
    ''' <summary>
    ''' This array is Nothing, not empty, until one is assigned. Indexing it or looping over it with
    ''' For Each before then throws NullReferenceException.
    ''' </summary>
    Private _buttonEditCalculations As GridLookUpEdit()
    Private pauseFormatEdits As Boolean
    Private _hasDuplicatedColumns As Boolean

#End Region
End Class
End Namespace
