' Shows a modal dialog that lists Revit categories in a DevExpress grid and lets the user pick
' one, or several via check boxes in multi-select mode. The constructors wrap each category in a
' CategoryItem and, in multi-select mode, pre-check the used categories. Load then shapes the grid
' for the mode and binds the BindingList, whose ListChanged events keep the count label current.
' When the dialog closes with OK, FormClosing fills SelectedCategories and SelectedBICs, or
' cancels the close if nothing was chosen. Callers read the Selected properties only after an OK
' result.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq

Imports System.Windows.Interop
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports DevExpress.XtraEditors
#End Region ' Namespaces

Namespace Wellalor.RevitAddin.Tables.Dialogs
Public NotInheritable Class CategoriesDialog

#Region "Class Members"

    ''' <summary>
    ''' One grid row per category. Because it raises PropertyChanged for Selected, the BindingList
    ''' holding it raises ListChanged when a check box changes, which drives the count label.
    ''' </summary>
    Private Class CategoryItem
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Private Sub NotifyPropertyChanged(ByVal prop As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
        End Sub
        Private _isSelected As Boolean
        Public Property Selected() As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal value As Boolean)
                _isSelected = value
                NotifyPropertyChanged("Selected")
            End Set
        End Property

        ''' <summary>
        ''' Casts the category's element id integer to BuiltInCategory. If that throws, for example
        ''' when Category is Nothing, it yields the enum value -1 instead.
        ''' </summary>
        Public ReadOnly Property BIC() As BuiltInCategory
            Get
                Try
                    Return CType(Category.Id.IntegerValue, BuiltInCategory)
                Catch ex As Exception
                    Return CType(-1, BuiltInCategory)
                End Try
            End Get
        End Property

        Private ReadOnly _category As Category
        Public ReadOnly Property Category() As Category
            Get
                Return _category
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _category.Name
            End Get
        End Property
        ''' <summary>
        ''' Returns the item itself, so a binding can reach the whole object rather than one
        ''' property.
        ''' </summary>
        Public ReadOnly Property Self() As CategoryItem
            Get
                Return Me
            End Get
        End Property

        Public Sub New(ByVal category As Category)
            _category = category
        End Sub
    End Class

    ''' <summary>
    ''' The count format receives two arguments, the checked count and the total count, for example
    ''' 3 and 120.
    ''' </summary>
    Private _selectedCountFormat As String = My.Resources.CategoriesDialog_SelectedCount
    Private _nothingSelectedMessage As String = My.Resources.CategoriesDialog_NothingSelected
    Private _singleSelectTitle As String = My.Resources.CategoriesDialog_SelectCategory
    Private _multiSelectTitle As String = My.Resources.CategoriesDialog_SelectCategories
    Private _chooseCategoriesCaption As String = My.Resources.CategoriesDialog_ChooseCategories
    ''' <summary>
    ''' Binding source for the grid, in constructor order. The Selected flag on each item is the
    ''' only record of multi-select choices until the dialog closes.
    ''' </summary>
    Private _items As BindingList(Of CategoryItem) = New BindingList(Of CategoryItem)()
    Private _selectedCategories As List(Of Category) = New List(Of Category)()
    Private _selectedBICs As List(Of BuiltInCategory) = New List(Of BuiltInCategory)()
    Private _isMultiSelect As Boolean = False
    ''' <summary>
    ''' When true, the next KeyPress on the grid is marked handled and the flag resets, so it
    ''' swallows exactly one key press.
    ''' </summary>
    Private _suppressKeyPress As Boolean

#End Region  ' Class Members

#Region "Class Properties"

    Public ReadOnly Property SelectedCategories() As List(Of Category)
        Get
            Return _selectedCategories
        End Get
    End Property

    ''' <summary>
    ''' Reads the first entry, so it is only valid after an OK close, which guarantees at least one
    ''' category. Before that the list is empty and the index throws.
    ''' </summary>
    Public ReadOnly Property SelectedCategory() As Category
        Get
            Return _selectedCategories(0)
        End Get
    End Property

    Public ReadOnly Property SelectedBICs() As List(Of BuiltInCategory)
        Get
            Return _selectedBICs
        End Get
    End Property

    Public ReadOnly Property SelectedBIC() As BuiltInCategory
        Get
            Return _selectedBICs(0)
        End Get
    End Property

#End Region  'Class Properties

#Region "Class Constructors"

    ''' <summary>
    ''' Pre-checks used categories by comparing integer ids, so a different Category instance for
    ''' the same category still matches. usedCategories is ignored unless multi-select is on.
    ''' </summary>
    Public Sub New(ByVal allCategories As Categories, Optional ByVal IsMultSelect As Boolean = False, Optional ByVal usedCategories As List(Of Category) = Nothing)
        InitializeComponent()
        _isMultiSelect = IsMultSelect
        Dim category As Category
        For Each category In allCategories
            _items.Add(New CategoryItem(category))
        Next category

        If _isMultiSelect AndAlso (usedCategories IsNot Nothing) Then
            Dim usedIds = New List(Of Integer)()
            Dim usedCategory As Category
            For Each usedCategory In usedCategories
                usedIds.Add(usedCategory.Id.IntegerValue)
            Next usedCategory

            Dim item As CategoryItem
            For Each item In _items
                If usedIds.Contains(item.Category.Id.IntegerValue) Then
                    item.Selected = True
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Pre-checks with List.Contains, so matching relies on Category equality rather than on the id
    ''' comparison the other constructor uses.
    ''' </summary>
    Public Sub New(ByVal allCategories As List(Of Category), Optional ByVal IsMultSelect As Boolean = False, Optional ByVal usedCategories As List(Of Category) = Nothing)
        InitializeComponent()
        _isMultiSelect = IsMultSelect
        Dim category As Category
        For Each category In allCategories
            _items.Add(New CategoryItem(category))
        Next category

        If _isMultiSelect AndAlso (usedCategories IsNot Nothing) Then
            Dim item As CategoryItem
            For Each item In _items
                If usedCategories.Contains(item.Category) Then
                    item.Selected = True
                End If
            Next item
        End If
    End Sub

#End Region  ' Class Constructors

#Region "ControlHandlers"

    ''' <summary>
    ''' Column 0 is the check column. It is narrowed in multi-select mode and removed in
    ''' single-select mode, so the name column's index shifts from 1 to 0.
    ''' </summary>
    Private Sub CategoriesDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            bbiInvertSelection.Enabled = _isMultiSelect
            bbiSelectAll.Enabled = _isMultiSelect
            bbiSelectNone.Enabled = _isMultiSelect
            GridView1.OptionsSelection.MultiSelect = _isMultiSelect

            Me.Text = If(_isMultiSelect, _multiSelectTitle, _singleSelectTitle)

            If (_isMultiSelect) Then
                GridView1.Columns(0).Width = 25
            Else
                GridView1.Columns.RemoveAt(0)
                LabelControlSelected.Visible = False
            End If

            GridControl1.DataSource = _items
            ' The index must follow the removal above. Using 1 in single-select mode would address
            ' a column that no longer exists.
            GridView1.Columns(If(_isMultiSelect, 1, 0)).BestFit()
            GridView1.Columns(If(_isMultiSelect, 1, 0)).SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            ' The handler is attached only after binding, so the checks set in the constructor do
            ' not fire it. The next line computes the initial count explicitly for that reason.
            AddHandler _items.ListChanged, New ListChangedEventHandler(AddressOf Me.Items_ListChanged)
            LabelControlSelected.Text = String.Format(_selectedCountFormat, _items.Where(Function(c) c.Selected).Count(), _items.Count)

            ' Gives single-select mode a focused row, so OK without a click still returns the
            ' first row.
            GridView1.FocusedRowHandle = 0
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    Private Sub CategoriesDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Puts the name column into edit mode for typing. The inner check falls back to column 0
        ' when the grid has a single column.
        GridTools.GridKeySearch.FocusCellForEdit(GridView1, If(_isMultiSelect, If(GridView1.Columns.Count > 1, 1, 0), 0))
    End Sub

    ''' <summary>
    ''' Runs only for an OK result; any other close leaves both result lists untouched.
    ''' </summary>
    Private Sub CategoriesDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If _isMultiSelect Then
                _selectedCategories = GetCategories(True)
            Else
                Dim item As CategoryItem = Nothing
                _selectedCategories.Clear()

                Try
                    ' If no row is focused or the row is not a CategoryItem, item stays Nothing
                    ' and the close is cancelled below.
                    item = TryCast(GridView1.GetRow(GridView1.FocusedRowHandle), CategoryItem)
                Catch ex As Exception
                End Try

                If item IsNot Nothing Then
                    _selectedCategories.Add(item.Category)
                End If
            End If

            ' Setting Cancel keeps the dialog open so the user can choose after seeing the
            ' message.
            e.Cancel = (_selectedCategories.Count = 0)
            If Not e.Cancel Then
                For Each category As Category In _selectedCategories
                    Try
                        ' Appends in the same order as _selectedCategories, so SelectedBIC
                        ' corresponds to SelectedCategory.
                        _selectedBICs.Add(CType(category.Id.IntegerValue, BuiltInCategory))
                    Catch ex As Exception
                    End Try
                Next category
            Else
                XtraMessageBox.Show(Me, _nothingSelectedMessage, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Row handles 0 to DataRowCount-1 are the data rows that pass the current filter, so
    ''' filtered-out rows keep their state. Each change raises ListChanged and updates the label.
    ''' </summary>
    Private Sub bbiSelectAll_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSelectAll.ItemClick
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If (item IsNot Nothing) Then
                item.Selected = True
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Clears the check on every row the view currently shows, as Select All does.
    ''' </summary>
    Private Sub bbiSelectNone_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSelectNone.ItemClick
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If item IsNot Nothing Then
                item.Selected = False
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Flips each shown row's check, for example 3 of 10 checked becomes 7 of 10.
    ''' </summary>
    Private Sub bbiInvertSelection_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiInvertSelection.ItemClick
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If item IsNot Nothing Then
                item.Selected = Not item.Selected
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The context menu never opens in single-select mode, matching the toolbar buttons that Load
    ''' disables there.
    ''' </summary>
    Private Sub ContextMenuStripGridSelection_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripGridSelection.Opening
        e.Cancel = Not _isMultiSelect
    End Sub

    ''' <summary>
    ''' Same row walk as the toolbar Select All. Rows that are not CategoryItem are skipped.
    ''' </summary>
    Private Sub TSMI_GRID_SelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_SelectAll.Click
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If item Is Nothing Then
                Continue For
            Else
                item.Selected = True
            End If
        Next i
    End Sub

    Private Sub TSMI_GRID_SelectNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_SelectNone.Click
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If item Is Nothing Then
                Continue For
            Else
                item.Selected = False
            End If
        Next i
    End Sub

    Private Sub TSMI_GRID_InvertSelection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_InvertSelection.Click
        Dim item As CategoryItem

        For i As Integer = 0 To GridView1.DataRowCount - 1
            item = TryCast(GridView1.GetRow(i), CategoryItem)

            If item Is Nothing Then
                Continue For
            Else
                item.Selected = Not item.Selected
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Has an EventHandler signature so it can be attached to any event, and it re-reads the bound
    ''' items into the view.
    ''' </summary>
    Private Sub RefreshGridData(ByVal sender As Object, ByVal e As EventArgs)
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Recounts the whole list on every change, so Select All over n rows performs n recounts.
    ''' </summary>
    Private Sub Items_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        LabelControlSelected.Text = String.Format(_selectedCountFormat, _items.Where(Function(c) c.Selected).Count(), _items.Count)
    End Sub

    ''' <summary>
    ''' Closes the active cell editor and posts its value to the bound item.
    ''' </summary>
    Private Sub PostGridEditor(ByVal sender As Object, ByVal e As EventArgs)
        GridView1.CloseEditor()
        GridView1.PostEditor()
    End Sub

    ''' <summary>
    ''' Only column header menus are altered. The two items whose Tag matches GridStringId 37 or 76
    ''' are hidden, and all other popups pass through unchanged.
    ''' </summary>
    Private Sub GridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        Try
            Dim menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu = TryCast(e.Menu, DevExpress.XtraGrid.Menu.GridViewColumnMenu)
            If menu Is Nothing Then
                Return
            End If

            For Each item As DevExpress.Utils.Menu.DXMenuItem In menu.Items
                If Object.Equals(item.Tag, CType(37, DevExpress.XtraGrid.Localization.GridStringId)) Then
                    item.Visible = False
                ElseIf Object.Equals(item.Tag, CType(76, DevExpress.XtraGrid.Localization.GridStringId)) Then
                    item.Visible = False
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In single-select mode, a double-click on a data cell accepts the dialog. Setting OK before
    ''' Close lets FormClosing read the focused row.
    ''' </summary>
    Private Sub GridView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.DoubleClick
        If _isMultiSelect Then
            Return
        End If

        Dim gridView As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim point As System.Drawing.Point = gridView.GridControl.PointToClient(System.Windows.Forms.Control.MousePosition)
        Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = gridView.CalcHitInfo(point)

        ' Negative handles, or no column, mean the click hit a header, indicator or empty area,
        ' which is ignored.
        If (info.Column Is Nothing) Then
            Return
        ElseIf (info.Column.ColumnHandle >= 0) AndAlso (info.RowHandle >= 0) Then
            Dim item As CategoryItem = TryCast(gridView.GetRow(info.RowHandle), CategoryItem)

            If (item IsNot Nothing) Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub GridControl1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GridControl1.KeyPress
        If (_suppressKeyPress) Then
            _suppressKeyPress = False
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+F moves editing focus to column 0, which is the check column in multi-select mode and
    ''' the name column otherwise.
    ''' </summary>
    Private Sub GridControl1_ProcessGridKey(ByVal sender As Object, ByVal e As KeyEventArgs) Handles GridControl1.ProcessGridKey
        If (Not e.Control) Then
            Return
        End If

        Dim focusedView As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(GridControl1.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)
        If focusedView IsNot Nothing Then
            If (e.KeyCode = Keys.F) Then
                GridTools.GridKeySearch.FocusCellForEdit(focusedView, 0)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates incremental search to the name column, whose index depends on the mode. The last
    ''' argument is true only in single-select mode.
    ''' </summary>
    Private Sub GridView1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles GridView1.KeyUp
        GridTools.GridKeySearch.SearchRowOnKeyPress(GridView1, If(_isMultiSelect, 1, 0), e, Not _isMultiSelect)
    End Sub

#End Region  ' Control handlers

#Region "Misc. Methods"

    ''' <summary>
    ''' Returns checked or unchecked categories in _items order, which is constructor order and not
    ''' the grid's sorted display order.
    ''' </summary>
    Private Function GetCategories(ByVal selected As Boolean) As List(Of Category)
        Dim result As List(Of Category) = New List(Of Category)()
        Dim index As Integer

        If selected Then
            For index = 0 To _items.Count - 1
                If _items(index).Selected Then result.Add(_items(index).Category)
            Next
            Return result
        End If

        For index = 0 To _items.Count - 1
            If Not _items(index).Selected Then result.Add(_items(index).Category)
        Next
        Return result
    End Function

#End Region

End Class
End Namespace
