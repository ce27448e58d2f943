' A picker dialog lists Revit elements in a DevExpress grid, one row per element and one read-only
' column per ObjectAttribute, and hands back the user's choice when it closes with OK. The
' constructor wraps each element in an ElementRow and, in multi-select mode, pre-ticks rows whose
' ids match the used elements. The Load handler then builds the columns and binds the list. In
' multi-select mode the rows' Selected flags are the selection, and a label recounts them on every
' ListChanged; in single mode the grid's selected row is the choice, and a double-click confirms
' it. FormClosing copies the result into SelectedElement and SelectedElements, and it can refuse
' to close when nothing is chosen.
Imports System.ComponentModel

Imports Autodesk.Revit.DB
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class SimpleElementDialog
    ''' <summary>
    ''' Localized texts for the title, the closing prompt, the selected-count label and the Yes/No
    ''' cell text, read when the form loads or closes.
    ''' </summary>
    Private m_sSingleSelectTitle As String = Localizer.ElementSelectTitle
    Private m_sMultipleSelectTitle As String = Localizer.ElementMultSelectTitle
    Private m_sInstructions As String = Localizer.ElementSelectionInstructions
    Private m_RowsSelectedMsgFormat As String = Localizer.ElementDialogSelected
    Private m_sTooltipText As String = Localizer.TableTooltipText
    Private m_sDefaultTableTooltip As String = Localizer.TableDefaultTooltip
    Private m_sDefaultParameterTooltip As String = Localizer.HamatPlaceHolderTooltip

    ''' <summary>
    ''' Bound as the grid's DataSource. Its ListChanged event drives the count label, and
    ''' GetElements reads Selected from it in its own order, not the grid's sorted order.
    ''' </summary>
    Private m_oElementBList As BindingList(Of ElementRow) = New BindingList(Of ElementRow)
    Private m_oSelectedElement As Element
    ''' <summary>
    ''' Starts empty; at an OK close, single mode appends the chosen element to it and multi mode
    ''' replaces it with the ticked elements.
    ''' </summary>
    Private m_oSelectedElements As List(Of Element) = New List(Of Element)
    Private m_bIsMultSelect As Boolean = False : Private m_bAllowNullSelection As Boolean = False
    ''' <summary>
    ''' One grid column is built per entry, in list order, and the first entry gets the initial
    ''' ascending sort.
    ''' </summary>
    Private m_AttributeHeaders As List(Of ObjectAttribute)
    Private m_bSuppressKeyPress As Boolean
    Public ReadOnly Property SelectedElement() As Element
        Get
            Return m_oSelectedElement
        End Get
    End Property
    ''' <summary>
    ''' Returns the field's list itself, so the caller and the dialog share the same instance.
    ''' </summary>
    Public ReadOnly Property SelectedElements() As List(Of Element)
        Get
            Return m_oSelectedElements
        End Get
    End Property
    ''' <summary>
    ''' When True, an OK close is accepted with nothing chosen, leaving SelectedElement as Nothing
    ''' unless it was set earlier.
    ''' </summary>
    Public Property AllowNullSelection() As Boolean
        Get
            Return m_bAllowNullSelection
        End Get
        Set(ByVal value As Boolean)
            m_bAllowNullSelection = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the check box directly; the box is hidden in single mode, but its value can still be
    ''' read.
    ''' </summary>
    Public ReadOnly Property PasteSpecial() As Boolean
        Get
            Return CheckEditSpecialPaste.Checked
        End Get
    End Property
    ''' <summary>
    ''' Elements must not be Nothing, because the loop below enumerates it. Attributes is only
    ''' stored here and is used when the form loads. UsedElements matters only when IsMultSelect is
    ''' True.
    ''' </summary>
    Public Sub New(ByVal Elements As List(Of Element), ByVal Attributes As List(Of ObjectAttribute), Optional ByVal IsMultSelect As Boolean = False, Optional ByVal bAllowNullSelection As Boolean = False, Optional ByVal UsedElements As List(Of Element) = Nothing)

        ' ** Required by the Windows Form Designer
        Me.InitializeComponent()

        ' ** Add additional form data initialization if required after the designer initialize the components.
        m_bIsMultSelect = IsMultSelect

        m_AttributeHeaders = Attributes
        m_bAllowNullSelection = bAllowNullSelection

        For Each oElement As Element In Elements
            m_oElementBList.Add(New ElementRow(oElement))
        Next
        'If usedElements exist, and multiple selection is allowed, make them selected
        If m_bIsMultSelect AndAlso Not UsedElements Is Nothing Then
            ' Matching is by Id.IntegerValue, so a different Element instance for the same Revit
            ' element still matches; a used element with id 12345 pre-ticks the row whose element
            ' has id 12345.
            Dim iExistingIds As New List(Of Integer)
            For Each UsedElement As Element In UsedElements
                iExistingIds.Add(UsedElement.Id.IntegerValue)
            Next
            For Each oEleB As ElementRow In m_oElementBList
                If iExistingIds.Contains(oEleB.Element.Id.IntegerValue) Then
                    oEleB.Selected = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Load handler. In multi mode it places the check column at visible index 0 and then the
    ''' attribute columns. Exceptions are caught with no action, so a failure part-way leaves the
    ''' grid partly configured.
    ''' </summary>
    Private Sub configureForm(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            bbiInvertSelection.Enabled = m_bIsMultSelect
            bbiSelectAll.Enabled = m_bIsMultSelect
            bbiSelectNone.Enabled = m_bIsMultSelect
            GridView1.OptionsSelection.MultiSelect = m_bIsMultSelect
            If m_bIsMultSelect Then Me.Text = m_sMultipleSelectTitle Else Me.Text = m_sSingleSelectTitle

            ' iColIndexCount is the next visible position and also names the columns. With
            ' attributes A and B in multi mode you get Selected at 0, "Attribute 1" at 1 and
            ' "Attribute 2" at 2; in single mode A becomes "Attribute 0" at 0.
            Dim col0 As GridColumn = Nothing : Dim iColIndexCount As Integer = 0
            If m_bIsMultSelect Then
                ' Binds to ElementRow.Selected, which makes this the only editable column; its
                ' header caption is hidden.
                col0 = GridView1.Columns.AddField("Selected") : col0.Caption = m_sTooltipText
                col0.VisibleIndex = iColIndexCount : iColIndexCount += 1
                col0.OptionsColumn.ShowCaption = False 'make checkbox column header invisible
                col0.ColumnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
                col0.OptionsFilter.AllowFilter = True
                col0.OptionsFilter.AllowAutoFilter = True
                ' Closing and posting the editor on each click writes Selected at once, so
                ' ListChanged fires and the count label updates without leaving the cell.
                AddHandler col0.ColumnEdit.EditValueChanged, AddressOf AddressOf_selected_EditValueChanged
            End If

            For Each attb As ObjectAttribute In m_AttributeHeaders
                Dim col As GridColumn = GridView1.Columns.Add()
                ' No ElementRow property has this name, so the grid treats the column as unbound
                ' and asks CustomUnboundColumnData for its values through the Tag.
                col.FieldName = "Attribute " & iColIndexCount.ToString
                ' Double is shown through a Decimal unbound type, and any type not listed falls
                ' back to String.
                Dim attType As Type = attb.GetAttributeType
                If attType = GetType(String) Then
                    col.UnboundType = UnboundColumnType.String
                ElseIf attType = GetType(Boolean) Then
                    col.UnboundType = UnboundColumnType.Boolean
                ElseIf attType = GetType(DateTime) Then
                    col.UnboundType = UnboundColumnType.DateTime
                ElseIf attType = GetType(Integer) Then
                    col.UnboundType = UnboundColumnType.Integer
                ElseIf attType = GetType(Double) Then
                    col.UnboundType = UnboundColumnType.Decimal
                Else
                    col.UnboundType = UnboundColumnType.String
                End If

                col.OptionsColumn.ReadOnly = True : col.OptionsColumn.AllowEdit = False 'make fields readonly
                ' The attribute is read back from the Tag by CustomUnboundColumnData and by
                ' CustomColumnDisplayText.
                col.Tag = attb
                col.Caption = attb.Name
                If attb.GetAttributeType = GetType(Boolean) Then
                    col.ColumnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit 'create checkbox columns
                End If
                col.VisibleIndex = iColIndexCount : col.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains
                col.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True
                ' Sorting compares displayed text, so numbers order as strings: "10" sorts before
                ' "9".
                col.SortMode = DevExpress.XtraGrid.ColumnSortMode.DisplayText
                ' IndexOf returns the first equal entry, so if the same attribute appears twice,
                ' both of its columns get the ascending sort.
                If m_AttributeHeaders.IndexOf(attb) = 0 Then
                    col.SortOrder = ColumnSortOrder.Ascending
                End If
                iColIndexCount = iColIndexCount + 1
            Next

            ' Binding happens only after all columns exist, so the unbound columns are in place
            ' when data first loads.
            GridControl1.DataSource = m_oElementBList
            If m_bIsMultSelect Then
                ' In multi mode Columns(0) is the check column and Columns(1), if present, is the
                ' first attribute.
                GridView1.Columns(0).Width = 25
                If GridView1.Columns.Count > 1 Then
                    GridView1.Columns(1).BestFit()
                End If
            Else
                LabelControlSelected.Visible = False
                CheckEditSpecialPaste.Visible = False
            End If
            ' A BindingList also raises ListChanged when an item reports PropertyChanged, so each
            ' change to a Selected flag reaches the label handler.
            AddHandler m_oElementBList.ListChanged, AddressOf OBListB_SourceChanged
            ' The format receives the ticked count and then the total, for example (3, 10) when 3
            ' of 10 rows were pre-ticked.
            LabelControlSelected.Text = String.Format(m_RowsSelectedMsgFormat, m_oElementBList.Where(Function(x) x.Selected).Count, m_oElementBList.Count) 'Rows Selected
        Catch ex As Exception
        End Try
    End Sub
    Private Sub configureGrid(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Starts editing in the first attribute column in multi mode, skipping the check box, or
        ' in column 0 when no attribute column exists.
        GridTools.GridKeySearch.FocusCellForEdit(GridView1, If(m_bIsMultSelect, If(GridView1.Columns.Count > 1, 1, 0), 0))
    End Sub
    ''' <summary>
    ''' Runs on every close but acts only when DialogResult is OK, so Cancel or the close box leaves
    ''' the selection fields untouched.
    ''' </summary>
    Private Sub configureClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return

        If m_bIsMultSelect Then
            m_oSelectedElements = GetElements(True)
            ' With no ticked rows and AllowNullSelection False, the close is cancelled and the
            ' instructions are shown below.
            If Not m_bAllowNullSelection Then e.Cancel = m_oSelectedElements.Count = 0
            If Not e.Cancel AndAlso m_oSelectedElements.Count > 0 Then
                ' The first ticked element in list order, not grid order, becomes SelectedElement.
                m_oSelectedElement = m_oSelectedElements(0)
            End If
        Else
            ' Single mode takes the first selected row handle, and GetRow maps it to its
            ' ElementRow under the current sort and filter.
            Dim iSelectedRows As Integer() = GridView1.GetSelectedRows()
            Dim oOrigRow As ElementRow = Nothing
            If iSelectedRows IsNot Nothing AndAlso iSelectedRows.Length > 0 Then
                oOrigRow = TryCast(GridView1.GetRow(iSelectedRows(0)), ElementRow)
            End If
            If Not oOrigRow Is Nothing Then
                m_oSelectedElement = oOrigRow.Element
                m_oSelectedElements.Add(m_oSelectedElement)
            ElseIf Not m_bAllowNullSelection Then
                e.Cancel = True
            End If
        End If

        ' The message box appears whenever either mode cancelled the close.
        If e.Cancel Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, m_sInstructions, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the standalone toolbar as wide as the grid whenever the form is resized.
    ''' </summary>
    Private Sub configureSize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Bar1.StandaloneBarDockControl.Size = New System.Drawing.Size(GridControl1.Width, Bar1.StandaloneBarDockControl.Size.Height)
    End Sub

    ''' <summary>
    ''' Row handles 0 to DataRowCount - 1 cover only rows that pass the current filter, so hidden
    ''' rows keep their flags. Each setter raises ListChanged, so the label refreshes once per row.
    ''' </summary>
    Private Sub bbiSelectAll_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSelectAll.ItemClick
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = True
        Next
    End Sub
    Private Sub bbiSelectNone_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSelectNone.ItemClick
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = False
        Next
    End Sub
    Private Sub bbiInvertSelection_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiInvertSelection.ItemClick
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = Not oRow.Selected
        Next
    End Sub
    ''' <summary>
    ''' The selection context menu opens only in multi-select mode.
    ''' </summary>
    Private Sub ContextMenuStripGridSelection_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ContextMenuStripGridSelection.Opening
        e.Cancel = Not m_bIsMultSelect
    End Sub
    ''' <summary>
    ''' Same filtered-rows loop as the toolbar Select All button.
    ''' </summary>
    Private Sub TSMI_GRID_SelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_SelectAll.Click
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = True
        Next
    End Sub
    Private Sub TSMI_GRID_SelectNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_SelectNone.Click
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = False
        Next
    End Sub
    Private Sub TSMI_GRID_InvertSelection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_GRID_InvertSelection.Click
        For iRow As Integer = 0 To GridView1.DataRowCount - 1
            Dim oRow As ElementRow = TryCast(GridView1.GetRow(iRow), ElementRow)
            If Not oRow Is Nothing Then oRow.Selected = Not oRow.Selected
        Next
    End Sub

    Private Sub RefreshGrid(ByVal sender As Object, ByVal e As EventArgs)
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Counts over the whole backing list, so filtered-out ticked rows are still included, for
    ''' example 2 of 50.
    ''' </summary>
    Private Sub OBListB_SourceChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        LabelControlSelected.Text = String.Format(m_RowsSelectedMsgFormat, m_oElementBList.Where(Function(x) x.Selected).Count, m_oElementBList.Count) 'Rows Selected
    End Sub

    Private Sub AddressOf_selected_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GridView1.CloseEditor()
        GridView1.PostEditor()
    End Sub

    ''' <summary>
    ''' For columns tagged with an ElementParameter whose Revit parameter is Yes/No, the value 0 or
    ''' 1 is replaced with localized text. Any other value, or any exception, keeps the grid's
    ''' default text.
    ''' </summary>
    Private Sub GridView1_CustomColumnDisplayText(ByVal sender As Object, ByVal e As CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        Dim oParm As ElementParameter
        Try
            Dim oRowB As ElementRow = TryCast(GridView1.DataController.GetListSourceRow(e.ListSourceRowIndex), ElementRow)
            oParm = TryCast(e.Column.Tag, ElementParameter)
            If oParm Is Nothing Then Return
            If oRowB Is Nothing Then Return
            If oParm.GetParameter(oRowB.Element).Definition.ParameterType <> ParameterType.YesNo Then Return
            Dim changeValueText As Integer = -1
            ' A value of "1" parses to 1 and shows the table text, while "0" shows the other text.
            If Not Integer.TryParse(e.Value.ToString(), changeValueText) Then Return
            Select Case changeValueText
                Case 0
                    e.DisplayText = m_sDefaultParameterTooltip
                Case 1
                    e.DisplayText = m_sDefaultTableTooltip
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Supplies every unbound attribute cell by applying the column's ObjectAttribute to the row's
    ''' element. Set requests are ignored because those columns are read-only, and errors go to
    ''' HandleException.
    ''' </summary>
    Private Sub CustomUnboundColumnData(ByVal sender As Object, ByVal e As CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData
        Try
            If e.IsGetData Then
                Dim oRowB As ElementRow = TryCast(e.Row, ElementRow)
                Dim oAttr As ObjectAttribute = TryCast(e.Column.Tag, ObjectAttribute)
                If oAttr Is Nothing Then
                    Return
                End If
                If Not oRowB Is Nothing Then
                    e.Value = oAttr.GetValue(oRowB.Element)
                End If
            End If
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only single mode closes on a double-click, and only when it hits a data cell: group rows and
    ''' headers give negative handles. Closing with OK then makes configureClosing read the selected
    ''' row.
    ''' </summary>
    Private Sub GridView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.DoubleClick
        If m_bIsMultSelect Then Return
        Dim gridSource As GridView = CType(sender, GridView)
        Dim hitInfo As GridHitInfo = gridSource.CalcHitInfo(gridSource.GridControl.PointToClient(MousePosition))
        If hitInfo.Column Is Nothing OrElse hitInfo.Column.ColumnHandle < 0 Then Return
        If hitInfo.RowHandle < 0 Then Return
        Dim oRowB As ElementRow = TryCast(gridSource.GetRow(hitInfo.RowHandle), ElementRow)
        If Not oRowB Is Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub GridControl1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GridControl1.KeyPress
        If m_bSuppressKeyPress Then
            m_bSuppressKeyPress = False
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+F in the focused view starts editing in column 0.
    ''' </summary>
    Private Sub GridControl1_ProcessGridKey(ByVal sender As Object, ByVal e As KeyEventArgs) Handles GridControl1.ProcessGridKey
        If Not e.Control Then Return
        Dim oView As GridView = TryCast(GridControl1.FocusedView, GridView)
        If oView Is Nothing Then Return
        If e.KeyCode <> System.Windows.Forms.Keys.F Then Return
        GridTools.GridKeySearch.FocusCellForEdit(oView, 0)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The column index passed skips the check column in multi mode; the last argument is True only
    ''' in single mode.
    ''' </summary>
    Private Sub GridView1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles GridView1.KeyUp
        GridTools.GridKeySearch.SearchRowOnKeyPress(GridView1, If(m_bIsMultSelect, 1, 0), e, Not m_bIsMultSelect)
    End Sub

    ''' <summary>
    ''' Hides the grouping entries, matched by their Tag ids, from the column header menu, so
    ''' columns cannot be grouped from it.
    ''' </summary>
    Private Sub GridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        Try
            Dim oMenu As DevExpress.XtraGrid.Menu.GridViewColumnMenu = TryCast(e.Menu, DevExpress.XtraGrid.Menu.GridViewColumnMenu)
            If oMenu Is Nothing Then Return
            For Each oItem As DevExpress.Utils.Menu.DXMenuItem In oMenu.Items
                If Object.Equals(oItem.Tag, DevExpress.XtraGrid.Localization.GridStringId.MenuColumnGroup) OrElse Object.Equals(oItem.Tag, DevExpress.XtraGrid.Localization.GridStringId.MenuColumnGroupInterval) Then oItem.Visible = False
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns ticked elements (True) or unticked elements (False) in backing-list order, ignoring
    ''' the grid's sort and filter. For rows [A ticked, B, C ticked], True gives [A, C] and False
    ''' gives [B].
    ''' </summary>
    Private Function GetElements(ByVal bSelected As Boolean) As List(Of Element)
        Dim oElements As New List(Of Element) : Dim i, j As Integer
        If bSelected Then
            For i = 0 To m_oElementBList.Count - 1
                If m_oElementBList.Item(i).Selected Then
                    oElements.Add(m_oElementBList.Item(i).Element)
                End If
            Next
        Else
            For j = 0 To m_oElementBList.Count - 1
                If Not m_oElementBList.Item(j).Selected Then
                    oElements.Add(m_oElementBList.Item(j).Element)
                End If
            Next
        End If
        Return oElements

    End Function
    ''' <summary>
    ''' Wraps one element with a Selected flag. Raising PropertyChanged from the setter lets the
    ''' BindingList report the change, so the grid cell and the count label refresh.
    ''' </summary>
    Private Class ElementRow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private Sub OnPropertyChanged(ByVal sPropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(sPropertyName))
        End Sub

        Private m_SelectedElements As Element

        Private m_Selected As Boolean

        Public Property Selected() As Boolean
            Get
                Return Me.m_Selected
            End Get
            Set(ByVal value As Boolean)
                Me.m_Selected = value
                OnPropertyChanged("Selected")
            End Set
        End Property
        Public ReadOnly Property Element() As Element
            Get
                Return m_SelectedElements
            End Get
        End Property
        Public ReadOnly Property Self() As ElementRow
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Every row starts unticked; the dialog's constructor pre-ticks rows afterwards.
        ''' </summary>
        Public Sub New(ByVal oElement As Element)
            m_Selected = False : m_SelectedElements = oElement
        End Sub
    End Class
End Class
End Namespace
