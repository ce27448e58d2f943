Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents bbiCreateLevels As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCreateViews As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCreateSheets As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCreateRooms As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCreateWorksets As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCreateMaterials As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDeleteElements As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRenameElements As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup9 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiImportSchedules As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRevitColorDialog As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDebugFolderstructure As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiViewFamilyTypes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTableEditDialogTest As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem5 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem12 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiElementsOnWorksetsReport As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSelectInRevit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiResetGraphicsOverrides As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem6 As DevExpress.XtraBars.BarSubItem
End Class
End Namespace
