Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents SpreadsheetCommandBarButtonItem192 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem193 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem194 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem195 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents BarStaticItem2 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarController1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetBarController
    Friend WithEvents SpreadsheetCommandBarButtonItem314 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem315 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem316 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem317 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem318 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
    Private WithEvents sbExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbiNewInstanceSchedule As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiNewTypeSchedule As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents rpgSchedules As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiShowValueList As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiQuickCreateTable As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiQuickCreateReport As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiImportScheduleTest As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiUpdateTableStyles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiColumnProperties As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents rpgDebug As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents bbiChangeColumns As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiQuickCreateTable2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiQuickCreateReport2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiSLViewTemplates As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSLViews As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
