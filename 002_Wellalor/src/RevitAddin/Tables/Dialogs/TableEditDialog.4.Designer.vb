Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents GridColumnFormatBoundAttribute As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riLookUpEditFormatBoundAttribute As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents GridColumnFormatIncludedBySheet As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFormatHeaderText As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFormatCalculationType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riLookUpEditFormatCalculationType As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents XtraTabPageAppearance As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LabelControl_Appearance_HeaderStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridLookUpEdit_Appearence_HeaderStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit_GridView_Appearance_HeaderStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn_Appearance As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_Appearence_FooterStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit_GridView_Appearance_FooterStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControl_Appearance_FooterStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Appearance_GroupFooterStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Appearance_GroupHeaderStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Appearance_GroupBlankStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Appearance_OddRowStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Appearance_EvenRowStyle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridLookUpEdit_Appearence_OddRowStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit_GridView_Appearance_OddRowStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_GridView_Appearance_EvenRowStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_Appearence_GroupBlankStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit_GridView_Appearance_GroupBlankStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_Appearence_GroupFooterStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLookUpEdit_Appearence_GroupHeaderStyle As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridLookUpEdit_GridView_Appearance_GroupHeaderStyle As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControlHint As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CheckEditItemize As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ButtonEditCustomGrandTotalTitle As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents CheckEditShowGrandTotalCount As DevExpress.XtraEditors.CheckEdit
End Class
End Namespace
