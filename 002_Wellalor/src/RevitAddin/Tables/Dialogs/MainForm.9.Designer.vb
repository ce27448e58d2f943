Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        Friend WithEvents SpreadsheetCommandBarCheckItem79 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem80 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem81 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents GalleryPivotStylesItem2 As DevExpress.XtraSpreadsheet.UI.GalleryPivotStylesItem
        Friend WithEvents ChartToolsRibbonPageCategory2 As DevExpress.XtraSpreadsheet.UI.ChartToolsRibbonPageCategory
        Friend WithEvents ChartsDesignRibbonPage2 As DevExpress.XtraSpreadsheet.UI.ChartsDesignRibbonPage
        Friend WithEvents ChartsDesignTypeRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsDesignTypeRibbonPageGroup
        Friend WithEvents ChartsDesignDataRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsDesignDataRibbonPageGroup
        Friend WithEvents ChartsDesignLayoutsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsDesignLayoutsRibbonPageGroup
        Friend WithEvents ChartsDesignStylesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsDesignStylesRibbonPageGroup
        Friend WithEvents ChartsLayoutRibbonPage2 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutRibbonPage
        Friend WithEvents ChartsLayoutAxesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutAxesRibbonPageGroup
        Friend WithEvents ChartsLayoutLabelsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutLabelsRibbonPageGroup
        Friend WithEvents ChartsLayoutAnalysisRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsLayoutAnalysisRibbonPageGroup
        Friend WithEvents ChartsFormatRibbonPage2 As DevExpress.XtraSpreadsheet.UI.ChartsFormatRibbonPage
        Friend WithEvents ChartsFormatArrangeRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ChartsFormatArrangeRibbonPageGroup
        Friend WithEvents TableToolsRibbonPageCategory2 As DevExpress.XtraSpreadsheet.UI.TableToolsRibbonPageCategory
        Friend WithEvents TableToolsDesignRibbonPage2 As DevExpress.XtraSpreadsheet.UI.TableToolsDesignRibbonPage
        Friend WithEvents TablePropertiesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.TablePropertiesRibbonPageGroup
        Friend WithEvents TableToolsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.TableToolsRibbonPageGroup
        Friend WithEvents TableStyleOptionsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.TableStyleOptionsRibbonPageGroup
        Friend WithEvents TableStylesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.TableStylesRibbonPageGroup
        Friend WithEvents DrawingToolsRibbonPageCategory2 As DevExpress.XtraSpreadsheet.UI.DrawingToolsRibbonPageCategory
        Friend WithEvents DrawingFormatRibbonPage2 As DevExpress.XtraSpreadsheet.UI.DrawingFormatRibbonPage
        Friend WithEvents DrawingFormatArrangeRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.DrawingFormatArrangeRibbonPageGroup
        Friend WithEvents PictureToolsRibbonPageCategory2 As DevExpress.XtraSpreadsheet.UI.PictureToolsRibbonPageCategory
        Friend WithEvents PictureFormatRibbonPage2 As DevExpress.XtraSpreadsheet.UI.PictureFormatRibbonPage
        Friend WithEvents PictureFormatArrangeRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PictureFormatArrangeRibbonPageGroup
        Friend WithEvents PivotTableToolsRibbonPageCategory2 As DevExpress.XtraSpreadsheet.UI.PivotTableToolsRibbonPageCategory
        Friend WithEvents PivotTableAnalyzeRibbonPage2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeRibbonPage
        Friend WithEvents PivotTableAnalyzePivotTableRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzePivotTableRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeActiveFieldRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeActiveFieldRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeGroupRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeGroupRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeDataRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeDataRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeActionsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeActionsRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeCalculationsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeCalculationsRibbonPageGroup
        Friend WithEvents PivotTableAnalyzeShowRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableAnalyzeShowRibbonPageGroup
        Friend WithEvents PivotTableDesignRibbonPage2 As DevExpress.XtraSpreadsheet.UI.PivotTableDesignRibbonPage
        Friend WithEvents PivotTableDesignLayoutRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableDesignLayoutRibbonPageGroup
        Friend WithEvents PivotTableDesignPivotTableStyleOptionsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableDesignPivotTableStyleOptionsRibbonPageGroup
        Friend WithEvents PivotTableDesignPivotTableStylesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.PivotTableDesignPivotTableStylesRibbonPageGroup
        Friend WithEvents HomeRibbonPage2 As DevExpress.XtraSpreadsheet.UI.HomeRibbonPage
        Friend WithEvents CommonRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.CommonRibbonPageGroup
        Friend WithEvents ClipboardRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.ClipboardRibbonPageGroup
        Friend WithEvents FontRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.FontRibbonPageGroup
        Friend WithEvents AlignmentRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.AlignmentRibbonPageGroup
        Friend WithEvents NumberRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.NumberRibbonPageGroup
        Friend WithEvents StylesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.StylesRibbonPageGroup
        Friend WithEvents CellsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.CellsRibbonPageGroup
        Friend WithEvents EditingRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.EditingRibbonPageGroup
        Friend WithEvents InsertRibbonPage2 As DevExpress.XtraSpreadsheet.UI.InsertRibbonPage
        Friend WithEvents TablesRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.TablesRibbonPageGroup
        Friend WithEvents IllustrationsRibbonPageGroup2 As DevExpress.XtraSpreadsheet.UI.IllustrationsRibbonPageGroup

    End Class
End Namespace
