' Lets the user pick one ObjectAttribute from a grid, with a lookup that narrows the rows by where
' each attribute comes from. The constructor sorts the attributes by display text and builds the
' filter choices: one entry per distinct attribute source, preceded by a family-classification
' entry when any attribute has the IsFeature tag, with the application entry placed first. On load
' the grid and lookup are bound to these lists. Changing the lookup refreshes the grid, and
' CustomRowFilter hides rows that do not match. Closing with OK (by button or double-click) stores
' the selected row in SelectedAttribute, or cancels the close with a message if no row is
' selected.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Localization
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.RevitAddin.UI

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Public Class SingleAttributeDialog
        ''' <summary>
        ''' One filter choice in the lookup. Self returns the holder itself, so with ValueMember set
        ''' to "Self" the lookup's EditValue is the whole holder, which CustomRowFilter casts back
        ''' to read SourceType and Source.
        ''' </summary>
        Private Class SourceHolder
            Private ReadOnly _source As AttributeSource
            Private ReadOnly _text As String
            Public ReadOnly Property Self As SourceHolder
                Get
                    Return Me
                End Get
            End Property
            Public ReadOnly Property Text As String
                Get
                    Return _text
                End Get
            End Property
            Public ReadOnly Property Source As AttributeSource
                Get
                    Return _source
                End Get
            End Property
            Public ReadOnly Property SourceType As SourceTypes

            ''' <summary>
            ''' A Nothing text leaves _text as Nothing, so that entry shows no caption in the
            ''' lookup.
            ''' </summary>
            Public Sub New(text As String, source As AttributeSource, sType As SourceTypes)
                If (text IsNot Nothing) Then
                    _text = text
                End If
                _source = source
                SourceType = sType
            End Sub
        End Class
        ''' <summary>
        ''' Chooses which rule CustomRowFilter applies to each row for the selected holder.
        ''' </summary>
        Private Enum SourceTypes
            ApplicationSource = 0
            FamilyClassification = 1
            ElementSource = 2
        End Enum
        Private ReadOnly AppName As String = CommonPlacementUtils.FilterTextApp
        Private ReadOnly FamilyClassificationName As String = CommonPlacementUtils.FamilyClassificationText
        Private ReadOnly DefaultErrorMessage As String = CommonPlacementUtils.DefaultMessage

        ''' <summary>
        ''' Sorted copy of the attributes passed in; it is the grid's data source, so row order
        ''' follows DisplayText.
        ''' </summary>
        Private AttributeList As SortedBindingList(Of ObjectAttribute)

        Private _sources As New List(Of SourceHolder)

        ''' <summary>
        ''' Assigned only in FormClosing when the result is OK and a row is selected; otherwise it
        ''' stays Nothing for the caller.
        ''' </summary>
        Public ReadOnly Property SelectedAttribute As ObjectAttribute = Nothing

        Private DialogKeyPress As Boolean

        Public Sub New(allAttribs As List(Of ObjectAttribute))
            ' This call is required by the designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            Try
                AttributeList = New SortedBindingList(Of ObjectAttribute)(allAttribs.OrderBy(Function(it) it.DisplayText))
                ' Grouping by Source and taking the first of each group gives one entry per
                ' distinct source, in order of first appearance in allAttribs: sources A, B, A
                ' give entries A then B.
                For Each app In allAttribs.GroupBy(Function(a) a.Source).[Select](Function(g) g.First())

                    _sources.Add(New SourceHolder(LabelHelper.GetLabelFor(app.Source), app.Source, SourceTypes.ElementSource))
                Next
                ' Only the count matters: any attribute tagged IsFeature adds the
                ' family-classification choice.
                Dim elementDesc As Integer = AttributeList.Where(Function(oa) oa.FilterTag.HasFlag(AttributeFilterTag.IsFeature)).Count()

                If elementDesc > 0 Then
                    ' The Source value given here is not read by the filter, because
                    ' FamilyClassification tests only the IsFeature flag.
                    _sources.Insert(0, New SourceHolder(FamilyClassificationName, AttributeSource.Element, SourceTypes.FamilyClassification))
                End If
                ' Inserted at index 0 after the others, so the final order is application, family
                ' classification (if added), then the element sources.
                _sources.Insert(0, New SourceHolder(AppName, AttributeSource.Element, SourceTypes.ApplicationSource))
            Catch ex As Exception
            End Try
        End Sub

        Private Sub SingleAttributeDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
            Try
                GridControlAvailableFields.DataSource = AttributeList
                LookUpEditSourceFilter.Properties.DisplayMember = "Text"
                LookUpEditSourceFilter.Properties.ValueMember = "Self"
                LookUpEditSourceFilter.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Text", ""))
                LookUpEditSourceFilter.Properties.DataSource = _sources
                ' Selects the application entry, whose filter case leaves every row as the grid
                ' would show it.
                LookUpEditSourceFilter.ItemIndex = 0
            Catch ex As Exception
            End Try
        End Sub

        Private Sub SingleAttributeDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            ' Once the form is visible, hands the grid to the GridKeySearch helper, the same call
            ' that Ctrl+F makes later.
            GridTools.GridKeySearch.FocusCellForEdit(GridViewAvailableFields, 0)
        End Sub

        Private Sub SingleAttributeDialog_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            Try
                If Me.DialogResult = DialogResult.OK Then
                    Dim selectedAttrib As ObjectAttribute = Nothing
                    Try
                        ' GetSelectedRows returns an empty array when nothing is selected, so
                        ' indexing it throws. The exception is caught and selectedAttrib stays
                        ' Nothing.
                        selectedAttrib = TryCast(GridViewAvailableFields.GetRow(GridViewAvailableFields.GetSelectedRows()(0)), ObjectAttribute)
                    Catch ex As Exception
                    End Try

                    If (selectedAttrib Is Nothing) Then
                        XtraMessageBox.Show(Me, DefaultErrorMessage, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Cancelling keeps the dialog open, so OK cannot close it without a
                        ' selected attribute.
                        e.Cancel = True
                    Else
                        _SelectedAttribute = selectedAttrib
                    End If
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Runs for every list row whenever the grid refreshes, including after the lookup value
        ''' changes.
        ''' </summary>
        Private Sub GridViewAvailableFields_CustomRowFilter(sender As Object, e As RowFilterEventArgs) Handles GridViewAvailableFields.CustomRowFilter
            Try
                Dim sh As SourceHolder = CType(LookUpEditSourceFilter.EditValue, SourceHolder)
                Dim att As ObjectAttribute = TryCast(GridViewAvailableFields.DataController.GetListSourceRow(e.ListSourceRow), ObjectAttribute)
                If (sh IsNot Nothing) AndAlso (att IsNot Nothing) Then
                    Select Case sh.SourceType
                        Case SourceTypes.ApplicationSource
                            ' Returns with e.Handled still False, so the grid's own filtering
                            ' decides and no row is hidden by this handler.
                            Return
                        Case SourceTypes.ElementSource
                            e.Visible = (sh.Source = att.Source)
                        Case SourceTypes.FamilyClassification
                            e.Visible = att.FilterTag.HasFlag(AttributeFilterTag.IsFeature)
                    End Select
                    ' Only hidden rows are marked handled. For example, with an ElementSource
                    ' holder for source X, a row with source Y gets Visible False and Handled True
                    ' and is dropped. A matching row is left for the grid's own filter.
                    e.Handled = Not e.Visible
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Sub GridViewAvailableFields_DoubleClick(sender As Object, e As EventArgs) Handles GridViewAvailableFields.DoubleClick
            Dim view As GridView = CType(sender, GridView)
            ' MousePosition is in screen coordinates, and CalcHitInfo expects grid-client
            ' coordinates, so the point is converted first.
            Dim pt As Point = ((TryCast(view.GridControl, System.Windows.Forms.Control)).PointToClient(Control.MousePosition))
            SelectAttributeAt(view, pt)
        End Sub
        Private Sub SelectAttributeAt(view As GridView, pt As System.Drawing.Point)
            Dim info As GridHitInfo = view.CalcHitInfo(pt)

            ' Requires a real column and a data row; headers, empty space and group rows (negative
            ' handles) do not close the dialog.
            If (info.Column IsNot Nothing) AndAlso (info.Column.ColumnHandle >= 0) AndAlso (info.RowHandle >= 0) Then
                Dim selectedAttrib As ObjectAttribute = TryCast(GridViewAvailableFields.GetRow(info.RowHandle), ObjectAttribute)
                If (selectedAttrib IsNot Nothing) Then
                    ' Setting OK before Close makes FormClosing read the grid's selected row and
                    ' store it in SelectedAttribute.
                    DialogResult = DialogResult.OK
                    Me.Close()
                End If
            End If
        End Sub

        Private Sub GridControlAvailableFields_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GridControlAvailableFields.KeyPress
            ' One-shot flag: the next KeyPress reaching the grid is swallowed, and the flag is
            ' cleared so later keys pass through.
            If DialogKeyPress Then
                DialogKeyPress = False
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Ctrl+F puts focus back to the same search cell that is focused when the dialog first
        ''' appears.
        ''' </summary>
        Private Sub GridControlAvailableFields_ProcessGridKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridControlAvailableFields.ProcessGridKey
            If e.Control Then
                Dim view As GridView = TryCast(GridControlAvailableFields.FocusedView, GridView)
                If view IsNot Nothing Then
                    If e.KeyCode = Keys.F Then
                        GridTools.GridKeySearch.FocusCellForEdit(GridViewAvailableFields, 0)
                        e.Handled = True
                    End If
                End If
            End If
        End Sub

        Private Sub GridViewAvailableFields_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridViewAvailableFields.KeyUp
            ' Each key release is passed to the GridKeySearch helper to search rows as the user
            ' types.
            GridTools.GridKeySearch.SearchRowOnKeyPress(GridViewAvailableFields, 0, e, True)
        End Sub

        Private Sub GridViewAvailableFields_PopupMenuShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs) Handles GridViewAvailableFields.PopupMenuShowing
            Try
                Dim menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu = TryCast(e.Menu, DevExpress.XtraGrid.Menu.GridViewColumnMenu)
                If menu Is Nothing Then
                    Return
                End If

                ' Hides the two column-menu items whose tags match these GridStringId values and
                ' leaves the rest unchanged.
                For Each item As DevExpress.Utils.Menu.DXMenuItem In menu.Items
                    If Equals(item.Tag, CType(37, GridStringId)) Then
                        item.Visible = False
                    ElseIf Equals(item.Tag, CType(76, GridStringId)) Then
                        item.Visible = False
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Show attribute value as tooltip.
        ''' </summary>
        Private Sub GridControlAvailableFields_GetActiveObjectInfo(sender As Object, e As ToolTipControllerGetActiveObjectInfoEventArgs) Handles ToolTipController1.GetActiveObjectInfo
            Try
                ' Only fills in a tooltip when no other handler has already supplied one.
                If e.Info Is Nothing Then
                    If (TypeOf e.SelectedControl Is GridControl) Then
                        Dim grid As GridControl = TryCast(e.SelectedControl, GridControl)
                        Dim view As GridView = TryCast(grid.FocusedView, GridView)

                        Dim info As GridHitInfo = view.CalcHitInfo(e.ControlMousePosition)
                        If info.InRowCell Then
                            Dim att As ObjectAttribute = TryCast(view.GetRow(info.RowHandle), ObjectAttribute)
                            ' The key combines row handle and column, so moving to another cell
                            ' yields a different tooltip object and the text updates.
                            Dim attIndex As String = info.RowHandle.ToString() & "Predefined;;Column;;" & info.Column.ToString()
                            If (att IsNot Nothing) Then
                                e.Info = New ToolTipControlInfo(attIndex, att.ToString())
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Sub LookUpEditSourceFilter_EditValueChanged(sender As Object, e As EventArgs) Handles LookUpEditSourceFilter.EditValueChanged
            ' Re-runs CustomRowFilter over all rows against the newly selected holder.
            GridViewAvailableFields.RefreshData()
        End Sub
    End Class
End Namespace
