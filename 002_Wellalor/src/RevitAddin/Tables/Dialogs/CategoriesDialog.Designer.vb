Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoriesDialog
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategoriesDialog))
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.ContextMenuStripGridSelection = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMI_GRID_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_GRID_SelectNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_GRID_InvertSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnSelected = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnCategory = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LabelControlSelected = New DevExpress.XtraEditors.LabelControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbiSelectAll = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiSelectNone = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiInvertSelection = New DevExpress.XtraBars.BarButtonItem()
        Me.StandaloneBarDockControl1 = New DevExpress.XtraBars.StandaloneBarDockControl()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripGridSelection.SuspendLayout()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Name = "sbCancel"
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.sbOK.Name = "sbOK"
        '
        'GridControl1
        '
        Me.GridControl1.ContextMenuStrip = Me.ContextMenuStripGridSelection
        resources.ApplyResources(Me.GridControl1, "GridControl1")
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'ContextMenuStripGridSelection
        '
        resources.ApplyResources(Me.ContextMenuStripGridSelection, "ContextMenuStripGridSelection")
        Me.ContextMenuStripGridSelection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_GRID_SelectAll, Me.TSMI_GRID_SelectNone, Me.TSMI_GRID_InvertSelection})
        Me.ContextMenuStripGridSelection.Name = "ContextMenuStripGridSelection"
        '
        'TSMI_GRID_SelectAll
        '
        Me.TSMI_GRID_SelectAll.Name = "TSMI_GRID_SelectAll"
        resources.ApplyResources(Me.TSMI_GRID_SelectAll, "TSMI_GRID_SelectAll")
        '
        'TSMI_GRID_SelectNone
        '
        Me.TSMI_GRID_SelectNone.Name = "TSMI_GRID_SelectNone"
        resources.ApplyResources(Me.TSMI_GRID_SelectNone, "TSMI_GRID_SelectNone")
        '
        'TSMI_GRID_InvertSelection
        '
        Me.TSMI_GRID_InvertSelection.Name = "TSMI_GRID_InvertSelection"
        resources.ApplyResources(Me.TSMI_GRID_InvertSelection, "TSMI_GRID_InvertSelection")
        '
        'GridView1
        '
        Me.GridView1.Appearance.OddRow.BackColor = CType(resources.GetObject("GridView1.Appearance.OddRow.BackColor"), System.Drawing.Color)
        Me.GridView1.Appearance.OddRow.Options.UseBackColor = True
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnSelected, Me.GridColumnCategory})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsView.ShowIndicator = False
        Me.GridView1.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        '
        'GridColumnSelected
        '
        resources.ApplyResources(Me.GridColumnSelected, "GridColumnSelected")
        Me.GridColumnSelected.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumnSelected.FieldName = "Selected"
        Me.GridColumnSelected.Name = "GridColumnSelected"
        Me.GridColumnSelected.OptionsColumn.ShowCaption = False
        '
        'RepositoryItemCheckEdit1
        '
        resources.ApplyResources(Me.RepositoryItemCheckEdit1, "RepositoryItemCheckEdit1")
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'GridColumnCategory
        '
        resources.ApplyResources(Me.GridColumnCategory, "GridColumnCategory")
        Me.GridColumnCategory.FieldName = "Name"
        Me.GridColumnCategory.Name = "GridColumnCategory"
        Me.GridColumnCategory.OptionsColumn.AllowEdit = False
        Me.GridColumnCategory.OptionsColumn.ReadOnly = True
        Me.GridColumnCategory.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        '
        'LabelControlSelected
        '
        resources.ApplyResources(Me.LabelControlSelected, "LabelControlSelected")
        Me.LabelControlSelected.Appearance.Options.UseTextOptions = True
        Me.LabelControlSelected.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControlSelected.Name = "LabelControlSelected"
        '
        'BarManager1
        '
        Me.BarManager1.AllowShowToolbarsPopup = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.DockControls.Add(Me.StandaloneBarDockControl1)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbiSelectAll, Me.bbiSelectNone, Me.bbiInvertSelection})
        Me.BarManager1.MaxItemId = 3
        '
        'Bar1
        '
        Me.Bar1.BarName = ""
        Me.Bar1.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Standalone
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.Bar1.FloatLocation = New System.Drawing.Point(37, 234)
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiSelectAll), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiSelectNone), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiInvertSelection)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DisableCustomization = True
        Me.Bar1.OptionsBar.DrawBorder = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.StandaloneBarDockControl = Me.StandaloneBarDockControl1
        resources.ApplyResources(Me.Bar1, "Bar1")
        '
        'bbiSelectAll
        '
        resources.ApplyResources(Me.bbiSelectAll, "bbiSelectAll")
        Me.bbiSelectAll.Id = 0
        Me.bbiSelectAll.ImageOptions.Image = My.Resources.SelectAll
        Me.bbiSelectAll.Name = "bbiSelectAll"
        '
        'bbiSelectNone
        '
        resources.ApplyResources(Me.bbiSelectNone, "bbiSelectNone")
        Me.bbiSelectNone.Id = 1
        Me.bbiSelectNone.ImageOptions.Image = My.Resources.SelectNone
        Me.bbiSelectNone.Name = "bbiSelectNone"
        '
        'bbiInvertSelection
        '
        resources.ApplyResources(Me.bbiInvertSelection, "bbiInvertSelection")
        Me.bbiInvertSelection.Id = 2
        Me.bbiInvertSelection.ImageOptions.Image = My.Resources.InvertSelection
        Me.bbiInvertSelection.Name = "bbiInvertSelection"
        '
        'StandaloneBarDockControl1
        '
        Me.StandaloneBarDockControl1.CausesValidation = False
        resources.ApplyResources(Me.StandaloneBarDockControl1, "StandaloneBarDockControl1")
        Me.StandaloneBarDockControl1.Manager = Me.BarManager1
        Me.StandaloneBarDockControl1.Name = "StandaloneBarDockControl1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        resources.ApplyResources(Me.barDockControlTop, "barDockControlTop")
        Me.barDockControlTop.Manager = Me.BarManager1
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        resources.ApplyResources(Me.barDockControlBottom, "barDockControlBottom")
        Me.barDockControlBottom.Manager = Me.BarManager1
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        resources.ApplyResources(Me.barDockControlLeft, "barDockControlLeft")
        Me.barDockControlLeft.Manager = Me.BarManager1
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        resources.ApplyResources(Me.barDockControlRight, "barDockControlRight")
        Me.barDockControlRight.Manager = Me.BarManager1
        '
        'CategoriesDialog
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.StandaloneBarDockControl1)
        Me.Controls.Add(Me.LabelControlSelected)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CategoriesDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripGridSelection.ResumeLayout(False)
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ContextMenuStripGridSelection As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSMI_GRID_SelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_GRID_SelectNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_GRID_InvertSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelControlSelected As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents StandaloneBarDockControl1 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents bbiSelectAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSelectNone As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiInvertSelection As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridColumnSelected As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumnCategory As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
