Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents StandaloneBarDockControl3 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents XtraTabPageGeneral As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CheckEdit_TableNameAsSheetName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl_Category As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ButtonEdit_Category As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LabelControl_Datasource As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ButtonEdit_TableName As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LabelControl_TableName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LookUpEdit_Datasource As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents Bar6 As DevExpress.XtraBars.Bar
    Friend WithEvents StandaloneBarDockControl4 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents BarFilter As DevExpress.XtraBars.Bar
    Friend WithEvents StandaloneBarDockControl5 As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents gcColumnID As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
