Imports System.Runtime.CompilerServices

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Arguments and results are typed as Object throughout this class, so the compiler checks none
    ''' of them. A wrong argument fails only at run time, at the cast inside the helper. NoInlining
    ''' keeps each helper as a method of its own: the JIT never merges its body into a caller, so it
    ''' keeps its own frame in stack traces.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem81(ByVal form As Object) As Object
        ' If form is some other object, CType raises InvalidCastException. If form is Nothing, the
        ' cast passes and the field read then raises NullReferenceException. Every getter below
        ' that reads a MainForm field behaves the same way.
        Return CType(form, MainForm).SpreadsheetCommandBarCheckItem81
    End Function

    ''' <summary>
    ''' Every getter here that takes form follows the same path: cast form to MainForm, read one
    ''' field, and return it as Object. The methods are Shared and keep no state of their own, so
    ''' nothing is cached between calls. Each call reads the field as it stands at that moment, and
    ''' if the form later assigns a different item to the field, the next call returns the new one.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetGalleryPivotStylesItem2(ByVal form As Object) As Object
        ' A field that has not been assigned yet holds Nothing, and then Nothing is returned
        ' without any error; only a wrong or Nothing form raises one.
        Return CType(form, MainForm).GalleryPivotStylesItem2
    End Function

    ''' <summary>
    ''' The result is typed Object, so a caller must cast it again before using any member of the
    ''' item, or hand it to one of the setters here, which do that cast themselves.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNewInstanceScheduleButton(ByVal form As Object) As Object
        ' Reading the field changes neither the form nor the item; calling this any number of
        ' times returns the same reference until the field is reassigned.
        Return CType(form, MainForm).bbiNewInstanceSchedule
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonItem9(ByVal form As Object) As Object
        Return CType(form, MainForm).BarButtonItem9
    End Function

    ''' <summary>
    ''' Only a BarButtonItem, or a type derived from it, is accepted here and in SetButtonStyle; any
    ''' other bar item raises InvalidCastException. SetItemVisibility casts to the base BarItem
    ''' instead, so it is the setter to use for items of other kinds.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetActAsDropDown(ByVal item As Object, ByVal value As Boolean)
        ' value is typed Boolean, so the caller's argument is converted or rejected at the call
        ' site before this body runs; only item waits for the run-time cast here.
        CType(item, DevExpress.XtraBars.BarButtonItem).ActAsDropDown = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetButtonStyle(ByVal item As Object, ByVal value As DevExpress.XtraBars.BarButtonStyle)
        ' value is a BarButtonStyle enum and needs no cast. As in SetActAsDropDown, only item is
        ' checked at run time, and the style is assigned to the item with no check of its own
        ' here.
        CType(item, DevExpress.XtraBars.BarButtonItem).ButtonStyle = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetQuickCreateReportButton(ByVal form As Object) As Object
        ' If this field holds a BarButtonItem or a type derived from it, the result can go
        ' straight to SetActAsDropDown or SetButtonStyle. A field of any other run-time type fails
        ' there with InvalidCastException, not here.
        Return CType(form, MainForm).bbiQuickCreateReport
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarSubItem2(ByVal form As Object) As Object
        ' SetItemVisibility accepts whatever this field holds, as long as it derives from BarItem.
        ' The two button setters above need a BarButtonItem or a derived type, so check the
        ' field's run-time type before using them with this result.
        Return CType(form, MainForm).BarSubItem2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetImportScheduleTestButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiImportScheduleTest
    End Function

    ''' <summary>
    ''' No getter depends on another. They can be called in any order, and each reads only its own
    ''' field.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChangeColumnsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiChangeColumns
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonItem10(ByVal form As Object) As Object
        ' A caller learns of a wrong form only through the InvalidCastException from the cast. The
        ' getters neither test the type first nor return Nothing on a mismatch.
        Return CType(form, MainForm).BarButtonItem10
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetQuickCreateReport2Button(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiQuickCreateReport2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarSubItem3(ByVal form As Object) As Object
        ' Each call repeats the cast, so the cost is one type check and one field read per call,
        ' whichever getters were called before it.
        Return CType(form, MainForm).BarSubItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetModelElementsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiModelElements
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLObjectStylesButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSLObjectStyles
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLTextnotesTypesButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSLTextnotesTypes
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarSubItem7(ByVal form As Object) As Object
        Return CType(form, MainForm).BarSubItem7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAllInstanceElementsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiAllInstanceElements
    End Function

    ''' <summary>
    ''' The cast targets the base BarItem, so this accepts any bar item, not only buttons. Hiding an
    ''' item does not clear the form field, so its getter still returns it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetItemVisibility(ByVal item As Object, ByVal value As DevExpress.XtraBars.BarItemVisibility)
        ' The setter writes this one property and nothing more; it neither reads the old value nor
        ' touches the item's other settings.
        CType(item, DevExpress.XtraBars.BarItem).Visibility = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLIndependentTagsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSLIndependentTags
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLMaterialsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSLMaterials
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLSheetsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSLSheets
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTypeScheduleButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiTypeSchedule
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSLViewsButton(ByVal form As Object) As Object
        ' No getter inspects the object it returns. An item held in the field is returned as it
        ' is, whatever state it is in.
        Return CType(form, MainForm).bbiSLViews
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetViewFamilyTypesButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiViewFamilyTypes
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTypeReportsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiTypeReports
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetEditScheduleButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiEditSchedule
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNumberingDialogButton(ByVal form As Object) As Object
        ' The cast is the only check. No getter compares form against a particular instance, so
        ' any MainForm passed in is read, whichever window it is.
        Return CType(form, MainForm).bbiNumberingDialog
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCopyToColumnButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCopyToColumn
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNumberFormatButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiNumberFormat
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCopyToProjectButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCopyToProject
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarSubItem4(ByVal form As Object) As Object
        Return CType(form, MainForm).BarSubItem4
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCreateLevelsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCreateLevels
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCreateSheetsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCreateSheets
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCreateRoomsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCreateRooms
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCreateMaterialsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCreateMaterials
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRenameElementsButton(ByVal form As Object) As Object
        ' An object of a type derived from MainForm also passes the cast, and the field read is
        ' the one that object inherits.
        Return CType(form, MainForm).bbiRenameElements
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetImportSchedulesButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiImportSchedules
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDebugFolderstructureButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiDebugFolderstructure
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableEditDialogTestButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiTableEditDialogTest
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSelectInRevitButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiSelectInRevit
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetModelElementsAllButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiModelElementsAll
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetModelElementsViewButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiModelElementsView
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAllTypesElementsOfActiveViewButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiAllTypesElementsOfActiveView
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDeleteScheduleButton(ByVal form As Object) As Object
        ' The getters never throw for a field that holds Nothing. A caller that chains a setter
        ' onto such a result gets NullReferenceException from that setter instead, once its cast
        ' lets Nothing through.
        Return CType(form, MainForm).bbiDeleteSchedule
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetColorToCodeButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiColorToCode
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCodeToColorButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiCodeToColor
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPreviewButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiPreview
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDControlledParametersButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiDControlledParameters
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBenchmarksButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiBenchmarks
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBenchmarksPlacedRoomsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiBenchmarksPlacedRooms
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDVViewsButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiDVViews
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonItem3(ByVal form As Object) As Object
        Return CType(form, MainForm).BarButtonItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonItem8(ByVal form As Object) As Object
        Return CType(form, MainForm).BarButtonItem8
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetHelpButton(ByVal form As Object) As Object
        Return CType(form, MainForm).bbiHelp
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetStatusTextItem(ByVal form As Object) As Object
        ' For bar items, the setters in this class cover only drop-down mode, button style and
        ' visibility. Any other property of the item returned here must be reached by casting the
        ' result to its own type first.
        Return CType(form, MainForm).bsiStatusText
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetProgressItem(ByVal form As Object) As Object
        Return CType(form, MainForm).beiProgress
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarStaticItem5(ByVal form As Object) As Object
        Return CType(form, MainForm).BarStaticItem5
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartToolsRibbonPageCategory2(ByVal form As Object) As Object
        ' If this field holds a RibbonPageCategory, the result can be passed to
        ' SetPageCategoryName and GetCategoryPages, both of which cast to that type. The page
        ' setters cast to RibbonPage instead, so a category passed to them raises
        ' InvalidCastException.
        Return CType(form, MainForm).ChartToolsRibbonPageCategory2
    End Function

    ''' <summary>
    ''' DirectCast converts nothing. The value must already be a String at run time, or
    ''' InvalidCastException is raised; a boxed number, for example, is not turned into text as
    ''' CType would do. Nothing passes the cast and is assigned unchanged. SetPageName follows the
    ''' same rule.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPageCategoryName(ByVal category As Object, ByVal value As Object)
        CType(category, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Name = DirectCast(value, String)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsFormatRibbonPage2(ByVal form As Object) As Object
        ' A page returned here is what GetPageGroups, SetPageName, SetPageVisible and
        ' GetReduceOperations expect. All four cast to RibbonPage, so the same object can feed
        ' each of them in turn.
        Return CType(form, MainForm).ChartsFormatRibbonPage2
    End Function

    ''' <summary>
    ''' Returns the collection object the page exposes, not a separate list. Groups added to it
    ''' through AddPageGroups therefore appear on that page.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPageGroups(ByVal page As Object) As Object
        ' To place groups on a page, the calls chain like this: a page getter gives the page, and
        ' this method gives its Groups. The group getters give the groups, the caller builds a
        ' RibbonPageGroup() array from them, and AddPageGroups appends that array to the Groups
        ' returned here.
        Return CType(page, DevExpress.XtraBars.Ribbon.RibbonPage).Groups
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsDesignTypeRibbonPageGroup2(ByVal form As Object) As Object
        ' Each group getter returns Object. To build the RibbonPageGroup() array for
        ' AddPageGroups, the caller converts each result to RibbonPageGroup as it stores it, and a
        ' result of another type fails at that conversion.
        Return CType(form, MainForm).ChartsDesignTypeRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsDesignDataRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsDesignDataRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsDesignLayoutsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsDesignLayoutsRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsDesignStylesRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsDesignStylesRibbonPageGroup2
    End Function

    ''' <summary>
    ''' value must be a RibbonPageGroup() array at run time. An Object() array fails the cast even
    ''' when every element is a group, because an array cast checks the array's own element type,
    ''' not its contents. AddRange appends the groups in array order.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub AddPageGroups(ByVal groups As Object, ByVal value As Object)
        ' The array is handed to AddRange with no duplicate check in this class, so a group listed
        ' twice in it is passed twice. For example, a page that already holds 3 groups and
        ' receives an array of 2 distinct groups ends with 5, the new ones after the old.
        CType(groups, DevExpress.XtraBars.Ribbon.RibbonPageGroupCollection).AddRange(CType(value, DevExpress.XtraBars.Ribbon.RibbonPageGroup()))
    End Sub

    ''' <summary>
    ''' Like SetPageCategoryName, value must be a String or Nothing; anything else raises
    ''' InvalidCastException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPageName(ByVal page As Object, ByVal value As Object)
        ' Setting Name does not change which form field holds the page, so the same page getter
        ' keeps returning the page after a rename.
        CType(page, DevExpress.XtraBars.Ribbon.RibbonPage).Name = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Only the page's Visible flag changes; the page, its groups and the form field stay in place,
    ''' so passing True later shows the same page again.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetPageVisible(ByVal page As Object, ByVal value As Boolean)
        ' Pages use this Boolean Visible flag, while bar items use SetItemVisibility with a
        ' BarItemVisibility value. The two setters are not interchangeable, since each casts to
        ' its own type.
        CType(page, DevExpress.XtraBars.Ribbon.RibbonPage).Visible = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsLayoutRibbonPage2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsLayoutRibbonPage2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsLayoutAxesRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsLayoutAxesRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsLayoutLabelsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsLayoutLabelsRibbonPageGroup2
    End Function

    ''' <summary>
    ''' Where a getter sits among the others has no effect. Each reads its own field, so the order
    ''' in which getters are called never changes what they return.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem37(ByVal form As Object) As Object
        Return CType(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem37
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsLayoutAnalysisRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsLayoutAnalysisRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChartsFormatArrangeRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).ChartsFormatArrangeRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableToolsRibbonPageCategory2(ByVal form As Object) As Object
        Return CType(form, MainForm).TableToolsRibbonPageCategory2
    End Function

    ''' <summary>
    ''' Returns the category's own page collection. A page listed here belongs to that category,
    ''' which the matching getter above returns.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCategoryPages(ByVal category As Object) As Object
        ' For example, the category returned by GetTableToolsRibbonPageCategory2 passes this cast
        ' and yields that category's Pages. A RibbonPage passed here instead fails the cast.
        Return CType(category, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Pages
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableToolsDesignRibbonPage2(ByVal form As Object) As Object
        ' If this field holds a RibbonPage, it works like any other page: GetPageGroups,
        ' SetPageName and SetPageVisible accept it even when it belongs to a category.
        Return CType(form, MainForm).TableToolsDesignRibbonPage2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableToolsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).TableToolsRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTablePropertiesRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).TablePropertiesRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableStyleOptionsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).TableStyleOptionsRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetTableStylesRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).TableStylesRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDrawingToolsRibbonPageCategory2(ByVal form As Object) As Object
        ' As with the other category getters, this result fits SetPageCategoryName and
        ' GetCategoryPages, provided the field holds a RibbonPageCategory.
        Return CType(form, MainForm).DrawingToolsRibbonPageCategory2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDrawingFormatRibbonPage2(ByVal form As Object) As Object
        Return CType(form, MainForm).DrawingFormatRibbonPage2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetDrawingFormatArrangeRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).DrawingFormatArrangeRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPictureFormatRibbonPage2(ByVal form As Object) As Object
        Return CType(form, MainForm).PictureFormatRibbonPage2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPictureFormatArrangeRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PictureFormatArrangeRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableToolsRibbonPageCategory2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableToolsRibbonPageCategory2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeActiveFieldRibbonPageGroup2(ByVal form As Object) As Object
        ' The group getters that follow differ only in the field they read. They share no state,
        ' so changing one group through a setter leaves the others as they were.
        Return CType(form, MainForm).PivotTableAnalyzeActiveFieldRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeDataRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzeDataRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeCalculationsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzeCalculationsRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzePivotTableRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzePivotTableRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeGroupRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzeGroupRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeActionsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzeActionsRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableAnalyzeShowRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableAnalyzeShowRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableDesignLayoutRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableDesignLayoutRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableDesignPivotTableStylesRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableDesignPivotTableStylesRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetPivotTableDesignPivotTableStyleOptionsRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).PivotTableDesignPivotTableStyleOptionsRibbonPageGroup2
    End Function

    ''' <summary>
    ''' The cast requires a RibbonPageGroup; passing the page that holds the group raises
    ''' InvalidCastException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetGroupItemsLayout(ByVal group As Object, ByVal value As DevExpress.XtraBars.Ribbon.RibbonPageGroupItemsLayout)
        ' value is a RibbonPageGroupItemsLayout enum and is assigned unchanged. The call touches
        ' only this one group, so other groups on the same page keep their own layout.
        CType(group, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemsLayout = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetHomeRibbonPage2(ByVal form As Object) As Object
        ' For the page-group chain, this page getter supplies the page whose Groups are read. The
        ' group getters that follow supply the RibbonPageGroup objects to append.
        Return CType(form, MainForm).HomeRibbonPage2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCommonRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).CommonRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetFontRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).FontRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAlignmentRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).AlignmentRibbonPageGroup2
    End Function

    ''' <summary>
    ''' A reduce operation describes one step by which the ribbon shrinks a page when the window
    ''' becomes too narrow. This setter and the four that follow fill in one operation object;
    ''' AddReduceOperation then registers it on a page.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetReduceBehavior(ByVal operation As Object, ByVal value As DevExpress.XtraBars.Ribbon.ReduceOperationBehavior)
        ' ReduceOperationBehavior is a separate enum from the ReduceOperationType set by
        ' SetReduceOperationType. The two values go to different properties, Behavior and
        ' Operation, and each setter assigns only its own.
        CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation).Behavior = value
    End Sub

    ''' <summary>
    ''' value must be a RibbonPageGroup. Nothing passes the cast and leaves the operation with no
    ''' group.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetReduceGroup(ByVal operation As Object, ByVal value As Object)
        ' This method does not check that the group belongs to the page the operation will later
        ' be added to; any RibbonPageGroup is accepted here.
        CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation).Group = CType(value, DevExpress.XtraBars.Ribbon.RibbonPageGroup)
    End Sub

    ''' <summary>
    ''' ItemLinkIndex and ItemLinksCount together select a run of item links inside the operation's
    ''' Group. For example, index 2 with count 3 covers links 2, 3 and 4, counting from zero.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetReduceItemLinkIndex(ByVal operation As Object, ByVal value As Integer)
        ' The index is assigned as given. This method checks neither its sign nor whether it lies
        ' inside the group's item links, so it adds no range check of its own.
        CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation).ItemLinkIndex = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetReduceItemLinksCount(ByVal operation As Object, ByVal value As Integer)
        ' With ItemLinkIndex 2, a count of 1 selects link 2 alone, while a count of 3 stretches
        ' the run to link 4. As with the index, no limit is checked here.
        CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation).ItemLinksCount = value
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub SetReduceOperationType(ByVal operation As Object, ByVal value As DevExpress.XtraBars.Ribbon.ReduceOperationType)
        ' Operation is the name of the property that takes the ReduceOperationType value; the
        ' object being filled in is the one passed as operation.
        CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation).Operation = value
    End Sub

    ''' <summary>
    ''' The collection belongs to the page, so operations added to it affect only that page.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetReduceOperations(ByVal page As Object) As Object
        ' A typical sequence with a page and one prepared operation is ops =
        ' GetReduceOperations(page), then AddReduceOperation(ops, operation). Each call reads the
        ' page's ReduceOperations property anew, and this method adds nothing to it by itself.
        Return CType(page, DevExpress.XtraBars.Ribbon.RibbonPage).ReduceOperations
    End Function

    ''' <summary>
    ''' The operation object is passed to the collection's Add as it is; the Integer result is what
    ''' that Add returns.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function AddReduceOperation(ByVal operations As Object, ByVal operation As Object) As Integer
        ' Both arguments are cast here, operations to ReduceOperationCollection and operation to
        ' ReduceOperation. Passing the page instead of the result of GetReduceOperations, or
        ' swapping the two arguments, therefore raises InvalidCastException.
        Return CType(operations, DevExpress.XtraBars.Ribbon.ReduceOperationCollection).Add(CType(operation, DevExpress.XtraBars.Ribbon.ReduceOperation))
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetClipboardRibbonPageGroup2(ByVal form As Object) As Object
        ' The group getters at the end of the file work like the others. If their fields hold
        ' RibbonPageGroup objects, the results can go into AddPageGroups arrays, SetReduceGroup
        ' and SetGroupItemsLayout.
        Return CType(form, MainForm).ClipboardRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNumberRibbonPageGroup2(ByVal form As Object) As Object
        Return CType(form, MainForm).NumberRibbonPageGroup2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCellsRibbonPageGroup2(ByVal form As Object) As Object
        ' If this result is Nothing and is placed in a RibbonPageGroup() array for AddPageGroups,
        ' the array cast there still succeeds, because a Nothing element does not change the
        ' array's own type.
        Return CType(form, MainForm).CellsRibbonPageGroup2
    End Function
End Class
End Namespace
