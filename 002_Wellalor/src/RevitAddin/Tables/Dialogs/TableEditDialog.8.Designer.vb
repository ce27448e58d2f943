Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents bbiUp As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiDown As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiAdd As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiAddCalculationAttribute As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiMoveSortRuleUp As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiMoveSortRuleDown As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiAddSortRule As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiDeleteSortRule As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiAddFilter As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiRemoveFilter As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiFilterDown As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiEditCalculationAttribute As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiTop As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiBottom As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiFilterUp As DevExpress.XtraBars.BarButtonItem
    Private WithEvents bbiRemove As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Phase As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
