Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
  Inherits DevExpress.XtraEditors.XtraForm

  Friend WithEvents GridControlAvailableFields As DevExpress.XtraGrid.GridControl
  Friend WithEvents GridViewAvailableFields As DevExpress.XtraGrid.Views.Grid.GridView
  Friend WithEvents LookUpEditSourceFilter As DevExpress.XtraEditors.LookUpEdit
  Friend WithEvents LabelControlSourceFilter As DevExpress.XtraEditors.LabelControl
  Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents CheckEditIncludeElementsInLinks As DevExpress.XtraEditors.CheckEdit
  Friend WithEvents GridColumnAttributeName As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents GridControlSelectedFields As DevExpress.XtraGrid.GridControl
  Friend WithEvents GridViewSelectedFields As DevExpress.XtraGrid.Views.Grid.GridView
  Friend WithEvents GridColumnSelectedAttributeName As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents ToolTipController2 As DevExpress.Utils.ToolTipController
    Friend WithEvents StandaloneBarDockControl1 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
End Class
End Namespace
