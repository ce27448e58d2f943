Imports DevExpress.XtraSpreadsheet.UI

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents SpreadsheetCommandBarButtonItem214 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem215 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem216 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem217 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem218 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem219 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem220 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem221 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem222 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem223 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem224 As SpreadsheetCommandBarButtonItem
    Friend WithEvents ChangeBorderLineColorItem2 As ChangeBorderLineColorItem
    Friend WithEvents ChangeBorderLineStyleItem2 As ChangeBorderLineStyleItem
    Friend WithEvents CommandBarGalleryDropDown25 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
    Friend WithEvents BarButtonGroup14 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents ChangeCellFillColorItem2 As ChangeCellFillColorItem
    Friend WithEvents ChangeFontColorItem2 As ChangeFontColorItem
    Friend WithEvents BarButtonGroup15 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents SpreadsheetCommandBarCheckItem46 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarCheckItem47 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarCheckItem48 As SpreadsheetCommandBarCheckItem
    Friend WithEvents BarButtonGroup16 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents SpreadsheetCommandBarCheckItem49 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarCheckItem50 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarCheckItem51 As SpreadsheetCommandBarCheckItem
    Friend WithEvents BarButtonGroup17 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents SpreadsheetCommandBarButtonItem225 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem226 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarCheckItem52 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarSubItem41 As SpreadsheetCommandBarSubItem
    Friend WithEvents SpreadsheetCommandBarCheckItem53 As SpreadsheetCommandBarCheckItem
    Friend WithEvents SpreadsheetCommandBarButtonItem227 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem228 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem229 As SpreadsheetCommandBarButtonItem
    Friend WithEvents Testtt As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents ChangeNumberFormatItem2 As ChangeNumberFormatItem
    Friend WithEvents RepositoryItemPopupGalleryEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPopupGalleryEdit
    Friend WithEvents BarButtonGroup19 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents SpreadsheetCommandBarSubItem42 As SpreadsheetCommandBarSubItem
    Friend WithEvents SpreadsheetCommandBarButtonItem230 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem231 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem232 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem233 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem234 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem235 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem236 As SpreadsheetCommandBarButtonItem
    Friend WithEvents BarButtonGroup20 As DevExpress.XtraBars.BarButtonGroup
    Friend WithEvents SpreadsheetCommandBarButtonItem237 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem238 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarSubItem43 As SpreadsheetCommandBarSubItem
    Friend WithEvents SpreadsheetCommandBarSubItem44 As SpreadsheetCommandBarSubItem
    Friend WithEvents SpreadsheetCommandBarButtonItem239 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem240 As SpreadsheetCommandBarButtonItem
    Friend WithEvents SpreadsheetCommandBarButtonItem241 As SpreadsheetCommandBarButtonItem
End Class
End Namespace
