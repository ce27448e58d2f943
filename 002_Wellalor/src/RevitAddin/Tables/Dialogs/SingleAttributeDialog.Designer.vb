Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingleAttributeDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SingleAttributeDialog))
        Me.GridControlAvailableFields = New DevExpress.XtraGrid.GridControl()
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        Me.GridViewAvailableFields = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnAttributeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LookUpEditSourceFilter = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControlSourceFilter = New DevExpress.XtraEditors.LabelControl()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridControlAvailableFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewAvailableFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEditSourceFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControlAvailableFields
        '
        resources.ApplyResources(Me.GridControlAvailableFields, "GridControlAvailableFields")
        '
        '
        '
        Me.GridControlAvailableFields.EmbeddedNavigator.ToolTipController = Me.ToolTipController1
        Me.GridControlAvailableFields.MainView = Me.GridViewAvailableFields
        Me.GridControlAvailableFields.Name = "GridControlAvailableFields"
        Me.GridControlAvailableFields.ToolTipController = Me.ToolTipController1
        Me.GridControlAvailableFields.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewAvailableFields})
        '
        'ToolTipController1
        '
        Me.ToolTipController1.ShowBeak = True
        '
        'GridViewAvailableFields
        '
        Me.GridViewAvailableFields.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnAttributeName})
        Me.GridViewAvailableFields.GridControl = Me.GridControlAvailableFields
        Me.GridViewAvailableFields.Name = "GridViewAvailableFields"
        Me.GridViewAvailableFields.OptionsBehavior.Editable = False
        Me.GridViewAvailableFields.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewAvailableFields.OptionsCustomization.AllowGroup = False
        Me.GridViewAvailableFields.OptionsDetail.EnableDetailToolTip = True
        Me.GridViewAvailableFields.OptionsView.ShowAutoFilterRow = True
        Me.GridViewAvailableFields.OptionsView.ShowGroupPanel = False
        Me.GridViewAvailableFields.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridViewAvailableFields.OptionsView.ShowIndicator = False
        Me.GridViewAvailableFields.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        '
        'GridColumnAttributeName
        '
        resources.ApplyResources(Me.GridColumnAttributeName, "GridColumnAttributeName")
        Me.GridColumnAttributeName.FieldName = "DisplayText"
        Me.GridColumnAttributeName.Name = "GridColumnAttributeName"
        Me.GridColumnAttributeName.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        '
        'LookUpEditSourceFilter
        '
        resources.ApplyResources(Me.LookUpEditSourceFilter, "LookUpEditSourceFilter")
        Me.LookUpEditSourceFilter.Name = "LookUpEditSourceFilter"
        Me.LookUpEditSourceFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LookUpEditSourceFilter.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'LabelControlSourceFilter
        '
        resources.ApplyResources(Me.LabelControlSourceFilter, "LabelControlSourceFilter")
        Me.LabelControlSourceFilter.Name = "LabelControlSourceFilter"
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
        'SingleAttributeDialog
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.LabelControlSourceFilter)
        Me.Controls.Add(Me.LookUpEditSourceFilter)
        Me.Controls.Add(Me.GridControlAvailableFields)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SingleAttributeDialog"
        Me.ShowIcon = False
        CType(Me.GridControlAvailableFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewAvailableFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEditSourceFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridControlAvailableFields As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewAvailableFields As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LookUpEditSourceFilter As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControlSourceFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumnAttributeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
End Class
End Namespace
