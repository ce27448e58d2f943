Imports Wellalor.RevitAddin.Tables.Dialogs
Imports Wellalor.RevitAddin.Tables.Controls
Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm


    Friend WithEvents ComboBox_Phase As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBox_PhaseFilter As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents XtraTabPageFields As DevExpress.XtraTab.XtraTabPage
    Private WithEvents XtraTabPageFilter As DevExpress.XtraTab.XtraTabPage
    Private WithEvents RepositoryItemGridLookUpEdit_Filter_Attribute As DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit
    Private WithEvents CheckEditShowGrandTotalTitle As DevExpress.XtraEditors.CheckEdit
    Private WithEvents CheckEditShowGrandTotal As DevExpress.XtraEditors.CheckEdit
    Private WithEvents GridControl_SortGroup As DevExpress.XtraGrid.GridControl
    Private WithEvents GridView_SortGroup As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents RepositoryItemCheckEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents XtraTabPageFormat As DevExpress.XtraTab.XtraTabPage
    Private WithEvents GridViewFormat As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ceFixHeader As DevExpress.XtraEditors.CheckEdit
    Private WithEvents GridLookUpEdit_Appearence_EvenRowStyle As DevExpress.XtraEditors.GridLookUpEdit
    Private WithEvents GridLookUpEdit_GridView_Appearance_GroupFooterStyle As DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit
    Friend WithEvents ceUseStyles As DevExpress.XtraEditors.CheckEdit
    Private WithEvents XtraTabPageDiagram As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GridLookUpEdit_DiagramValue As DevExpress.XtraEditors.GridLookUpEdit
    Private WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView

    Friend WithEvents riLookUpEditSortAttribute As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

    Friend WithEvents riLookUpEditSortOrder As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
End Class
End Namespace
