Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectCategory
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectCategory))
        Me.GridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridViewCategories = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcCategories = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewCategories, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl
        '
        resources.ApplyResources(Me.GridControl, "GridControl")
        Me.GridControl.MainView = Me.GridViewCategories
        Me.GridControl.Name = "GridControl"
        Me.GridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewCategories})
        '
        'GridViewCategories
        '
        Me.GridViewCategories.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcCategories})
        Me.GridViewCategories.GridControl = Me.GridControl
        Me.GridViewCategories.Name = "GridViewCategories"
        Me.GridViewCategories.OptionsFind.ShowCloseButton = False
        Me.GridViewCategories.OptionsView.ShowAutoFilterRow = True
        Me.GridViewCategories.OptionsView.ShowGroupPanel = False
        '
        'gcCategories
        '
        resources.ApplyResources(Me.gcCategories, "gcCategories")
        Me.gcCategories.FieldName = "Name"
        Me.gcCategories.Name = "gcCategories"
        Me.gcCategories.OptionsColumn.AllowEdit = False
        Me.gcCategories.OptionsColumn.ReadOnly = True
        Me.gcCategories.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Me.gcCategories.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.sbOK.Name = "sbOK"
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Name = "sbCancel"
        '
        'FormSelectCategory
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.GridControl)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSelectCategory"
        Me.ShowIcon = False
        CType(Me.GridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewCategories, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewCategories As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcCategories As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
