Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents StandaloneBarDockControl2 As DevExpress.XtraBars.StandaloneBarDockControl

    Friend WithEvents xtcMain As DevExpress.XtraTab.XtraTabControl

    Friend WithEvents GridControl_Filters As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView_Filters As DevExpress.XtraGrid.Views.Grid.GridView

    Friend WithEvents columnFilterAttribute As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents columnFilterType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riLookUpEdit_FilterType_String As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents columnInverted As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit_FilterInverted As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents columnCheckValue As DevExpress.XtraGrid.Columns.GridColumn

    Friend WithEvents XtraTabPageSortGroup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents RepositoryItemGridLookUpEdit1View As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riLookUpEdit_FilterType_Numbers As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

    Friend WithEvents GridColumnSortAttribute As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSortOrder As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnShowHeader As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnShowFooter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnShowFooterCount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnShowFooterTitle As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnShowBlankLine As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit

    Friend WithEvents GridControlFormat As DevExpress.XtraGrid.GridControl
End Class
End Namespace
