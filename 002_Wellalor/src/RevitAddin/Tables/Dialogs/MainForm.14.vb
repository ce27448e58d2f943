Option Explicit On
Option Strict On
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports Wellalor.RevitAddin.Tables.Config
Imports Wellalor.RevitAddin.Tables.Git
Imports Wellalor.RevitAddin.Tables.Scripting
Imports Wellalor.RevitAddin.Tables.Utilities
Imports Wellalor.RevitAddin.Tables.ViewModel
Imports Wellalor.RevitAddin.Tables.ViewModel.DropDownItems
Imports QlmLicenseLib

Namespace Wellalor.RevitAddin.Tables.Dialogs
  Partial Public Class MainForm
    Inherits RibbonForm

  End Class
End Namespace
