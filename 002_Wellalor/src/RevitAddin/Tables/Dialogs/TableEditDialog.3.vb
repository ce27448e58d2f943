' Builds the dialog's working state from a table: the filters, columns and sort/group columns are
' cloned, so edits in the dialog do not change the table's own objects. The datasource's
' attributes are split into two disjoint lists. One holds attributes bound to columns plus
' required ones, and the other holds the rest. A list of attribute sources is also built for
' linking. The workbook comes from the table's worksheet when the table has a defined name,
' otherwise from the caller.
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class TableEditDialog
        Inherits XtraForm

        Private UNMAPSTR As String = ""
        Private DEFAULT_WORKSHEET_NAME As String = ""
        Private GRANDTOTAL_TITLE As String = ""
        Private HEADERDEFAULT As String = ""
        Private TABLEDATASOURCEDEFAULT As String = ""
        Private SHEETNAMEDEFAULT As String = ""
        Private CATEGORYDEFAULT As String = ""
        Private GRANDTOTALTITLEDEFAULT As String = ""
        Private HORIZON_ALIGN As String = ""
        Private VERTICLE_ALIGN As String = ""
        Private _Hint As String = ""
        Private table As Data.Table
        Private tableColumns As Data.TableColumnCollection
        Private sortedTableColumns As SortedBindingList(Of Data.TableColumn)
        Private elements As ElementCollection
        Private _workbook As IWorkbook
        Private _styles As StyleCollection
        Private listFilterAttributes As SortedBindingList(Of ObjectAttribute)
        Private listAvailableAttributes As SortedBindingList(Of ObjectAttribute)
        Private listSortGroupAttributes As SortedBindingList(Of ObjectAttribute)
        Private listLinks As New List(Of AttributeItem)
        Private hasDefinedName As Boolean
        Private listFilters As SortedBindingList(Of AttributeFilter)
        Private listSortGroupColumns As SortedBindingList(Of SortGroupColumn)
        Private dqwxgVakAj As Boolean = False
        Private _buttonEditCalculations As GridLookUpEdit() = Nothing

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New(ByVal t As Data.Table, Optional ByVal wb As IWorkbook = Nothing)
            InitializeComponent()
            ' This flag picks the workbook source below and decides whether the chosen attributes
            ' are reordered near the end.
            hasDefinedName = t.DefinedName IsNot Nothing
            table = t
            ' TryCast yields Nothing when the datasource is not an ElementCollection, so elements
            ' may be Nothing.
            elements = TryCast(table.Datasource, ElementCollection)
            ' A table without a defined name needs wb; if wb is Nothing too, reading Styles on the
            ' next line fails.
            _workbook = If(t.DefinedName Is Nothing, wb, t.Worksheet.Workbook)
            _styles = _workbook.Styles
            Try
                listFilters = New SortedBindingList(Of AttributeFilter)(New List(Of AttributeFilter))
                For Each af As Data.AttributeFilter In table.Datasource.AttributeFilters
                    listFilters.Add(DirectCast(af.Clone(), Data.AttributeFilter))
                Next
                ' Attributes are ordered by their display text.
                listAvailableAttributes = New SortedBindingList(Of ObjectAttribute)(table.Datasource.GetAvailableAttributes().OrderBy(Function(oa) oa.ToString()))
                ' Built before the chosen attributes are removed from listAvailableAttributes further down.
                listFilterAttributes = New SortedBindingList(Of ObjectAttribute)(listAvailableAttributes)
                tableColumns = table.Columns.Clone()
                ' Columns without a bound attribute contribute nothing to the chosen list.
                listSortGroupAttributes = New SortedBindingList(Of ObjectAttribute)((From a In tableColumns Where a.BoundAttribute IsNot Nothing Select a.BoundAttribute).ToList())
                ' Grouping by Source and taking the first of each group gives one link entry per
                ' distinct source.
                For Each oa As ObjectAttribute In (From a In listAvailableAttributes Group By a.Source Into Grouped = Group Select Grouped.First())
                    listLinks.Add(New AttributeItem(oa.Source.ToString(), oa.Source, AttributeCategory.Source))
                Next
                ' Counts project information attributes in both the available and the chosen
                ' list. Any match adds a Document source entry.
                Dim nmbrDocAttribsInListWithCats = listAvailableAttributes.Where(Function(oa) oa.Source = AttributeSource.ProjectInfo).Count() + listSortGroupAttributes.Where(Function(oa) oa.Source = AttributeSource.ProjectInfo).Count()
                ' Both lists are counted because bound attributes are not yet removed from the
                ' available list.
                If nmbrDocAttribsInListWithCats > 0 Then
                    listLinks.Insert(0, New AttributeItem(DEFAULT_WORKSHEET_NAME, AttributeSource.Element, AttributeCategory.Document))
                End If

                ' Both inserts go to index 0, so the final order is the unmapped entry, then the
                ' Document entry if present, then one entry per source.
                listLinks.Insert(0, New AttributeItem(UNMAPSTR, AttributeSource.Element, AttributeCategory.All))

                For Each oa In listAvailableAttributes
                    If oa.IsRequired Then
                        ' Required attributes join the chosen list even when no column binds them,
                        ' and the Contains check keeps them from being added twice.
                        If Not listSortGroupAttributes.Contains(oa) Then
                            listSortGroupAttributes.Add(oa)
                        End If
                    End If
                Next

                ' Removing every chosen attribute here keeps the available and chosen lists
                ' disjoint.
                For Each oa As ObjectAttribute In listSortGroupAttributes
                    listAvailableAttributes.Remove(oa)
                Next

                listSortGroupColumns = New SortedBindingList(Of SortGroupColumn)(New List(Of SortGroupColumn))
                For Each sgc As SortGroupColumn In table.SortGroupColumns
                    listSortGroupColumns.Add(DirectCast(sgc.Clone(), SortGroupColumn))
                Next

                If Not hasDefinedName Then
                    ' Sorting uses only the text before the first dot, so "Wall.Height" and
                    ' "Wall.Area" both sort under "Wall". OrderBy is stable, so their earlier
                    ' relative order is kept.
                    listSortGroupAttributes = New SortedBindingList(Of ObjectAttribute)(listSortGroupAttributes.OrderBy(Function(oa) oa.ToString().Split("."c)(0)))
                End If
                Try
                    sortedTableColumns = New SortedBindingList(Of Data.TableColumn)(tableColumns)
                Catch ex As Exception
                    ' If the column list cannot be wrapped, the dialog falls back to an empty
                    ' column list instead of failing.
                    sortedTableColumns = New SortedBindingList(Of Data.TableColumn)(New List(Of Data.TableColumn)())
                End Try

            Catch ex As Exception
                ' A bare Throw rethrows the original exception with its stack trace intact.
                Throw
            End Try
        End Sub

    End Class


End Namespace
