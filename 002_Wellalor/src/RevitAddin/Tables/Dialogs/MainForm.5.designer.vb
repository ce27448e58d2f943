Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.Utils.About
Imports DevExpress.XtraBars
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Localization
Imports DevExpress.XtraSpreadsheet.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.Office
Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm
        Friend WithEvents SpreadsheetCommandBarButtonItem276 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem277 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem278 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem279 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem52 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem280 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem281 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem282 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem283 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem53 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem284 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem285 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem286 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem287 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem288 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem289 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem54 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem290 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem291 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarCheckItem55 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarButtonItem292 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem293 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem55 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem294 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem295 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem296 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem297 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem298 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem299 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem300 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem301 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem302 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem303 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem26 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown30 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem27 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown31 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem28 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown32 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem29 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown33 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem30 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown34 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem31 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown35 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem32 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents CommandBarGalleryDropDown36 As DevExpress.XtraBars.Commands.CommandBarGalleryDropDown
        Friend WithEvents SpreadsheetCommandBarButtonItem304 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem305 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem56 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarCheckItem56 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem57 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem58 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
    End Class
End Namespace
