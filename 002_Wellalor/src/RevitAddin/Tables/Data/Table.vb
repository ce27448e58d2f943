' Keeps a block of worksheet rows in step with a Datasource, matching each row to a data object
' through the text in a key column. The constructor builds columns from object attributes.
' RefreshData pushes current object values into rows that have a key. WriteData pulls sheet values
' back into objects inside a single Revit transaction, creating objects for key-less rows where
' allowed. UpdateFormatFromSheet copies the sheet's current formatting into FormatOptions and
' ChartOptions. RefreshData, WriteData and UpdateFormatFromSheet each call SetSplits(True, True)
' before reading the row index fields, and the two data passes bracket their work with the
' workbook's BeginUpdate and EndUpdate.
#Region "Namespaces"
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports System.Linq
Imports Wellalor.RevitAddin.Tables.Data.Loader
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.Spreadsheet.Charts

#End Region

Namespace Wellalor.RevitAddin.Tables.Data
Partial Public Class Table
    Inherits ConnectedObject

#Region "Private Fields"

    ''' <summary>
    ''' Cache for the key column. It is assigned only in GetKeyColumn, and once set it is returned
    ''' without searching Columns again.
    ''' </summary>
    Dim mKeyColumn As TableColumn

#End Region

#Region "Indexes"
    ''' <summary>
    ''' Worksheet row and column positions. RefreshData treats a negative first or last data index
    ''' as no data rows, and UpdateFormatFromSheet treats a negative header or footer index as that
    ''' row being absent.
    ''' </summary>
    Private mHeaderRowIndex, mFooterRowIndex, mDataFirstRowIndex, mDataLastRowIndex, _
                    mLeftColumnIndex, mRightColumnIndex, mTopRowIndex, mBottomRowIndex As Int32
    ''' <summary>
    ''' Worksheet rows used by sort/group data, headers and footers. WriteData never creates objects
    ''' from these rows, and UpdateFormatFromSheet reads each row type's format from the first entry
    ''' only.
    ''' </summary>
    Private mSortGroupDataRowIndex,
            mSortGroupHeaderRowIndex,
            mSortGroupFooterRowIndex As List(Of Int32)
#End Region

#Region "Private Fields"

    ''' <summary>
    ''' Can hold several areas. UpdateFormatFromSheet reads grand-total formatting from the area
    ''' with the highest top row index.
    ''' </summary>
    Dim mGrandTotalRange As DevExpress.Spreadsheet.Range
    Private mAllowAdd As Boolean

    Private mAllowEdit As Boolean

    Private mAllowChangeColumns As Boolean

    Private mAllowRemove As Boolean

    Private mCaption As String

    Private mDatasource As Datasource

    Private mColumns As TableColumnCollection

    Private mSortGroupColumns As List(Of SortGroupColumn)

    Private mIsItemized As Boolean

    Private mGrandTotalTitle As String

    Private mShowGrandTotal As Boolean

    Private mShowGrandTotalCount As Boolean

    Private mShowGrandTotalTitle As Boolean

    Private mFormatOptions As TableFormatOptions

    Private mChartOptions As TableChartOptions

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' WriteData creates objects from key-less rows only when this and Datasource.AllowNew are both
    ''' True.
    ''' </summary>
    Public Property AllowAdd As Boolean
        Get
            Return mAllowAdd
        End Get
        Set(value As Boolean)
            mAllowAdd = value
        End Set
    End Property

    ''' <summary>
    ''' Gates the update branch of WriteData, which only applies to rows whose key cell is not
    ''' empty.
    ''' </summary>
    Public Property AllowEdit As Boolean
        Get
            Return mAllowEdit
        End Get
        Set(value As Boolean)
            mAllowEdit = value
        End Set
    End Property

    Public Property AllowChangeColumns As Boolean
        Get
            Return mAllowChangeColumns
        End Get
        Set(value As Boolean)
            mAllowChangeColumns = value
        End Set
    End Property

    Public Property AllowRemove As Boolean
        Get
            Return mAllowRemove
        End Get
        Set(value As Boolean)
            mAllowRemove = value
        End Set
    End Property

    Public Property Caption As String
        Get
            Return mCaption
        End Get
        Set(value As String)
            mCaption = value
        End Set
    End Property

    Public Property Datasource As Datasource
        Get
            Return mDatasource
        End Get
        Set(value As Datasource)
            mDatasource = value
        End Set
    End Property

    Public Property Columns As TableColumnCollection
        Get
            Return mColumns
        End Get
        Set(value As TableColumnCollection)
            mColumns = value
        End Set
    End Property

    Public Property SortGroupColumns As List(Of SortGroupColumn)
        Get
            Return mSortGroupColumns
        End Get
        Set(value As List(Of SortGroupColumn))
            mSortGroupColumns = value
        End Set
    End Property

    ''' <summary>
    ''' When False, WriteData never adds objects, even for key-less rows with AllowAdd set.
    ''' </summary>
    Public Property IsItemized As Boolean
        Get
            Return mIsItemized
        End Get
        Set(value As Boolean)
            mIsItemized = value
        End Set
    End Property

    Public Property GrandTotalTitle As String
        Get
            Return mGrandTotalTitle
        End Get
        Set(value As String)
            mGrandTotalTitle = value
        End Set
    End Property

    ''' <summary>
    ''' When True, WriteData treats the row just before the table end as the grand total and does
    ''' not create an object from it.
    ''' </summary>
    Public Property ShowGrandTotal As Boolean
        Get
            Return mShowGrandTotal
        End Get
        Set(value As Boolean)
            mShowGrandTotal = value
        End Set
    End Property

    Public Property ShowGrandTotalCount As Boolean
        Get
            Return mShowGrandTotalCount
        End Get
        Set(value As Boolean)
            mShowGrandTotalCount = value
        End Set
    End Property

    Public Property ShowGrandTotalTitle As Boolean
        Get
            Return mShowGrandTotalTitle
        End Get
        Set(value As Boolean)
            mShowGrandTotalTitle = value
        End Set
    End Property

    Public Property FormatOptions As TableFormatOptions
        Get
            Return mFormatOptions
        End Get
        Set(value As TableFormatOptions)
            mFormatOptions = value
        End Set
    End Property

    Public Property ChartOptions As TableChartOptions
        Get
            Return mChartOptions
        End Get
        Set(value As TableChartOptions)
            mChartOptions = value
        End Set
    End Property

#End Region

#Region "Indexes Properties"

    Public ReadOnly Property HeaderRowIndex As Int32
        Get
            Return mHeaderRowIndex
        End Get
    End Property

    Public ReadOnly Property FooterRowIndex As Int32
        Get
            Return mFooterRowIndex
        End Get
    End Property

    Public ReadOnly Property DataFirstRowIndex As Int32
        Get
            Return mDataFirstRowIndex
        End Get
    End Property

    Public ReadOnly Property DataLastRowIndex As Int32
        Get
            Return mDataLastRowIndex
        End Get
    End Property

    Public ReadOnly Property LeftColumnIndex As Int32
        Get
            Return mLeftColumnIndex
        End Get
    End Property

    Public ReadOnly Property RightColumnIndex As Int32
        Get
            Return mRightColumnIndex
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Fails fast when no source is given. Attributes are de-duplicated by reference (Is), so a
    ''' repeated attribute instance yields only one column. AddTableColumns runs only when
    ''' removeKeyColumn is False.
    ''' </summary>
    Friend Sub New(attributes As List(Of ObjectAttribute), source As Datasource, Optional removeKeyColumn As Boolean = False)
        Me.New()
        If source Is Nothing Then
            Throw New InvalidArgumentException(Resources.E_DatasourceRequired)
        End If

        Me.Datasource = source
        If Not String.IsNullOrEmpty(source.Name) Then
            Caption = source.Name
        End If

        If attributes IsNot Nothing Then
            For Each attribute As ObjectAttribute In attributes
                If Not Columns.Exists(Function(c) c.BoundAttribute Is attribute) Then
                    Columns.Add(New TableColumn(attribute, False), True)
                End If
            Next
        End If

        If Not removeKeyColumn Then
            AddTableColumns()
        End If
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' to remove all the invisible columns and gaps between them
    ''' </summary>
    Public Sub Cleanup()
        ' A column survives only if it is visible and its defined name validates against the
        ' workbook. All other columns are dropped from Columns.
        Dim wb As IWorkbook = Worksheet.Workbook
        Dim keepcolumns = New List(Of TableColumn)
        For Each column As TableColumn In Me.Columns
            If Not column.Visible Then
                Continue For
            End If
            If Not column.ValidateDefinedName(wb) Then
                Continue For
            End If
            keepcolumns.Add(column)
        Next
        ' Removal happens after the loop because removing from Columns while enumerating it would
        ' invalidate the For Each.
        Me.Columns.RemoveAll(Function(c) Not keepcolumns.Contains(c))
    End Sub

    ''' <summary>
    ''' updates with the latest attribute values
    ''' </summary>
    ''' <param name="onlyvisible">is True, refresh only visible rows else all rows.</param>
    Public Overrides Sub RefreshData(onlyvisible As Boolean, Optional updaterows As IList(Of Int32) = Nothing, _
            Optional updatecolumns As IList(Of Int32) = Nothing)
        ' EndUpdate sits in Finally, so it runs even on the early Return paths below.
        Worksheet.Workbook.BeginUpdate()
        Dim column_visibilities As New Dictionary(Of Int32, Boolean)
        ' Lets Finally call RestoreSplits only when SetSplits actually completed.
        Dim splitsSet As Boolean = False
        Try
            SetSplits(True, True)
            splitsSet = True
            Dim keycolumn As TableColumn = GetKeyColumn()
            ' With no key attribute or no matching column, rows cannot be matched to objects, so
            ' the refresh does nothing.
            If keycolumn Is Nothing Then
                Return
            End If

            If mDataFirstRowIndex < 0 Or mDataLastRowIndex < 0 Then
                Return
            End If

            ' Refreshing only some columns works by temporarily hiding every other visible column.
            ' Original visibilities are stored by column ID and restored in Finally, so a
            ' duplicate ID is rejected before it could overwrite a saved value.
            If updatecolumns IsNot Nothing Then
                For Each column As TableColumn In Columns
                    If column_visibilities.ContainsKey(column.ID) Then
                        Throw New InvalidDataException( _
                            String.Format(Resources.M_ColumnExists, column.HeaderText))
                    End If

                    column_visibilities.Add(column.ID, column.Visible)

                    ' updatecolumns holds worksheet column indexes, compared against each column's
                    ' GetColumnIndex.
                    If column.Visible AndAlso Not updatecolumns.Contains(column.GetColumnIndex) Then
                        column.Visible = False
                    End If
                Next
            End If

            ' Progress total is the data row count. For example, rows 5 to 14 give 14 - 5 + 1 =
            ' 10, and each loop pass below reports one step on every path.
            ProgressMonitor.Instance().StartWork( _
                String.Format(Resources.M_RefreshTableProgressMsg, Caption), _
                mDataLastRowIndex - mDataFirstRowIndex + 1)

            For rowIndex As Int32 = mDataFirstRowIndex To mDataLastRowIndex
                ' Hidden rows, such as filtered-out ones, are skipped when onlyvisible is True.
                If onlyvisible AndAlso Not Worksheet.Rows(rowIndex).Visible Then
                    ProgressMonitor.Instance().UpdateWorkProgress(Nothing)
                    Continue For
                End If

                ' updaterows holds worksheet row indexes, not positions within the data block.
                If updaterows IsNot Nothing AndAlso Not updaterows.Contains(rowIndex) Then
                    ProgressMonitor.Instance().UpdateWorkProgress(Nothing)
                    Continue For
                End If

                ' Rows with an empty key, or a key the datasource does not find, are left
                ' unchanged.
                Dim key As String = Worksheet(rowIndex, keycolumn.GetColumnIndex).Value.ToString
                If Not String.IsNullOrEmpty(key) Then
                    Dim data As Object = Me.Datasource.GetObjectByKey(key)
                    Dim cp As ObjectAttribute = Me.GetKeyColumn.BoundAttribute
                    If data IsNot Nothing Then
                        DisplayObjectAttributeData(Worksheet, rowIndex, data, False, True)
                    End If
                End If

                ProgressMonitor.Instance().UpdateWorkProgress(Nothing)
            Next

        Catch ex As OperationCanceledException
            ' Cancellation is rethrown unchanged so callers can tell it apart. Every other failure
            ' is wrapped in ApplicationException with the original as its inner exception.
            Throw ex
        Catch ex As Exception
            Throw New ApplicationException(Resources.E_RefreshTableFailed, ex)
        Finally
            ' Only columns of an updatecolumns refresh are in the dictionary, as far as it got.
            For Each col As TableColumn In Columns
                If column_visibilities.ContainsKey(col.ID) Then
                    col.Visible = column_visibilities(col.ID)
                End If
            Next

            If splitsSet Then
                RestoreSplits()
            End If

            Worksheet.Workbook.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to the overload, passing True.
    ''' </summary>
    Public Overrides Function LoadData() As Integer
        Return LoadData(True)
    End Function

    ''' <summary>
    ''' Writes to memory bound object property values.
    ''' </summary>
    ''' <returns>Count of written rows.</returns>
    Public Overrides Function WriteData() As Integer
        ' Writes visible rows only, with no row or column restriction.
        Return WriteData(True, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Writes to memory bound object property values.
    ''' </summary>
    ''' <returns>Count of written rows.</returns>
    Public Overrides Function WriteData(onlyVisible As Boolean, Optional writerows As IList(Of Int32) = Nothing,
                                        Optional writecolumns As IList(Of Int32) = Nothing) As Integer

        Worksheet.Workbook.BeginUpdate()
        ' Rows whose key cell received the key of a newly added object. If the transaction never
        ' commits, Finally empties these cells again so the sheet does not keep keys for objects
        ' that were not saved.
        Dim addedKeyRows As New List(Of Int32)
        Dim committed As Boolean = False

        Try
            Dim wb = Worksheet.Workbook
            Dim doc = MyRegistry.ActiveUIDocument.Document

            ' remove all the invisible columns and gaps between them
            Cleanup()

            ' Unlike RefreshData, a missing key column is an error here, because writes cannot
            ' match rows to objects without it.
            If GetKeyColumn() Is Nothing Then
                Throw New InvalidOperationException(Resources.E_KeyColumnNotFound)
            End If

            SetSplits(True, True)

            ' Scanning starts just below the header and stops where IsTableEnd says, not at
            ' mDataLastRowIndex, which only sizes the progress bar.
            Dim rowIndex As Int32 = mHeaderRowIndex + 1
            Dim count As Int32 = 0

            ProgressMonitor.Instance().StartWork( _
                String.Format(Resources.M_WriteTableProgressMsg, Caption), _
                mDataLastRowIndex - mDataFirstRowIndex + 1)

            ' All adds and updates share one Revit transaction. It is committed only after the
            ' loop finishes, so an exception in any row leaves it uncommitted and disposed by
            ' Using.
            Using tran As New Transaction(doc, String.Format(Resources.M_UpdateDatabaseCommitMsg, My.Application.Info.ProductName))
                tran.Start()

                ' Every path through the loop body advances rowIndex and reports one progress
                ' step.
                Do Until IsTableEnd(rowIndex)
                    If (onlyVisible AndAlso Not Worksheet.Rows(rowIndex).Visible) OrElse
                            (writerows IsNot Nothing AndAlso Not writerows.Contains(rowIndex)) Then
                        rowIndex += 1
                        ProgressMonitor.Instance().UpdateWorkProgress(Nothing)
                        Continue Do
                    End If

                    Dim key As String = Worksheet(rowIndex, Me.GetKeyColumn.GetColumnIndex).Value.ToString
                    ' The non-short-circuit And evaluates every operand. Datasource is known to be
                    ' non-null here because GetKeyColumn would have thrown otherwise.
                    If String.IsNullOrEmpty(key) And Me.AllowAdd And Me.Datasource.AllowNew Then
                        ' Treat as new entry
                        If Me.IsItemized AndAlso Not (mSortGroupDataRowIndex.Contains(rowIndex) Or
                          mSortGroupFooterRowIndex.Contains(rowIndex) Or mSortGroupHeaderRowIndex.Contains(rowIndex)) Then

                            ' In Sort/Group + items layout grand total and itemized rows contain no attribute data
                            ' call Datasource.AddNew only for itemized data
                            If Not IsTableEnd(rowIndex + 1) OrElse
                                Not Me.ShowGrandTotal Then

                                ' An attribute error is marked on its cell and the loop moves on,
                                ' so one bad row neither aborts the write nor counts toward the
                                ' result.
                                Try
                                    Dim data As List(Of ObjectAttributeData) = GetObjectAttributes(Worksheet, rowIndex)
                                    Dim obj As Object = Me.Datasource.AddNew(data)

                                    If obj IsNot Nothing Then
                                        ' The new object's key is written back into the sheet so
                                        ' later refreshes and writes find this row through
                                        ' GetObjectByKey.
                                        Dim value = Me.GetKeyColumn.BoundAttribute.GetValue(obj)
                                        Worksheet(rowIndex, Me.GetKeyColumn.GetColumnIndex).SetValue(value)
                                        addedKeyRows.Add(rowIndex)

                                        SetObjectAttributes(obj, data, True)
                                        count += 1
                                    End If
                                Catch ae As AttributeException
                                    MarkError(ae.Attribute.Cell, ae)
                                End Try
                            End If

                        End If


                    ElseIf Not String.IsNullOrEmpty(key) And Me.AllowEdit Then
                        ' Update the entry
                        Dim data As Object = Me.Datasource.GetObjectByKey(key)

                        ' A key the datasource does not resolve is skipped without error and not
                        ' counted.
                        If data IsNot Nothing Then
                            Dim attribuatedata As List(Of ObjectAttributeData) = GetObjectAttributes(Worksheet, rowIndex)
                            ' writecolumns restricts the update to attribute data whose Column
                            ' value is in the list. New objects always receive every column's
                            ' data.
                            If writecolumns IsNot Nothing Then
                                attribuatedata = attribuatedata.Where(Function(d) writecolumns.Contains(d.Column)).ToList
                            End If

                            SetObjectAttributes(data, attribuatedata, False)

                            count += 1
                        End If

                    End If

                    rowIndex += 1
                    ProgressMonitor.Instance().UpdateWorkProgress(Nothing)
                Loop

                ' committed is set immediately after Commit. If SetSplits or ApplyFormat then
                ' throws, the added keys are kept because the objects were already saved.
                tran.Commit()
                committed = True

                SetSplits(False, True)
                ApplyFormat(True)
            End Using

            ' Number of rows added or updated, excluding skipped rows and rows whose add failed.
            Return count

        Catch ex As OperationCanceledException
            Throw ex
        Catch ex As Exception
            Throw New ApplicationException(Resources.E_WriteTableFailed, ex)
        Finally
            ' Clears the key cells written for new rows whenever the commit was not reached.
            If Not committed Then
                For Each addedRow As Int32 In addedKeyRows
                    Worksheet(addedRow, Me.GetKeyColumn.GetColumnIndex).Value = CellValue.Empty
                Next
            End If
            Worksheet.Workbook.EndUpdate()
        End Try
    End Function

    ''' <summary>
    ''' Throws when no datasource is bound. The key attribute is checked before the cache, so a
    ''' datasource without a key attribute yields Nothing even if a column was cached earlier.
    ''' </summary>
    Public Function GetKeyColumn() As TableColumn
        If Datasource Is Nothing Then
            Throw New InvalidOperationException(Resources.E_DatasourceNotBound)
        End If

        Dim keyatrr As ObjectAttribute = Datasource.GetKeyAttribute
        If keyatrr Is Nothing Then
            Return Nothing
        End If

        If mKeyColumn IsNot Nothing Then
            Return mKeyColumn
        End If

        ' Matches the first column whose bound attribute equals the key attribute. If none
        ' matches, the cache stays Nothing and the next call searches again.
        mKeyColumn = Columns.FirstOrDefault(Function(c) keyatrr.Equals(c.BoundAttribute))

        Return mKeyColumn
    End Function

    ''' <summary>
    ''' Reads formatting back from the worksheet into FormatOptions and ChartOptions, so edits made
    ''' directly in the sheet are kept in the table's settings.
    ''' </summary>
    Public Sub UpdateFormatFromSheet()
        Dim chart As Chart

        SetSplits(True, True)

        If mHeaderRowIndex >= 0 Then
            ReadRowFormat(RowType.Header, mHeaderRowIndex)
        End If

        If mFooterRowIndex >= 0 Then
            ReadRowFormat(RowType.Footer, mFooterRowIndex)
        End If

        ' All rows of one sort/group type are assumed to share the format of the first such row.
        If mSortGroupDataRowIndex.Count > 0 Then
            ReadRowFormat(RowType.SortGroupData, mSortGroupDataRowIndex(0))
        End If

        If mSortGroupFooterRowIndex.Count > 0 Then
            ReadRowFormat(RowType.SortGroupFooter, mSortGroupFooterRowIndex(0))
        End If

        If mSortGroupHeaderRowIndex.Count > 0 Then
            ReadRowFormat(RowType.SortGroupHeader, mSortGroupHeaderRowIndex(0))
        End If

        If mGrandTotalRange IsNot Nothing Then
            ' The lowest area is used as the grand total's template.
            Dim lastarea As DevExpress.Spreadsheet.Range = mGrandTotalRange.Areas.OrderByDescending(Function(r) r.TopRowIndex).First
            ReadRowFormat(RowType.GrandTotalHeader, lastarea.TopRowIndex)
            ' Example: for an area covering rows 40 to 41, the header format comes from row 40 and
            ' the total format from row 41. For a single-row area covering 40 to 40, both are read
            ' from row 40.
            ReadRowFormat(RowType.GrandTotal, If(lastarea.BottomRowIndex > lastarea.TopRowIndex, lastarea.TopRowIndex + 1, lastarea.TopRowIndex))
            FormatOptions.DataInsideBorder = BordersFormat.ReadFrom(lastarea.Borders, False, True)
        End If

        ' The outer border is read from the full table range rather than from any single row.
        FormatOptions.OuterBorder = BordersFormat.ReadFromOuterBorder(GetTableRange())

        Columns.ForEach(AddressOf ReadColumnFormat)
        FormatOptions.ShowGridlines = Worksheet.ActiveView.ShowGridlines
        FormatOptions.ShowSheetHeadings = Worksheet.ActiveView.ShowHeadings
        FormatOptions.SplitTopPosition = GetSplitTopPosition(Worksheet)
        FormatOptions.SplitLeftPosition = GetSplitLeftPosition(Worksheet)

        ' The chart type is taken from the first series only. A missing chart, or one with no
        ' series, leaves ChartType as it was.
        chart = Worksheet.Charts.GetChartById(ChartOptions.ChartId)
        If chart IsNot Nothing AndAlso chart.Series.Count > 0 Then
            ChartOptions.ChartType = chart.Series(0).ChartType
        End If
    End Sub

#End Region

End Class
End Namespace
