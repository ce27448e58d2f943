' Builds ready-made element tables in a spreadsheet control from the Revit model. Each public
' method sets up a fresh ElementCollection and passes it to the private CreateSpecialList with a
' title from the resource strings. The collection is picked by built-in category, by element
' class, or by two flags plus a filter scope. Some methods also add an attribute filter or extra
' attribute columns. CreateSpecialList puts a Name column first, wraps the collection in a Table
' and registers it for the active worksheet. No state is kept between calls.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraSpreadsheet
Imports My.Resources
Namespace Wellalor.RevitAddin.Tables.Data
Public Class SpecialListFactory
#Region "View Template"

    ''' <summary>
    ''' Lists view templates: the OST_Views category is narrowed to views where the View property
    ''' named by categoryname_1562 equals True.
    ''' </summary>
    Public Shared Sub CreateSpecialistViewTemplates(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection

        ' The second argument is False here. The same category call takes True in the ...Types
        ' methods and False in the matching ...Instances methods.
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_Views, BuiltInCategory), False)
        ' CreateSpecialistViews builds the same filter against False. For a Boolean property, the
        ' two lists split the OST_Views category between them with no overlap.
        Dim onlyTemplates As AttributeFilter = AttributeFilter.Create(
            ClassProperty.Create(GetType(View), CategoryStrings.categoryname_1562, Nothing, False, AttributeSource.Element, Nothing),
            AttributeFilterType.Equal, True)
        SpecialListItems.AttributeFilters.Add(onlyTemplates)
        ' Attributes added to ExtraAvailableAttributes become table columns after Name, in this
        ' order, because CreateSpecialList copies them after its Name column.
        SpecialListItems.ExtraAvailableAttributes.AddRange(Data.SpecialListAttributes.GetAllViewBasicPropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1730)
    End Sub
    ''' <summary>
    ''' Lists views that are not templates. The filter and extra columns match
    ''' CreateSpecialViewTemplates and only the compared value differs.
    ''' </summary>
    Public Shared Sub CreateSpecialistViews(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        Dim Views As AttributeFilter
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_Views, BuiltInCategory), False)
        Views = AttributeFilter.Create(
            ClassProperty.Create(GetType(View), CategoryStrings.categoryname_1562, Nothing, False, AttributeSource.Element, Nothing),
            AttributeFilterType.Equal, False)
        SpecialListItems.AttributeFilters.Add(Views)
        SpecialListItems.ExtraAvailableAttributes.AddRange(Data.SpecialListAttributes.GetAllViewBasicPropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1800)
    End Sub
#End Region

    ''' <summary>
    ''' Materials are taken by category with no attribute filter, so every element in OST_Materials
    ''' is listed. The material property list supplies the extra columns.
    ''' </summary>
    Public Shared Sub CreateSpecialListMaterials(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_Materials, BuiltInCategory), False)
        SpecialListItems.ExtraAvailableAttributes.AddRange(Data.SpecialListAttributes.GetAllMaterialPropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1916)
    End Sub
    ''' <summary>
    ''' Sheets are taken by category with no filter. The sheet property list supplies the extra
    ''' columns.
    ''' </summary>
    Public Shared Sub CreateSpecialListSheets(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_Sheets, BuiltInCategory), False)
        SpecialListItems.ExtraAvailableAttributes.AddRange(Data.SpecialListAttributes.GetAllSheetPropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1866)
    End Sub
    ''' <summary>
    ''' Selects by element class instead of category. Nothing is added to ExtraAvailableAttributes,
    ''' so after Name the table has only what the collection already holds.
    ''' </summary>
    Public Shared Sub CreateSpecialListFillPatterns(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(GetType(FillPatternElement))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1731)
    End Sub
    Public Shared Sub CreateSpecialListLinePatterns(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(GetType(LinePatternElement))
        ' The title comes from the Labels resource instead of ElementListStrings.
        CreateSpecialList(SpecialListItems, SpreadSheet, Labels.LinePatterns)
    End Sub
    ''' <summary> The project and shared parameters of the model. </summary>
    Public Shared Sub CreateSpecialListParameters(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' Collects ParameterElement instances by class, with no filter and no extra columns added.
        SpecialListItems = ElementCollection.Create(GetType(ParameterElement))
        CreateSpecialList(SpecialListItems, SpreadSheet, Labels.Parameters)
    End Sub
    Public Shared Sub CreateSpecialListViewFilters(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' View filters are collected by their element class, FilterElement.
        SpecialListItems = ElementCollection.Create(GetType(FilterElement))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1666)
    End Sub
    Public Shared Sub CreateSpecialListViewFamilyTypes(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(GetType(ViewFamilyType))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1657)
    End Sub
    Public Shared Sub CreateSpecialListFamilies(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' The CType to Type only picks the Create overload that takes a class. The family property
        ' list adds the extra columns.
        SpecialListItems = ElementCollection.Create(CType(GetType(Family), Type))
        SpecialListItems.ExtraAvailableAttributes.AddRange(Data.SpecialListAttributes.GetAllFamilyPropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1733)
    End Sub
    Public Shared Sub CreateSpecialListGroups(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' Builds the same collection as CreateSLModelGroupTypes: OST_IOSModelGroups with True.
        ' Only the title differs.
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_IOSModelGroups, BuiltInCategory), True)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1853)
    End Sub
    Public Shared Sub CreateSpecialListGraphicsStyle(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(GetType(GraphicsStyle))
        ' Graphics styles get extra columns from the graphics style property list.
        SpecialListItems.ExtraAvailableAttributes.AddRange(SpecialListAttributes.GetAllGraphicsStylePropertiesList)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1750)
    End Sub
    ''' <summary>
    ''' OnlyActiveView changes both the title and the scope together, so the caption always matches
    ''' what was collected. For example, True gives elementlistname_1904_currentview with
    ''' FilterScope.CurrentView.
    ''' </summary>
    Public Shared Sub CreateSpecialistModelelements(ByVal SpreadSheet As SpreadsheetControl, ByVal RevitDBDocument As Document, ByVal OnlyActiveView As Boolean)
        Dim SpecialListItems As ElementCollection
        Dim DescriptionString As String
        Dim Filterscope As FilterScope
        DescriptionString = ElementListStrings.elementlistname_1904
        Filterscope = FilterScope.Project
        If OnlyActiveView Then
            DescriptionString = ElementListStrings.elementlistname_1904_currentview
            Filterscope = FilterScope.CurrentView
        End If
        ' The three scoped methods differ only in the first two flags: (True, False) here, (False,
        ' False) for all instance elements, and (False, True) for all type elements.
        SpecialListItems = ElementCollection.Create(True, False, Filterscope)
        CreateSpecialList(SpecialListItems, SpreadSheet, DescriptionString)
    End Sub
    ''' <summary>
    ''' Same title and scope switch as CreateSpecialistModelelements, using the 1686 strings and the
    ''' flag pair False, False.
    ''' </summary>
    Public Shared Sub CreateSpecialListAllInstanceElements(ByVal SpreadSheet As SpreadsheetControl, ByVal RevitDBDocument As Document, ByVal OnlyActiveView As Boolean)
        Dim SpecialListItems As ElementCollection
        Dim DescriptionString As String
        Dim Filterscope As FilterScope
        DescriptionString = ElementListStrings.elementlistname_1686
        Filterscope = FilterScope.Project
        If OnlyActiveView Then
            DescriptionString = ElementListStrings.elementlistname_1686_currentview
            Filterscope = FilterScope.CurrentView
        End If
        ' Both flags are False, in contrast to the model element list (True, False) and the type
        ' list (False, True).
        SpecialListItems = ElementCollection.Create(False, False, Filterscope)
        CreateSpecialList(SpecialListItems, SpreadSheet, DescriptionString)
    End Sub

    ''' <summary>
    ''' Same switch again, using the 1685 strings and the flag pair False, True.
    ''' </summary>
    Public Shared Sub CreateSpecialListAllTypeElements(ByVal SpreadSheet As SpreadsheetControl, ByVal RevitDBDocument As Document, ByVal OnlyActiveView As Boolean)
        Dim SpecialListItems As ElementCollection
        Dim DescriptionString As String
        Dim Filterscope As FilterScope

        DescriptionString = ElementListStrings.elementlistname_1685
        Filterscope = FilterScope.Project
        If OnlyActiveView Then
            DescriptionString = ElementListStrings.elementlistname_1685_currentview
            Filterscope = FilterScope.CurrentView
        End If
        ' The second flag is True only in this scoped method.
        SpecialListItems = ElementCollection.Create(False, True, Filterscope)
        CreateSpecialList(SpecialListItems, SpreadSheet, DescriptionString)
    End Sub

    Public Shared Sub CreateSpecialListIndependentTags(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' Collected by class only, so the scope is whatever ElementCollection.Create(Type) uses by
        ' default.
        SpecialListItems = ElementCollection.Create(GetType(IndependentTag))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1765)
    End Sub
    Public Shared Sub CreateSpecialListTextNoteTypes(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(GetType(TextNoteType))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1847)
    End Sub
    ''' <summary>
    ''' Detail groups use the same category with False here and True in CreateSLDetailGroupTypes.
    ''' </summary>
    Public Shared Sub CreateSLDetailGroupInstances(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_IOSDetailGroups, BuiltInCategory), False)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1725)
    End Sub
    Public Shared Sub CreateSLDetailGroupTypes(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_IOSDetailGroups, BuiltInCategory), True)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1727)
    End Sub
    ''' <summary>
    ''' Model groups follow the same False/True pattern as the detail group pair above.
    ''' </summary>
    Public Shared Sub CreateSLModelGroupInstances(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_IOSModelGroups, BuiltInCategory), False)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1852)
    End Sub
    Public Shared Sub CreateSLModelGroupTypes(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        SpecialListItems = ElementCollection.Create(CType(BuiltInCategory.OST_IOSModelGroups, BuiltInCategory), True)
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1743)
    End Sub
    Public Shared Sub CreateSpecialListDimensionTypes(ByVal SpreadSheet As SpreadsheetControl)
        Dim SpecialListItems As ElementCollection
        ' Dimension types are collected by class with no extra columns added.
        SpecialListItems = ElementCollection.Create(GetType(DimensionType))
        CreateSpecialList(SpecialListItems, SpreadSheet, ElementListStrings.elementlistname_1773)
    End Sub
    ''' <summary>
    ''' Puts the list on the active sheet as a table titled with the list's name: the element name,
    ''' then the list's extra columns.
    ''' </summary>
    Private Shared Sub CreateSpecialList(ByVal SpecialListItems As ElementCollection, ByVal SpreadSheet As SpreadsheetControl, ByVal title As String)
        ' Name is always the first column, read from Element through a ClassProperty, whatever the
        ' collection holds.
        Dim attributes As New List(Of ObjectAttribute) From {ClassProperty.Create(GetType(Element), "Name", Nothing, False, AttributeSource.Element, Nothing)}
        ' The collection's extra attributes follow Name in their stored order. An empty list
        ' leaves a table with the Name column alone.
        attributes.AddRange(SpecialListItems.ExtraAvailableAttributes)
        Dim table As New Table(attributes, SpecialListItems, False)
        table.Caption = title
        ' The table goes to whichever worksheet is active when this runs, so callers must activate
        ' the target sheet first.
        WorkbookData.WorkbookDataStore.AddTable(SpreadSheet.ActiveWorksheet, table)
    End Sub
End Class
End Namespace
