Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents ChartsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsRibbonPageGroup
    Friend WithEvents LinksRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.LinksRibbonPageGroup
    Friend WithEvents SymbolsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.SymbolsRibbonPageGroup
    Friend WithEvents PageLayoutRibbonPage2 As DevExpress.XtraSpreadsheet.UI.PageLayoutRibbonPage
    Friend WithEvents PageSetupRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PageSetupRibbonPageGroup
    Friend WithEvents PageSetupShowRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PageSetupShowRibbonPageGroup
    Friend WithEvents PageSetupPrintRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PageSetupPrintRibbonPageGroup
    Friend WithEvents ArrangeRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ArrangeRibbonPageGroup
    Friend WithEvents FormulasRibbonPage2 As DevExpress.XtraSpreadsheet.UI.FormulasRibbonPage
    Friend WithEvents FunctionLibraryRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.FunctionLibraryRibbonPageGroup
    Friend WithEvents FormulaDefinedNamesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.FormulaDefinedNamesRibbonPageGroup
    Friend WithEvents FormulaAuditingRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.FormulaAuditingRibbonPageGroup
    Friend WithEvents FormulaCalculationRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.FormulaCalculationRibbonPageGroup
    Friend WithEvents DataRibbonPage2 As DevExpress.XtraSpreadsheet.UI.DataRibbonPage
    Friend WithEvents SortAndFilterRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.SortAndFilterRibbonPageGroup
    Friend WithEvents DataToolsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.DataToolsRibbonPageGroup
    Friend WithEvents OutlineRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.OutlineRibbonPageGroup
    Friend WithEvents ReviewRibbonPage2 As DevExpress.XtraSpreadsheet.UI.ReviewRibbonPage
    Friend WithEvents CommentsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.CommentsRibbonPageGroup
    Friend WithEvents ChangesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChangesRibbonPageGroup
    Friend WithEvents ViewRibbonPage2 As DevExpress.XtraSpreadsheet.UI.ViewRibbonPage
    Friend WithEvents ShowRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ShowRibbonPageGroup
    Friend WithEvents ZoomRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ZoomRibbonPageGroup
    Friend WithEvents WindowRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.WindowRibbonPageGroup
    Friend WithEvents ChartToolsRibbonPageCategory1 As DevExpress.XtraSpreadsheet.UI.ChartToolsRibbonPageCategory
    Friend WithEvents TableToolsRibbonPageCategory1 As DevExpress.XtraSpreadsheet.UI.TableToolsRibbonPageCategory
    Friend WithEvents DrawingToolsRibbonPageCategory1 As DevExpress.XtraSpreadsheet.UI.DrawingToolsRibbonPageCategory
    Friend WithEvents PictureToolsRibbonPageCategory1 As DevExpress.XtraSpreadsheet.UI.PictureToolsRibbonPageCategory
    Friend WithEvents PivotTableToolsRibbonPageCategory1 As DevExpress.XtraSpreadsheet.UI.PivotTableToolsRibbonPageCategory
    Friend WithEvents ChartsFormatRibbonPage1 As DevExpress.XtraSpreadsheet.UI.ChartsFormatRibbonPage
    Friend WithEvents ChartsLayoutRibbonPage1 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutRibbonPage
    Friend WithEvents ChartsDesignRibbonPage1 As DevExpress.XtraSpreadsheet.UI.ChartsDesignRibbonPage
    Friend WithEvents TableToolsDesignRibbonPage1 As DevExpress.XtraSpreadsheet.UI.TableToolsDesignRibbonPage
    Friend WithEvents DrawingFormatRibbonPage1 As DevExpress.XtraSpreadsheet.UI.DrawingFormatRibbonPage
    Friend WithEvents PictureFormatRibbonPage1 As DevExpress.XtraSpreadsheet.UI.PictureFormatRibbonPage
    Friend WithEvents PivotTableDesignRibbonPage1 As DevExpress.XtraSpreadsheet.UI.PivotTableDesignRibbonPage
    Friend WithEvents PivotTableAnalyzeRibbonPage1 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeRibbonPage
    Friend WithEvents ViewRibbonPage1 As DevExpress.XtraSpreadsheet.UI.ViewRibbonPage
    Friend WithEvents ReviewRibbonPage1 As DevExpress.XtraSpreadsheet.UI.ReviewRibbonPage
    Friend WithEvents DataRibbonPage1 As DevExpress.XtraSpreadsheet.UI.DataRibbonPage
    Friend WithEvents FormulasRibbonPage1 As DevExpress.XtraSpreadsheet.UI.FormulasRibbonPage
    Friend WithEvents PageLayoutRibbonPage1 As DevExpress.XtraSpreadsheet.UI.PageLayoutRibbonPage
    Friend WithEvents InsertRibbonPage1 As DevExpress.XtraSpreadsheet.UI.InsertRibbonPage
    Friend WithEvents HomeRibbonPage1 As DevExpress.XtraSpreadsheet.UI.HomeRibbonPage
    Friend WithEvents ChartsFormatArrangeRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsFormatArrangeRibbonPageGroup
    Friend WithEvents ChartsLayoutAnalysisRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutAnalysisRibbonPageGroup
    Friend WithEvents ChartsLayoutLabelsRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutLabelsRibbonPageGroup
    Friend WithEvents ChartsLayoutAxesRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutAxesRibbonPageGroup
    Friend WithEvents ChartsDesignStylesRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsDesignStylesRibbonPageGroup
    Friend WithEvents ChartsDesignLayoutsRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsDesignLayoutsRibbonPageGroup
    Friend WithEvents ChartsDesignDataRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsDesignDataRibbonPageGroup
    Friend WithEvents ChartsDesignTypeRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.ChartsDesignTypeRibbonPageGroup
    Friend WithEvents TableStylesRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.TableStylesRibbonPageGroup
    Friend WithEvents TableStyleOptionsRibbonPageGroup1 As DevExpress.XtraSpreadsheet.UI.TableStyleOptionsRibbonPageGroup
End Class
End Namespace
