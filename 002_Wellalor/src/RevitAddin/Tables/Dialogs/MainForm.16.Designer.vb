Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking
Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents bbiNewSchedule As BarButtonItem
    Friend WithEvents bbiHelp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDCompareSimple As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCompare As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiStatusText As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents beiProgress As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents bbiCancel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiShortcuts As BarButtonItem
    Friend WithEvents BarButtonItem6 As BarButtonItem
    Friend WithEvents BarButtonItem7 As BarButtonItem
    Friend WithEvents PopupMenuRefresh As PopupMenu
    Friend WithEvents bbiPMRefreshSelectedRows As BarButtonItem
    Friend WithEvents bbiPMRefreshSelectedColumns As BarButtonItem
    Friend WithEvents bbiPMRefreshAllSheets As BarButtonItem
    Friend WithEvents PopupMenuApply As PopupMenu
    Friend WithEvents bbiPMApplySelectedRows As BarButtonItem
    Friend WithEvents bbiPMApplySelectedColumns As BarButtonItem
    Friend WithEvents bbiPMApplyAllSheets As BarButtonItem
    Friend WithEvents bbiRefreshCurrentSheet As BarButtonItem
    Friend WithEvents bbiApplyChangesInCurrentSheet As BarButtonItem
    Friend WithEvents bbiModelElements As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDVViews As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
