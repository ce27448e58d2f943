Imports DevExpress.LookAndFeel
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTab
Imports System.Windows.Controls
Imports DevExpress.XtraBars.Ribbon
Imports System.Windows
Imports DevExpress.XtraSpreadsheet
Imports wf = System.Windows.Forms
Imports wp = System.Windows

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents bbiPreview As BarButtonItem
    Friend WithEvents bbiNewStyle As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents rpDebug As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDControlledParameters As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiDebugGeo As DevExpress.XtraBars.BarButtonItem
    Private WithEvents pccRightInAppMenu As DevExpress.XtraBars.PopupControlContainer
    Private WithEvents pcAppMenuFileLabels As DevExpress.XtraEditors.PanelControl
    Private WithEvents lcHeaderInRecentDocPanel As DevExpress.XtraEditors.LabelControl
    Private WithEvents pcBlankInRecentPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SplitterControl1 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents SpreadsheetNameBoxControl1 As SpreadsheetNameBoxControl
    Friend WithEvents SpreadsheetFormulaBarControl1 As SpreadsheetFormulaBarControl
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RibbonStatusBar As Ribbon.RibbonStatusBar
    Friend WithEvents FlyoutPanel1 As DevExpress.Utils.FlyoutPanel
    Friend WithEvents FlyoutPanelControl1 As DevExpress.Utils.FlyoutPanelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents bbiBenchmarks As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiBenchmarksPlacedRooms As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiBenchmarksViewsOnSheets As DevExpress.XtraBars.BarButtonItem

    Private WithEvents sbSettings As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbiSLFamilies As BarButtonItem
    Friend WithEvents bbiTypeSchedule As BarButtonItem
    Friend WithEvents BarButtonItem3 As BarButtonItem
    Friend WithEvents BarButtonItem8 As BarButtonItem
End Class
End Namespace
