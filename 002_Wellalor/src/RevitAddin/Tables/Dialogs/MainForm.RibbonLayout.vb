Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        ''' <summary>
        ''' Places the designer's ribbon pages, groups and items: the add-in's page, the spreadsheet's
        ''' pages of set 1 (their contextual pages stay hidden), the application menu, the skins and the
        ''' debug page. Items that have no command or no handler stay out.
        ''' </summary>
        Private Sub InitializeRibbonLayout()
            ' Sets the client area, which excludes the border and title bar, before the ribbon
            ' pages are built.
            Me.ClientSize = New System.Drawing.Size(1100, 700)
            ' Shown only while a long operation can be cancelled; closing is refused meanwhile.
            bbiCancel.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

            ' The add-in's own page. Its six groups are attached at the end of this section, after
            ' each group's links have been filled.
            rpRevit.Text = "Revit"
            rpgSchedules.Text = "Tables"
            ' Arguments alternate item and caption, and the pair order becomes the link order in
            ' the group. A caption is used only when the item has none already.
            AddLinks(rpgSchedules.ItemLinks, bbiNewInstanceSchedule, "New instance schedule", bbiNewTypeSchedule, "New type schedule",
                     bbiNewSchedule, "New schedule", bbiImportSchedules, "Import schedules", bbiSingleField, "Single field",
                     bbiEditSchedule, "Edit schedule", bbiDeleteSchedule, "Delete schedule", bbiShortcuts, "Presets")
            ' These two settings make the whole Presets button behave as a drop-down button rather
            ' than a plain click button.
            bbiShortcuts.ActAsDropDown = True
            bbiShortcuts.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown

            rpgSchedule.Text = "Model"
            ' Both popup menus are filled here, before they are bound to the ribbon and attached
            ' as drop-downs below.
            AddLinks(PopupMenuRefresh.ItemLinks, bbiPMRefreshSelectedColumns, "Refresh selected columns", bbiPMRefreshAllSheets, "Refresh all sheets")
            AddLinks(PopupMenuApply.ItemLinks, bbiPMApplySelectedColumns, "Apply selected columns", bbiPMApplyAllSheets, "Apply all sheets")
            ' Six items. The first two also carry the popup menus filled above as their
            ' drop-downs.
            AddLinks(rpgSchedule.ItemLinks, bbiRefreshCurrentSheet, "Refresh current sheet", bbiApplyChangesInCurrentSheet, "Apply changes in current sheet", bbiApply, "Apply",
                     bbiRefreshTable, "Refresh table", bbiRefreshSelectedColumns, "Refresh selected columns", bbiUpdateSelectedColumns, "Apply selected columns")
            ' Binds each popup menu to ribbonControl, the control that owns the items the menus
            ' link.
            For Each menu As DevExpress.XtraBars.PopupMenu In {PopupMenuRefresh, PopupMenuApply}
                menu.Ribbon = ribbonControl
            Next
            ' The refresh and apply buttons open PopupMenuRefresh and PopupMenuApply respectively
            ' as their drop-downs.
            bbiRefreshCurrentSheet.DropDownControl = PopupMenuRefresh
            bbiApplyChangesInCurrentSheet.DropDownControl = PopupMenuApply

            ' The four sub-menus are filled first and then linked into this group.
            RibbonPageGroup6.Text = "Special lists"
            ' Fifteen list items go into the Lists sub-menu, in this order.
            AddLinks(BarSubItem3.ItemLinks, bbiSLViews, "Views", bbiSLViewTemplates, "View templates", bbiSLSheets, "Sheets", bbiSLFilters, "Filters",
                     bbiSLMaterials, "Materials", bbiSLFillPatterns, "Fill patterns", bbiSLLinePatterns, "Line patterns", bbiSLFamilies, "Families", bbiSLDimensionsTypes, "Dimension types",
                     bbiSLTextnotesTypes, "Text note types", bbiSLIndependentTags, "Independent tags", bbiSLObjectStyles, "Object styles",
                     bbiSLSharedParameters, "Shared parameters", bbiSLWorksets, "Worksets", bbiCategoriesTable, "Categories table")
            ' Detail groups and model groups each offer an instance list and a type list.
            AddLinks(BarSubItem8.ItemLinks, bbiSLDetailGroupInstances, "Detail group instances", bbiSLDetailGroupTypes, "Detail group types")
            AddLinks(BarSubItem9.ItemLinks, bbiSLModelGroupInstances, "Model group instances", bbiSLModelGroupTypes, "Model group types")
            ' The Elements sub-menu gets seven items: element lists for the whole model and for
            ' the active view.
            AddLinks(BarSubItem7.ItemLinks, bbiAllInstanceElements, "All instance elements", bbiAllInstanceElementsOfActiveView, "All instance elements of active view",
                     bbiAllTypeElements, "All type elements", bbiAllTypesElementsOfActiveView, "All type elements of active view",
                     bbiModelElements, "Model elements", bbiModelElementsAll, "Model elements all", bbiModelElementsView, "Model elements view")
            ' The sub-items themselves are linked here, so each one appears in the group as a menu
            ' of the links filled above.
            AddLinks(RibbonPageGroup6.ItemLinks, BarSubItem3, "Lists", BarSubItem8, "Detail groups", BarSubItem9, "Model groups", BarSubItem7, "Elements")

            RibbonPageGroup7.Text = "Reports"
            ' bbiBenchmarks holds its own links, so it opens as a two-item menu once it is linked
            ' into the Reports group on the next line.
            AddLinks(bbiBenchmarks.ItemLinks, bbiBenchmarksPlacedRooms, "Placed rooms", bbiBenchmarksViewsOnSheets, "Views on sheets")
            AddLinks(RibbonPageGroup7.ItemLinks, bbiModelBasedReport, "Model based report", bbiTypeReports, "Type reports", bbiSharedParameterCategoryMatrix, "Shared parameter category matrix", bbiBenchmarks, "Benchmarks",
                     bbiViewFamilyTypes, "View family types", bbiElementsOnWorksetsReport, "Elements on worksets")

            RibbonPageGroup8.Text = "Elements"
            ' The Create sub-menu gets five items, and it is linked first in the Elements group.
            AddLinks(BarSubItem4.ItemLinks, bbiCreateLevels, "Levels", bbiCreateViews, "Views", bbiCreateSheets, "Sheets", bbiCreateGrids, "Grids", bbiCreateRooms, "Rooms")
            ' Items with and without the bbi prefix are linked the same way, and each still takes
            ' its caption only if it has none.
            AddLinks(RibbonPageGroup8.ItemLinks, BarSubItem4, "Create", bbiRenameElements, "Rename elements", bbiDeleteElements, "Delete elements",
                     bbiSelectInRevit, "Select in Revit", bbiPreview, "Preview", bbiShowValueList, "Show value list", bbiResetGraphicsOverrides, "Reset graphics overrides",
                     bbiCopyToProject, "Copy to project", ElementTypes, "Element types", LoadedFamily, "Loaded families", PreviewTypeProperty, "Preview type properties", TypeCatalog, "Type catalog")

            RibbonPageGroup9.Text = "Sheet tools"
            ' Ten items; Compare and Help close the group.
            AddLinks(RibbonPageGroup9.ItemLinks, bbiNumberingDialog, "Numbering", bbiCopyToColumn, "Copy to column", bbiNewStyle, "New style",
                     bbiColorToCode, "Color to code", bbiCodeToColor, "Code to color", bbiRevitColorDialog, "Revit color", bbiUpdateTableStyles, "Update table styles",
                     bbiColumnProperties, "Column properties", bbiDCompareSimple, "Compare", bbiHelp, "Help")
            ' The groups appear on the page in this array order, left to right.
            rpRevit.Groups.AddRange({rpgSchedules, rpgSchedule, RibbonPageGroup6, RibbonPageGroup7, RibbonPageGroup8, RibbonPageGroup9})

            ' The spreadsheet's named items; its numbered command items carry no command and stay out.
            AddLinks(FontRibbonPageGroup1.ItemLinks, ChangeFontNameItem1, "Font", ChangeFontSizeItem1, "Size", ChangeFontColorItem1, "Font color",
                     ChangeCellFillColorItem1, "Fill color", ChangeBorderLineColorItem1, "Line color", ChangeBorderLineStyleItem1, "Line style")
            ' Each named spreadsheet item is linked into its group here. Groups not filled in this
            ' block are placed on their pages with whatever links they already have.
            AddLinks(NumberRibbonPageGroup1.ItemLinks, ChangeNumberFormatItem1, "Number format")
            AddLinks(StylesRibbonPageGroup1.ItemLinks, GalleryFormatAsTableItem1, "Format as table", GalleryChangeStyleItem1, "Cell styles")
            AddLinks(CellsRibbonPageGroup1.ItemLinks, ChangeSheetTabColorItem1, "Tab color")
            AddLinks(FunctionLibraryRibbonPageGroup1.ItemLinks, FunctionsFinancialItem1, "Financial", FunctionsLogicalItem1, "Logical", FunctionsTextItem1, "Text",
                     FunctionsDateAndTimeItem1, "Date and time", FunctionsLookupAndReferenceItem1, "Lookup and reference", FunctionsMathAndTrigonometryItem1, "Math",
                     FunctionsStatisticalItem1, "Statistical", FunctionsEngineeringItem1, "Engineering", FunctionsInformationItem1, "Information",
                     FunctionsCompatibilityItem1, "Compatibility", FunctionsWebItem1, "Web")
            AddLinks(FormulaDefinedNamesRibbonPageGroup1.ItemLinks, DefinedNameListItem1, "Defined names")
            AddLinks(PageSetupRibbonPageGroup1.ItemLinks, PageSetupPaperKindItem1, "Size")
            AddLinks(TablePropertiesRibbonPageGroup1.ItemLinks, RenameTableItem1, "Table name")
            AddLinks(TableStylesRibbonPageGroup1.ItemLinks, GalleryTableStylesItem1, "Table styles")
            AddLinks(ChartsDesignStylesRibbonPageGroup1.ItemLinks, GalleryChartStyleItem1, "Chart styles")
            AddLinks(ChartsDesignLayoutsRibbonPageGroup1.ItemLinks, GalleryChartLayoutItem1, "Chart layouts")
            AddLinks(PivotTableDesignPivotTableStylesRibbonPageGroup1.ItemLinks, GalleryPivotStylesItem1, "Pivot styles")

            ' Each spreadsheet page receives its groups in array order.
            HomeRibbonPage1.Groups.AddRange({ClipboardRibbonPageGroup1, FontRibbonPageGroup1, AlignmentRibbonPageGroup1, NumberRibbonPageGroup1, StylesRibbonPageGroup1, CellsRibbonPageGroup1, EditingRibbonPageGroup1})
            InsertRibbonPage1.Groups.AddRange({TablesRibbonPageGroup1, IllustrationsRibbonPageGroup1, ChartsRibbonPageGroup1, LinksRibbonPageGroup1, SymbolsRibbonPageGroup1})
            PageLayoutRibbonPage1.Groups.AddRange({PageSetupRibbonPageGroup1, PageSetupShowRibbonPageGroup1, PageSetupPrintRibbonPageGroup1, ArrangeRibbonPageGroup1})
            FormulasRibbonPage1.Groups.AddRange({FunctionLibraryRibbonPageGroup1, FormulaDefinedNamesRibbonPageGroup1, FormulaAuditingRibbonPageGroup1, FormulaCalculationRibbonPageGroup1})
            DataRibbonPage1.Groups.AddRange({SortAndFilterRibbonPageGroup1, DataToolsRibbonPageGroup1, OutlineRibbonPageGroup1})
            ReviewRibbonPage1.Groups.AddRange({CommentsRibbonPageGroup1, ChangesRibbonPageGroup1})
            ViewRibbonPage1.Groups.AddRange({ShowRibbonPageGroup1, ZoomRibbonPageGroup1, WindowRibbonPageGroup1})
            ChartsDesignRibbonPage1.Groups.AddRange({ChartsDesignTypeRibbonPageGroup1, ChartsDesignDataRibbonPageGroup1, ChartsDesignLayoutsRibbonPageGroup1, ChartsDesignStylesRibbonPageGroup1})
            ChartsLayoutRibbonPage1.Groups.AddRange({ChartsLayoutAxesRibbonPageGroup1, ChartsLayoutLabelsRibbonPageGroup1, ChartsLayoutAnalysisRibbonPageGroup1})
            ' Pages with a single group use Add instead of AddRange.
            ChartsFormatRibbonPage1.Groups.Add(ChartsFormatArrangeRibbonPageGroup1)
            TableToolsDesignRibbonPage1.Groups.AddRange({TablePropertiesRibbonPageGroup1, TableToolsRibbonPageGroup1, TableStyleOptionsRibbonPageGroup1, TableStylesRibbonPageGroup1})
            DrawingFormatRibbonPage1.Groups.Add(DrawingFormatArrangeRibbonPageGroup1)
            PictureFormatRibbonPage1.Groups.Add(PictureFormatArrangeRibbonPageGroup1)
            PivotTableAnalyzeRibbonPage1.Groups.AddRange({PivotTableAnalyzePivotTableRibbonPageGroup1, PivotTableAnalyzeActiveFieldRibbonPageGroup1, PivotTableAnalyzeGroupRibbonPageGroup1,
                PivotTableAnalyzeDataRibbonPageGroup1, PivotTableAnalyzeActionsRibbonPageGroup1, PivotTableAnalyzeCalculationsRibbonPageGroup1, PivotTableAnalyzeShowRibbonPageGroup1})
            PivotTableDesignRibbonPage1.Groups.AddRange({PivotTableDesignLayoutRibbonPageGroup1, PivotTableDesignPivotTableStyleOptionsRibbonPageGroup1, PivotTableDesignPivotTableStylesRibbonPageGroup1})
            ' Contextual pages go into their categories rather than into ribbonControl.Pages, so
            ' they are left out of the page list added at the end.
            ChartToolsRibbonPageCategory1.Pages.AddRange({ChartsDesignRibbonPage1, ChartsLayoutRibbonPage1, ChartsFormatRibbonPage1})
            TableToolsRibbonPageCategory1.Pages.Add(TableToolsDesignRibbonPage1)
            DrawingToolsRibbonPageCategory1.Pages.Add(DrawingFormatRibbonPage1)
            PictureToolsRibbonPageCategory1.Pages.Add(PictureFormatRibbonPage1)
            PivotTableToolsRibbonPageCategory1.Pages.AddRange({PivotTableAnalyzeRibbonPage1, PivotTableDesignRibbonPage1})
            ' Each category is hidden when it is added, and nothing in this method makes any of
            ' them visible.
            For Each category As DevExpress.XtraBars.Ribbon.RibbonPageCategory In {ChartToolsRibbonPageCategory1, TableToolsRibbonPageCategory1, DrawingToolsRibbonPageCategory1, PictureToolsRibbonPageCategory1, PivotTableToolsRibbonPageCategory1}
                category.Visible = False
                ribbonControl.PageCategories.Add(category)
            Next

            ' The application menu: help and about, the recent files on its right pane, settings and exit below.
            AddLinks(appMenu.ItemLinks, iHelp, "Help", iAbout, "About")
            ' The header label takes a strip across the top of the right pane.
            lcHeaderInRecentDocPanel.Text = "Recent files"
            lcHeaderInRecentDocPanel.Dock = System.Windows.Forms.DockStyle.Top
            pcAppMenuFileLabels.Dock = System.Windows.Forms.DockStyle.Fill
            ' The Fill panel is added before the Top header. WinForms docks controls starting from
            ' the end of the collection, so the header claims the top strip first and the file
            ' list fills the rest. Swapping the two would put the list under the header.
            pccRightInAppMenu.Controls.AddRange({pcAppMenuFileLabels, lcHeaderInRecentDocPanel})
            ' Height of the application menu's right pane, which holds the recent-files list.
            pccRightInAppMenu.Height = 240
            sbSettings.Text = "Settings"
            sbExit.Text = "Exit"
            ' Both buttons dock Right. Docking starts from the last control added, so Exit takes
            ' the far right edge and Settings sits to its left.
            sbSettings.Dock = System.Windows.Forms.DockStyle.Right
            sbExit.Dock = System.Windows.Forms.DockStyle.Right
            pccBottomInAppMenu.Controls.AddRange({sbSettings, sbExit})
            ' The bottom pane is 250 × 30 pixels.
            pccBottomInAppMenu.Size = New System.Drawing.Size(250, 30)
            ' The right pane appears only because ShowRightPane is also set.
            appMenu.RightPaneControlContainer = pccRightInAppMenu
            appMenu.ShowRightPane = True
            appMenu.BottomPaneControlContainer = pccBottomInAppMenu
            appMenu.Ribbon = ribbonControl
            ' Clicking the application button opens appMenu.
            ribbonControl.ApplicationButtonDropDownControl = appMenu

            rpSkins.Text = "Skins"
            skinsRibbonPageGroup.Text = "Skins"
            ' The skins page holds a single gallery item.
            AddLinks(skinsRibbonPageGroup.ItemLinks, rgbiSkins, "Skins")
            rpSkins.Groups.Add(skinsRibbonPageGroup)
            ' The debug page holds the debug items whose handlers are built.
            rpDebug.Text = "Debug"
            rpgDebug.Text = "Debug"
            ' Three debug items, in this order.
            AddLinks(rpgDebug.ItemLinks, bbiTest1, "Test 1", bbiTesting_GetSelectedObjects, "Get selected objects", bbiImportScheduleTest, "Import schedule test")
            rpDebug.Groups.Add(rpgDebug)
            ' Sets the final page order: the add-in's page first, then the seven spreadsheet
            ' pages, then Skins and Debug.
            ribbonControl.Pages.AddRange({rpRevit, HomeRibbonPage1, InsertRibbonPage1, PageLayoutRibbonPage1, FormulasRibbonPage1, DataRibbonPage1, ReviewRibbonPage1, ViewRibbonPage1, rpSkins, rpDebug})
        End Sub

        ''' <summary> Links each item to the list, giving an item without a caption the caption that follows it. </summary>
        Private Shared Sub AddLinks(links As DevExpress.XtraBars.BarItemLinkCollection, ParamArray itemsAndCaptions() As Object)
            ' Steps by two: the even index holds the item and the next index holds its caption, so
            ' arguments must alternate item and caption.
            For i As Integer = 0 To itemsAndCaptions.Length - 1 Step 2
                ' An element that is not a BarItem at an even index, such as a caption out of
                ' place, makes this cast throw InvalidCastException.
                Dim item As DevExpress.XtraBars.BarItem = CType(itemsAndCaptions(i), DevExpress.XtraBars.BarItem)
                ' A caption set in the designer wins. Both Nothing and "" count as empty and get
                ' the supplied caption.
                If String.IsNullOrEmpty(item.Caption) Then item.Caption = CStr(itemsAndCaptions(i + 1))
                ' Links are added in argument order, which is the order they appear in the ribbon.
                links.Add(item)
            Next
        End Sub
    End Class
End Namespace
