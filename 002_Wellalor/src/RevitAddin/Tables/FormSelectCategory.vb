' Shows the document's categories in a grid and lets the user pick one, returning it through the
' public Category field with DialogResult OK. Double-clicking a row or pressing OK chooses the
' row; Cancel closes with DialogResult Cancel. Ctrl+F opens the grid's find panel and sets a flag
' so the KeyPress that follows is swallowed.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables
Public Class FormSelectCategory
    Private document As Document
    Private _CategoryList As List(Of CategoryItem)
    Public Category As CategoryItem
    ''' <summary>
    ''' Set by ProcessGridKey when Ctrl+F opens the find panel; the next grid KeyPress marks itself
    ''' handled and clears it.
    ''' </summary>
    Private bIsCntrlF As Boolean
    Public Sub New(ByVal RevitDBDocument As Document)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _CategoryList = CategoryItem.CategoriesList(RevitDBDocument)
        ' The grid is bound straight to the CategoryItem list, so GetRow returns CategoryItem
        ' objects that the handlers cast.
        GridControl.DataSource = _CategoryList
    End Sub

    Private Sub FormSelectCategory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GVColumns_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl.DoubleClick
        Try
            Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            Dim clickedPoint As System.Drawing.Point
            ' MousePosition is in screen coordinates and must be converted to grid client
            ' coordinates before CalcHitInfo can test it.
            clickedPoint = GridControl.PointToClient(Control.MousePosition)
            hitInfo = CType(GridViewCategories, DevExpress.XtraGrid.Views.Grid.GridView).
                CalcHitInfo(clickedPoint)

            ' Double-clicks outside a row, such as on a header or empty space, leave Category
            ' unset, so the dialog stays open.
            If (hitInfo.InRow Or hitInfo.InRowCell) Then
                Category = CType(CType(GridViewCategories, DevExpress.XtraGrid.Views.Grid.GridView).
                    GetRow(hitInfo.RowHandle), CategoryItem)
            End If
            If Category IsNot Nothing Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub sbOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbOK.Click
        ' Uses the focused row; if GetRow yields Nothing, the dialog stays open.
        Category = CType(CType(GridViewCategories, DevExpress.XtraGrid.Views.Grid.GridView).
            GetRow(CType(GridViewCategories, DevExpress.XtraGrid.Views.Grid.GridView).FocusedRowHandle), CategoryItem)
        If Category IsNot Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub sbCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub GVColumns_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl.KeyPress
        If bIsCntrlF = True Then
            e.Handled = True
            bIsCntrlF = False
        End If
    End Sub

    Private Sub GVColumns_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles GridControl.ProcessGridKey
        Try
            If e.Control = True Then
                Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(GridControl.FocusedView,
                    DevExpress.XtraGrid.Views.Grid.GridView)
                If e.KeyCode = Keys.F AndAlso view IsNot Nothing Then
                    bIsCntrlF = True
                    CType(GridViewCategories, DevExpress.XtraGrid.Views.Grid.GridView).ShowFindPanel()
                Else
                    ' Every other Ctrl combination is marked handled, so the grid does not act on
                    ' it.
                    e.Handled = True
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
