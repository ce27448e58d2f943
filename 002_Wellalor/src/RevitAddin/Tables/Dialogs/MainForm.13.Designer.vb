Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents bbiSLFilters As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLObjectStyles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLMaterials As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTypeReports As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiModelBasedReport As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiEditSchedule As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiNumberingDialog As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCopyToColumn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiNumberFormat As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLSheets As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup8 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiCopyToProject As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTesting_GetSelectedObjects As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLFillPatterns As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLSharedParameters As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLWorksets As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem4 As DevExpress.XtraBars.BarSubItem
End Class
End Namespace
