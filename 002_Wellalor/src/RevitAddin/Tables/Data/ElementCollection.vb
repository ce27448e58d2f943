' Serves the platform's elements as table rows and describes the columns those rows can show. The
' Create factory overloads set up an instance in one of several ways: with an ElementFilterData, a
' fixed element list, a creation category or a key schedule. GetData then collects elements
' through the filter and keeps those that every AttributeFilter accepts. It caches them so that
' GetObjectByKey can find rows by UniqueId. LookupAvailableAttributes samples one element per
' category or class and asks GetAvailableAttributes for that element's own parameters,
' related-element parameters, project parameters and schedule-field parameters, caching the
' results per category in MyRegistry. Where the model has no sample element, temporary elements
' and schedules are made inside transactions that are rolled back, and AddNew routes rows to
' category-specific creators that validate required values through GetAttributeData.
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture


Namespace Wellalor.RevitAddin.Tables.Data

    Partial Public Class ElementCollection
        Inherits Datasource

        '=========================================================================================================================================
        '==================================================    FIELDS & PROPERTIES   =============================================================
        '=========================================================================================================================================
#Region "Fields & Properties"

        ''' <summary>
        ''' List of filtered elements
        ''' </summary>
        Private _filteredElements As List(Of Element) = Nothing

        ''' <summary>
        ''' List of elements as datasource
        ''' </summary>
        Private _datasource As List(Of Element) = Nothing

        ''' <summary>
        ''' Category used to create new elements
        ''' </summary>
        Public Property CreationCategory() As BuiltInCategory = BuiltInCategory.INVALID

        ''' <summary>
        ''' filter element parameters
        ''' </summary>
        Public Property FilterData() As ElementFilterData = Nothing

        ''' <summary>
        ''' Determine Key Schedule
        ''' </summary>
        Public Property IsKeySchedule() As Boolean = False

        ''' <summary>
        ''' Key parameter name
        ''' </summary>
        Public Property KeyScheduleParameterName() As String

#End Region


        '=========================================================================================================================================
        '==================================================    METHODS   =========================================================================
        '=========================================================================================================================================
#Region "Methods"

        ''' <summary>
        ''' Returns Nothing only when all three conditions hold: the collection is not a key
        ''' schedule, it has no CreationCategory, and AllowNew is off. Any one of them lets the row
        ''' through to CreateElement. So with AllowNew on but CreationCategory still INVALID,
        ''' CreateElement raises InvalidOperationException instead of this method returning Nothing.
        ''' </summary>
        Public Overrides Function AddNew(datalist As List(Of ObjectAttributeData)) As Object

            If Not Me.IsKeySchedule AndAlso
               CreationCategory = BuiltInCategory.INVALID AndAlso
               Not AllowNew Then

                Return Nothing

            End If

            ' New elements always go into the active document. An empty or Nothing datalist makes
            ' CreateElement return Nothing.
            Return CreateElement(MyRegistry.ActiveUIDocument.Document, datalist)

        End Function

        ''' <summary>
        ''' Rebuilds the rows on every call when FilterData is set, while a collection made from a
        ''' fixed list keeps that list. The rows are also kept in _datasource, which GetObjectByKey
        ''' and LookupAvailableAttributes read afterwards.
        ''' </summary>
        Public Overrides Function GetData() As List(Of Object)

            If FilterData IsNot Nothing Then
                ' For a key schedule, the view named by FilterData.ViewUniqueID must still exist
                ' in the active document. Otherwise GetData throws InvalidOperationException
                ' before collecting anything.
                If Me.IsKeySchedule AndAlso
                   MyRegistry.ActiveUIDocument.Document.GetElement(FilterData.ViewUniqueID) Is Nothing Then
                    Throw New InvalidOperationException("")
                End If

                _filteredElements = FilterData.GetElements(MyRegistry.ActiveUIDocument).ToList()
            End If


            ' Nothing, not an empty list, is returned when neither FilterData nor an element list
            ' was ever given, as with collections from CreateOnlyForNewElements.
            If _filteredElements Is Nothing Then Return Nothing

            ' Without attribute filters, _datasource is the same list instance as
            ' _filteredElements, not a copy.
            _datasource = _filteredElements


            ' An element stays only if every AttributeFilter accepts it, and All stops at the
            ' first filter that rejects it. Example: with filters A and B, an element that A
            ' accepts but B rejects is dropped.
            If AttributeFilters.Count > 0 Then

                _datasource = _filteredElements.Where(
                                                       Function(it As Element) _
                                                           AttributeFilters.All(
                                                               Function(it2 As AttributeFilter) _
                                                                   it2.Filter(it))).ToList()

            End If

            ' The caller gets a new list of Object, so adding or removing entries in it leaves
            ' _datasource unchanged.
            Return _datasource.Cast(Of Object)().ToList()

        End Function

        ''' <summary>
        ''' Row identity is Element.UniqueId, the same string that GetObjectByKey compares keys
        ''' against.
        ''' </summary>
        Public Overrides Function GetKeyAttribute() As ObjectAttribute

            Return ClassProperty.Create(GetType(Element), "UniqueId", Nothing, False, AttributeSource.Element, Nothing)
        End Function

        Public Overrides Function GetObjectByKey(key As String) As Object

            ' Nothing or an empty key never matches a row.
            If String.IsNullOrEmpty(key) Then
                Return Nothing
            End If

            ' Before the first GetData, or when GetData returned Nothing, any element of the
            ' active document is found by UniqueId, even one outside this collection.
            If _datasource Is Nothing Then
                Return MyRegistry.ActiveUIDocument.Document.GetElement(key)
            End If

            ' After GetData, only the cached rows are searched. Elements deleted since then fail
            ' IsValidObject and are skipped, so their key yields Nothing.
            Return _datasource.FirstOrDefault(Function(it As Element) it.IsValidObject AndAlso it.UniqueId = key)

        End Function

        Public Overrides Function Remove(obj As Object) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' The given list serves as both the filtered and the displayed rows. No FilterData is set,
        ''' so GetData never refreshes it.
        ''' </summary>
        ''' <summary> An empty collection; its FilterData decides what GetData collects. </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The caller's list is held by reference as both lists. GetData with attribute filters
        ''' later replaces only _datasource, never _filteredElements.
        ''' </summary>
        Protected Sub New(elements As List(Of Element))

            _filteredElements = elements
            _datasource = _filteredElements
        End Sub

        ''' <summary>
        ''' Goes through the list overload, so the single category also becomes the
        ''' CreationCategory.
        ''' </summary>
        Public Shared Function Create(category As BuiltInCategory, isElementType As Boolean) As ElementCollection

            Dim categories As New List(Of BuiltInCategory)
            categories.Add(category)

            Return Create(categories, isElementType)

        End Function

        ''' <summary>
        ''' Builds a filter-driven collection and names it after its category when it has exactly
        ''' one.
        ''' </summary>
        Public Shared Function Create(categories As List(Of BuiltInCategory), isElementType As Boolean) As ElementCollection
            Dim elemCol As New ElementCollection()


            ' With no categories, the collection falls back to every FamilyInstance. No
            ' CreationCategory is set, so AddNew returns Nothing unless AllowNew is turned on
            ' later.
            If categories Is Nothing OrElse categories.Count = 0 Then
                elemCol.FilterData = New ElementFilterData(GetType(FamilyInstance))

            Else
                elemCol.FilterData = New ElementFilterData(categories, isElementType)
                ' Only a single category determines what a new row should be, so CreationCategory
                ' stays INVALID for two or more categories.
                If categories.Count = 1 Then
                    elemCol.CreationCategory = categories(0)
                End If
            End If

            ' The label comes from the category only when there is exactly one. Otherwise the name
            ' starts empty, so two categories with isElementType True give the name " Type" with a
            ' leading space.
            Dim name As String = If(categories IsNot Nothing AndAlso categories.Count = 1, LabelHelper.GetLabelFor(categories.First()), String.Empty)
            If isElementType Then
                name = String.Format("{0} Type", name)
            End If

            elemCol.Name = name

            Return elemCol

        End Function

        ''' <summary>
        ''' Class-based collections get neither a name nor a CreationCategory.
        ''' </summary>
        Public Shared Function Create(type As Type) As ElementCollection
            Dim elemCol As New ElementCollection()
            elemCol.FilterData = New ElementFilterData(type)
            Return elemCol

        End Function

        ''' <summary>
        ''' Nothing raises ArgumentNullException. An empty list is accepted and gives a collection
        ''' whose GetData returns an empty list rather than Nothing.
        ''' </summary>
        Public Shared Function Create(elemlist As List(Of Element)) As ElementCollection
            If elemlist Is Nothing Then Throw New ArgumentNullException()
            Dim elemCol As New ElementCollection(elemlist)
            Return elemCol

        End Function

        ''' <summary>
        ''' All three settings go into the filter; the collection gets no name and no
        ''' CreationCategory.
        ''' </summary>
        Public Shared Function Create(onlyModelElement As Boolean, isElemetType As Boolean, scope As FilterScope) As ElementCollection
            Dim elemCol As New ElementCollection()
            elemCol.FilterData = New ElementFilterData(onlyModelElement, isElemetType, scope)
            Return elemCol

        End Function

        Public Shared Function Create(vs As ViewSchedule) As ElementCollection
            Dim boCol As ElementCollection

            ' A Nothing schedule raises ArgumentNullException and a schedule whose definition is
            ' not a key schedule raises InvalidArgumentException, so only key schedules produce a
            ' collection.
            If vs Is Nothing Then
                Throw New ArgumentNullException()
            ElseIf Not vs.Definition.IsKeySchedule Then
                Throw New InvalidArgumentException("Schedule is key schedule")
            Else
                boCol = New ElementCollection()
                ' The schedule's category id is cast straight to BuiltInCategory, whose values are
                ' the integer ids of built-in categories.
                boCol.CreationCategory = CType(vs.Definition.CategoryId.IntegerValue, BuiltInCategory)
                boCol.FilterData = New ElementFilterData(vs)
                ' IsKeySchedule makes GetData check that the view still exists. It also makes
                ' CreateElement add schedule rows instead of creating elements by category.
                boCol.IsKeySchedule = True
                boCol.KeyScheduleParameterName = vs.KeyScheduleParameterName


            End If

            Return boCol

        End Function

        ''' <summary>
        ''' Neither FilterData nor a list is set, so GetData returns Nothing. The collection serves
        ''' only AddNew, and LookupAvailableAttributes describes its columns from the category
        ''' alone.
        ''' </summary>
        Public Shared Function CreateOnlyForNewElements(category As BuiltInCategory) As ElementCollection

            Dim elemCol As New ElementCollection()
            elemCol.CreationCategory = category
            elemCol.AllowNew = True

            Return elemCol

        End Function

        ''' <summary>
        ''' Chooses how to find columns from how the collection was built. A fixed list is sampled
        ''' element by element, and a creation-only collection is sampled by category. A
        ''' filter-driven collection unions the lookups for each of its categories and classes.
        ''' </summary>
        Protected Overrides Function LookupAvailableAttributes() As List(Of ObjectAttribute)

            Dim doc As Document = MyRegistry.ActiveUIDocument.Document
            Dim result As List(Of ObjectAttribute) = New List(Of ObjectAttribute)()

            If FilterData Is Nothing Then
                If CreationCategory = BuiltInCategory.INVALID Then

                    ' A fixed list with no creation category and no elements has nothing to
                    ' sample, so the result stays empty.
                    If _filteredElements IsNot Nothing AndAlso
                      _filteredElements.Count > 0 Then


                        Dim col As IEnumerable(Of ObjectAttribute) = New List(Of ObjectAttribute)()
                        ' One representative per category id is enough, because
                        ' GetAvailableAttributes caches per category anyway. Example: ten walls
                        ' and three doors give two sample elements.
                        Dim elems As List(Of Element) = _filteredElements.Where(Function(it As Element) it.Category IsNot Nothing) _
                                                                                                            .GroupBy(Function(it As Element) it.Category.Id.IntegerValue) _
                                                                                                            .Select(Function(it As IGrouping(Of Integer, Element)) it.First()).ToList()

                        ' Uncategorized elements are never cached per category, so one of them is
                        ' sampled separately. Only the first is used, and it is taken from
                        ' _datasource, which attribute filters may have narrowed.
                        Dim tempElem As Element = _datasource.Where(
                                                                     Function(e As Element) _
                                                                         e.Category Is Nothing).FirstOrDefault()
                        If tempElem IsNot Nothing Then elems.Add(tempElem)

                        For Each item As Element In elems
                            ' Union drops attributes that compare equal, so a column shared by
                            ' several categories appears once. The chain is only evaluated by
                            ' ToList below.
                            col = col.Union(GetAvailableAttributes(item, AttributeSource.Element, True))
                        Next

                        result = col.ToList()
                    End If
                Else

                    result = ElementCollection.LookupAvailableAttributes(doc, CreationCategory, False, True)

                    ' Creation attributes are forced into the list even when the sample element
                    ' does not expose them. A match found through Equals is marked IsRequired, and
                    ' a missing one is appended, so the values that CreateElement validates are
                    ' always offered as columns.
                    For Each objAttr As ObjectAttribute In ElementCollection.GetCreatingAttributes(CreationCategory)
                        Dim temp = result.FirstOrDefault(Function(it As ObjectAttribute) it.Equals(objAttr))
                        If temp IsNot Nothing Then
                            temp.IsRequired = True
                        Else
                            result.Add(objAttr)
                        End If
                    Next
                End If

            Else

                Dim attrCol As IEnumerable(Of ObjectAttribute) = New List(Of ObjectAttribute)()

                ' Each category uses the filter's own IsElementType, so a type filter gets type
                ' columns.
                For Each cat As BuiltInCategory In FilterData.Categories
                    attrCol = attrCol.Union(ElementCollection.LookupAvailableAttributes(doc, cat, FilterData.IsElementType, True))
                Next

                ' A class lookup throws InvalidOperationException when the document holds no
                ' element of that class, and the exception is not caught here.
                For Each cls As Type In FilterData.Classes
                    attrCol = attrCol.Union(ElementCollection.LookupAvailableAttributes(doc, cls, True))
                Next

                ' Count() forces the whole union chain to run. When the categories and classes
                ' yield nothing, the first element the filter actually returns is sampled instead;
                ' if the filter returns none, the result is empty.
                If attrCol.Count() = 0 Then
                    Dim tmpElem As Element = FilterData.GetElements(MyRegistry.ActiveUIDocument).FirstOrDefault()
                    If tmpElem IsNot Nothing Then
                        attrCol = GetAvailableAttributes(tmpElem, AttributeSource.Element, True)
                    End If

                End If

                result = attrCol.ToList()
            End If

            Return result

        End Function

        ''' <summary>
        ''' Results are cached per category, separately for types and instances. The first element
        ''' seen for a category decides which parameters every later element of that category gets.
        ''' Each call hands out copies of the cached attributes with its own Source and IsRequired,
        ''' so one lookup does not change the attributes that another table holds.
        ''' </summary>
        Public Shared Function GetAvailableAttributes(elem As Element, source As AttributeSource, includeAllSources As Boolean) As List(Of ObjectAttribute)

            ' Builds the list in a fixed order: first the element's own parameters, then, when
            ' includeAllSources is True, ids, tag properties and attributes of related elements.
            ' Related elements are looked up with includeAllSources False, so the recursion goes
            ' only one level deep.
            Dim result As New List(Of ObjectAttribute)()
            Dim doc = elem.Document


            '-----------------------------------------------------------------------------------------------------------------------------------------
            '---------------------------------------------    CATEGORY SPECIFIC PARAMETER   ------------------------------------------------------
            If elem.Category IsNot Nothing Then

                ' The category id doubles as the cache key. Type elements and instances use
                ' separate dictionaries because they expose different parameters.
                Dim bic = CType(elem.Category.Id.IntegerValue, BuiltInCategory)

                If TypeOf elem Is ElementType AndAlso
                   MyRegistry.AvailableTypeAttributePerCategory.ContainsKey(bic) Then

                    result.AddRange(MyRegistry.AvailableTypeAttributePerCategory(bic).Select(Function(it As ObjectAttribute) DirectCast(it.Clone(), ObjectAttribute)))

                ElseIf Not TypeOf elem Is ElementType AndAlso
                  MyRegistry.AvailableAttributePerCategory.ContainsKey(bic) Then

                    result.AddRange(MyRegistry.AvailableAttributePerCategory(bic).Select(Function(it As ObjectAttribute) DirectCast(it.Clone(), ObjectAttribute)))

                End If

                ' A non-empty list here means a cache hit. The copies still carry whatever Source
                ' the first lookup used, so they are stamped with the caller's source and marked
                ' as not required.
                If result.Count > 0 Then
                    result.ForEach(Sub(it As ObjectAttribute)
                                       it.Source = source
                                       it.IsRequired = False
                                   End Sub)
                Else
                    ' On a miss, the parameters are read from this element and stored under bic
                    ' for later lookups of the same category.
                    result.AddRange(GetAvailableParameter(elem, source))
                    ' Cached as a copy: the related elements' attributes added below are not its own.
                    If TypeOf elem Is ElementType Then
                        MyRegistry.AvailableTypeAttributePerCategory.Add(bic, result.ToList())
                    Else
                        MyRegistry.AvailableAttributePerCategory.Add(bic, result.ToList())
                    End If
                End If
            Else

                ' Elements without a category are read on every call and never cached.
                result.AddRange(GetAvailableParameter(elem, source))
            End If

            '-----------------------------------------------------------------------------------------------------------------------------------------
            '---------------------------------------------    PARAMETER OF RELATED ELEMENT    ----------------------------------------------------

            If includeAllSources Then

                ' Id and UniqueId are offered only for the top-level element, since nested lookups
                ' pass includeAllSources False.
                result.Add(ClassProperty.Create(GetType(Element), "Id", "Element Id", True, source, Nothing))
                result.Add(ClassProperty.Create(GetType(Element), "UniqueId", "Unique Id", True, source, Nothing))

                ' Only tag elements add properties here; every other element adds an empty list.
                result.AddRange(GetAvailableIndependentTagAttribute(elem, source))

                '-------------------------------------------------------------------------       LEVEL       -------------------------------------------
                Dim level As Element = elem.Document.GetElement(elem.LevelId)
                ' The level's attributes appear under BaseLevel and its type's under
                ' BaseLevelType. An element whose level cannot be found adds neither set.
                If level IsNot Nothing Then
                    result.AddRange(GetAvailableAttributes(level, AttributeSource.BaseLevel, False))
                    result.AddRange(GetAvailableAttributes(elem.Document.GetElement(level.GetTypeId()), AttributeSource.BaseLevelType, False))
                End If

                '-------------------------------------------------------------------------     PARENT ELEMENT (TYPE)   ----------------------------------
                Dim elemType As Element = elem.Document.GetElement(elem.GetTypeId())

                If Not elemType Is Nothing Then
                    ' The element's type contributes its attributes as TypeElement columns.
                    result.AddRange(GetAvailableAttributes(elemType, AttributeSource.TypeElement, False))
                End If

                '-------------------------------------------------------------------------     TITLEBLOCK   ----------------------------------------------
                If TypeOf elem Is ViewSheet Then
                    ' A sheet also exposes its title block and that title block's type, each under
                    ' its own source. This keeps columns for the same parameter apart.
                    Dim tb As Element = CType(elem, ViewSheet).GetTitleBlock()

                    If tb IsNot Nothing Then

                        result.AddRange(GetAvailableAttributes(tb, AttributeSource.TitleBlock, False))
                        result.AddRange(GetAvailableAttributes(elem.Document.GetElement(tb.GetTypeId()), AttributeSource.TitleBlockType, False))
                    End If

                End If

                '-------------------------------------------------------------------------     ROOM TAG PARAMETER  ------------------------------------ 
                If elem.GetType().GetProperty("RoomNumber") IsNot Nothing Then
                    ' Any element class with a RoomNumber property is detected by reflection. It
                    ' then receives the instance and type attributes of the four listed host
                    ' categories.
                    Dim lstBicHostCat As New List(Of BuiltInCategory)
                    lstBicHostCat.Add(CType(-2000011, BuiltInCategory))
                    lstBicHostCat.Add(CType(-2000038, BuiltInCategory))
                    lstBicHostCat.Add(CType(-2000032, BuiltInCategory))
                    lstBicHostCat.Add(CType(-2000035, BuiltInCategory))

                    'Get the parameters of the respecting Object
                    Dim lstBicHostAttr As New List(Of ObjectAttribute)

                    For Each bicItem As BuiltInCategory In lstBicHostCat

                        ' includeAllSources False limits these lookups to each category's own
                        ' parameters.
                        Dim lstParaAttr As List(Of ObjectAttribute) = ElementCollection.LookupAvailableAttributes(elem.Document, bicItem, False, False)
                        lstParaAttr.ForEach(Sub(it As ObjectAttribute)
                                                it.Source = AttributeSource.HostElement
                                            End Sub)

                        Dim lstTypeParaAttr As List(Of ObjectAttribute) =
                            ElementCollection.LookupAvailableAttributes(
                                elem.Document, bicItem, True, False)
                        lstTypeParaAttr.ForEach(Sub(it As ObjectAttribute)
                                                    it.Source = AttributeSource.HostType
                                                End Sub)

                        lstParaAttr.AddRange(lstTypeParaAttr)

                        ' Attributes that are equal across the host categories are kept once. The
                        ' first category in the list wins, together with the source stamped on it.
                        For Each item As ObjectAttribute In lstParaAttr
                            Dim temp = lstBicHostAttr.FirstOrDefault(Function(it As ObjectAttribute) it.Equals(item))
                            If temp Is Nothing Then
                                lstBicHostAttr.Add(item)
                            End If
                        Next
                    Next

                    result.AddRange(lstBicHostAttr)
                End If
                '-------------------------------------------------------------------------     PROJECT INSTANCE  ---------------------------------------
                If Not elem.Document.ProjectInformation Is Nothing Then
                    ' Project information is offered for every top-level element, under the
                    ' ProjectInfo source.
                    result.AddRange(GetAvailableAttributes(elem.Document.ProjectInformation, AttributeSource.ProjectInfo, False))
                End If

                '-------------------------------------------------------------------------     ANALYTICAL MODEL PARAMETER  -----------------------------  
                If Not elem.Category Is Nothing Then
                    Dim analyticalModel As Autodesk.Revit.DB.Structure.AnalyticalModel = elem.GetAnalyticalModel()
                    ' An element without an analytical model of its own borrows one from the first
                    ' element of its category that has one. This happens only when the category is
                    ' in Constants.CategoriesWithAnalyticalModel, so Analytical columns appear
                    ' even for elements lacking a model.
                    If analyticalModel Is Nothing And Constants.CategoriesWithAnalyticalModel.Contains(
                                                        CType(elem.Category.Id.IntegerValue, BuiltInCategory)) Then

                        Dim hostElem As Element = elem.Document.GetElementsOfCategory(CType(elem.Category.Id.IntegerValue, BuiltInCategory), True) _
                                                                  .FirstOrDefault(Function(it As Element) it.GetAnalyticalModel() IsNot Nothing)

                        If Not hostElem Is Nothing Then
                            analyticalModel = hostElem.GetAnalyticalModel()

                        End If
                    End If


                    If Not analyticalModel Is Nothing Then
                        result.AddRange(GetAvailableAttributes(analyticalModel, AttributeSource.Analytical, False))
                    End If

                End If

                '-------------------------------------------------------------------------     ROOM PARAMETER   ----------------------------------------
                Dim withToRoomTag As Boolean = elem.GetType().GetProperty("ToRoom") IsNot Nothing
                ' These flags come from reflection on the element's runtime class, so it is the
                ' presence of the property, not its value, that adds the room columns.
                Dim withFromRoomTag As Boolean = elem.GetType().GetProperty("FromRoom") IsNot Nothing
                Dim withSpaceTag As Boolean = elem.GetType().GetProperty("Space") IsNot Nothing

                If (withToRoomTag OrElse withFromRoomTag OrElse withSpaceTag) Then

                    ' Room attributes are looked up once. Each set below is cloned so that the
                    ' sets can carry different sources without sharing attribute objects.
                    Dim typeRoom As List(Of ObjectAttribute) = ElementCollection.LookupAvailableAttributes(elem.Document, BuiltInCategory.OST_Rooms, False, False)

                    If withToRoomTag Then
                        Dim roomAttr As List(Of ObjectAttribute) = New List(Of ObjectAttribute)(typeRoom.[Select](Function(it As ObjectAttribute) DirectCast(it.Clone(), ObjectAttribute)))

                        roomAttr.ForEach(Sub(it As ObjectAttribute) it.Source = AttributeSource.Room)
                        result.AddRange(roomAttr)
                    End If

                    If withFromRoomTag Then
                        Dim fromRoomAttr As List(Of ObjectAttribute) = New List(Of ObjectAttribute)(typeRoom.[Select](Function(it As ObjectAttribute) DirectCast(it.Clone(), ObjectAttribute)))
                        fromRoomAttr.ForEach(Sub(it As ObjectAttribute) it.Source = AttributeSource.FromRoom)
                        result.AddRange(fromRoomAttr)
                    End If


                    If withSpaceTag Then

                        Dim toRoomAttr As List(Of ObjectAttribute) = New List(Of ObjectAttribute)(typeRoom.Select(Function(it As ObjectAttribute) DirectCast(it.Clone(), ObjectAttribute)))
                        toRoomAttr.ForEach(Sub(it As ObjectAttribute) it.Source = AttributeSource.ToRoom)
                        result.AddRange(toRoomAttr)
                    End If

                End If

            End If

            Return result


        End Function

        ''' <summary>
        ''' Collects the built-in parameters the element actually has, then bound project and shared
        ''' parameters and key schedule parameters. It finishes with special parameters and a
        ''' ParameterBinding property.
        ''' </summary>
        Private Shared Function GetAvailableParameter(elem As Element, source As AttributeSource) As List(Of ObjectAttribute)

            '---------------------------------------------------------------------------------------------------------------------------------------  
            '---------------------------------------     BUILDIN PARAMETER (PARAMETER OF PARENT AND INSTANCE)   -------------------------------------------------------

            Dim result As New List(Of ObjectAttribute)()


            ' Distinct works on names only. Enum aliases that share a value parse to the same bip,
            ' which the duplicate check below filters out.
            For Each pn As String In System.Enum.GetNames(GetType(BuiltInParameter)).Distinct()
                Dim bip As BuiltInParameter = CType(System.Enum.Parse(GetType(BuiltInParameter), pn), BuiltInParameter)

                ' Types and instances skip different sets of built-in parameters, taken from
                ' Constants.
                If TypeOf elem Is ElementType Then
                    If Constants.IgnoredBuiltinParametersForType.Contains(bip) Then
                        Continue For
                    End If
                ElseIf Constants.IgnoredBuiltinParametersForInstanz.Contains(bip) Then
                    Continue For
                End If

                ' Parameter(bip) gives Nothing for parameters the element lacks, and those are
                ' skipped.
                Dim paraElem As Parameter = elem.Parameter(bip)


                ' Keeps one attribute per BuiltInParameter value, scanning result linearly for
                ' every enum name.
                If paraElem IsNot Nothing AndAlso result.FirstOrDefault(
                                                   Function(it As ObjectAttribute) _
                                                       TypeOf it Is InternParameter AndAlso
                                                       CType(it, InternParameter).BuiltinParameter = bip) Is Nothing Then
                    result.Add(ElementParameter.CreateParameter(paraElem, source))
                End If

            Next

            'EXCEPTION
            If elem.Category IsNot Nothing AndAlso
               elem.Category.Id.IntegerValue = -2000279 Then

                ' Elements of category -2000279 always get these two attributes with source
                ' Element, whatever source was passed in and whether or not the element reports
                ' them.
                result.Add(InternParameter.Create(CType(-1005113, BuiltInParameter), ParameterType.YesNo, AttributeSource.Element, False))
                result.Add(InternParameter.Create(CType(-1012202, BuiltInParameter), ParameterType.Text, AttributeSource.Element, False))

            End If

            '-------------------------------------------------------------------------------------------------------------------------------------------  
            '---------------------------------------     PROJECT PARAMETER (CATEGORY DEPENDENT TYPE/INSTANCE PARAMETER)   --------------------------------------

            If Not elem.Category Is Nothing Then

                ' isType decides which bindings count; GetProjectParaAttribute checks it against
                ' the binding kind.
                Dim isType As Boolean = TypeOf elem Is ElementType

                For Each pp As ParameterElement In MyRegistry.ProjectParameterElements

                    Dim projectParaAttr As ElementParameter = GetProjectParaAttribute(pp, elem.Category, isType, source)

                    If Not projectParaAttr Is Nothing Then
                        result.Add(projectParaAttr)
                    End If

                Next

                ' Shared parameter elements go through the same binding check and come back as
                ' SharedParameter attributes.
                For Each sp As SharedParameterElement In MyRegistry.SharedParameterElements

                    Dim spaAttr As ElementParameter = GetProjectParaAttribute(sp, elem.Category, isType, source)

                    If Not spaAttr Is Nothing Then
                        result.Add(spaAttr)
                    End If
                Next

                '-----------------------------------------------------------------------------------------------------------------------------
                '-----------------------    SCHEDULEFIELD PARAMETER SHORTCUT --------------------------------------------------------------
                For Each vs As ViewSchedule In elem.Document.GetElements(Of ViewSchedule)().Where(
                                                    Function(it As ViewSchedule) _
                                                                      it.Definition.IsKeySchedule AndAlso
                                                                      it.Definition.CategoryId = elem.Category.Id)

                    ' Runs for each key schedule on the element's category. Among the element's
                    ' parameters named after that schedule's key parameter, the first one whose
                    ' definition type is Invalid becomes a ProjectParameter column.
                    Dim bip As Parameter = elem.GetParameters(
                                                         vs.KeyScheduleParameterName) _
                                                     .FirstOrDefault(
                                                         Function(it As Parameter) _
                                                             it.Definition.ParameterType = ParameterType.Invalid)

                    If bip IsNot Nothing Then
                        result.Add(ProjectParameter.Create(bip.Definition, source))
                    End If
                Next

            End If
            '-------------------------------------------------------------------------------------------------------------------------------------------  
            '---------------------------------------     SPECIAL PARAMETER (REVIT OWN HOST GEOMETRY PARAMETER)   -----------------------------------------------

            Dim sources As New List(Of AttributeSource)
            ' Special parameters apply only to the element itself, its host and its type; other
            ' sources skip them.
            sources.Add(AttributeSource.Element)
            sources.Add(AttributeSource.HostElement)
            sources.Add(AttributeSource.TypeElement)

            If sources.Contains(source) Then

                For Each sp As SpecialParameterType In System.Enum.GetValues(GetType(SpecialParameterType))
                    Dim specialAttr As SpecialParameter = SpecialParameter.Create(sp, source)

                    ' Count is offered only for the element itself and bypasses VisibleForElement.
                    ' Every other special parameter is added only where VisibleForElement accepts
                    ' the element.
                    If sp = SpecialParameterType.Count Then
                        If source = AttributeSource.Element Then
                            result.Add(specialAttr)
                        End If

                    ElseIf specialAttr.VisibleForElement(elem) Then
                        result.Add(specialAttr)
                    End If
                Next
            End If

            ' ParameterBinding is appended on every call, including nested related-element
            ' lookups, each time with that call's source.
            result.Add(ClassProperty.Create(GetType(Element), "ParameterBinding", "Parameter Bindings", True, source, Nothing))

            Return result

        End Function

        ''' <summary>
        ''' Adds class properties for tags: five for IndependentTag, Name for any SpatialElementTag,
        ''' and STArea on top of that for RoomTag. Other elements get an empty list.
        ''' </summary>
        Private Shared Function GetAvailableIndependentTagAttribute(ByVal elem As Element, ByVal source As AttributeSource) As List(Of ObjectAttribute)
            Dim result As New List(Of ObjectAttribute)
            If TypeOf elem Is IndependentTag Then
                result.Add(ClassProperty.Create(GetType(IndependentTag), "LeaderEnd", Nothing, True, source, Nothing))
                result.Add(ClassProperty.Create(GetType(IndependentTag), "Name", Nothing, True, source, Nothing))
                result.Add(ClassProperty.Create(GetType(IndependentTag), "STDescription", Nothing, True, source, Nothing))
                result.Add(ClassProperty.Create(GetType(IndependentTag), "STMark", Nothing, True, source, Nothing))
                result.Add(ClassProperty.Create(GetType(IndependentTag), "STNumberOfRevisions", Nothing, True, source, Nothing))

            ElseIf TypeOf elem Is SpatialElementTag Then
                result.Add(ClassProperty.Create(GetType(SpatialElementTag), "Name", Nothing, True, source, Nothing))

                If TypeOf elem Is RoomTag Then
                    result.Add(ClassProperty.Create(GetType(RoomTag), "STArea", Nothing, True, source, Nothing))

                End If

            End If

            Return result
        End Function


        ''' <summary>
        ''' Keeps a project or shared parameter only when its binding applies both to this category
        ''' and to this kind of element, type or instance.
        ''' </summary>
        Private Shared Function GetProjectParaAttribute(pp As ParameterElement, category As Category, isTypeId As Boolean, source As AttributeSource) As ElementParameter

            '-------------------------------------------------------------------------------------------------------------------------------------------  
            '---------------------------------------     PROJECT PARAMETER (CATEGORY DEPENDENT TYPE/INSTANCE PARAMETER)   --------------------------------------

            Dim bin As [Binding] = pp.Document.ParameterBindings(pp.GetDefinition())
            Dim bin2 As ElementBinding

            ' An unbound definition, or a binding that is not an ElementBinding, gives Nothing.
            If bin Is Nothing Then
                Return Nothing

            ElseIf Not TypeOf bin Is ElementBinding Then

                Return Nothing

            End If

            bin2 = CType(bin, ElementBinding)

            ' The category must be one of the binding's categories, and Xor then rejects a kind
            ' mismatch. A type element (True) with an instance binding (False) gives True and is
            ' rejected, while an instance (False) with an instance binding gives False and passes.
            If Not bin2.Categories.Contains(category) Then

                Return Nothing

            ElseIf (isTypeId Xor TypeOf bin Is TypeBinding) Then

                Return Nothing

            End If

            ' Shared parameter elements are built with SharedParameter.Create; plain project
            ' parameters are built from their definition.
            If TypeOf pp Is SharedParameterElement Then
                Return SharedParameter.Create(DirectCast(pp, SharedParameterElement), source)
            Else
                Return ProjectParameter.Create(pp.GetDefinition(), source)
            End If

        End Function

        ''' <summary>
        ''' Samples the first element of the class under source Element. When there is no such
        ''' element, it throws InvalidOperationException rather than returning an empty list.
        ''' </summary>
        Private Overloads Shared Function LookupAvailableAttributes(doc As Document, cls As Type, includeAllSources As Boolean) As List(Of ObjectAttribute)

            Dim result As New List(Of ObjectAttribute)()

            Using collector As New FilteredElementCollector(doc)
                Dim firstElem As Element = collector.OfClass(cls).FirstElement()

                If firstElem Is Nothing Then
                    Throw New InvalidOperationException(String.Format("No element of class {0} found.", cls.FullName))
                End If

                result = GetAvailableAttributes(firstElem, AttributeSource.Element, includeAllSources)
            End Using

            Return result

        End Function

        ''' <summary>
        ''' Samples one element of the category. The flag passed to GetElementsOfCategory is the
        ''' negation of isElementType, matching the calls below where True picks family instances.
        ''' Family parameters and schedule-field attributes are then added.
        ''' </summary>
        Private Overloads Shared Function LookupAvailableAttributes(doc As Document, category As BuiltInCategory, isElementType As Boolean, includeAllSources As Boolean) As List(Of ObjectAttribute)

            Dim result As New List(Of ObjectAttribute)()
            Dim elem As Element = doc.GetElementsOfCategory(category, Not isElementType).FirstOrDefault()

            ' With no element in the model, a temporary one is created, read and rolled back,
            ' leaving the document unchanged. The attributes read from it are still cached by
            ' GetAvailableAttributes. Any exception leaves the result empty, and so does a
            ' category that CreateTemporaryElement cannot build.
            If elem Is Nothing Then

                'NO ELEMENT IN THE MODEL: CREATE A TEMPORARY ONE
                Try
                    Using trans As New Transaction(doc, "Temporary Element")
                        trans.Start()

                        elem = CreateTemporaryElement(doc, category, isElementType)
                        If elem IsNot Nothing Then
                            result = GetAvailableAttributes(elem, AttributeSource.Element, includeAllSources)
                        End If

                        trans.RollBack()
                    End Using
                Catch ex As Exception
                End Try

            Else

                result = GetAvailableAttributes(elem, AttributeSource.Element, includeAllSources)

                '-------------------------------------------------------------------------     FAMILY PARAMETER   ----------------------------------------
                If TypeOf elem Is FamilyInstance Or TypeOf elem Is FamilySymbol Then

                    Dim familyAttrs As New List(Of ObjectAttribute)()

                    If isElementType Then
                        Dim symbols As List(Of FamilySymbol) = doc.GetElementsOfCategory(category, False) _
                                                                               .Where(Function(it As Element) TypeOf it Is FamilySymbol) _
                                                                               .Cast(Of FamilySymbol)() _
                                                                               .GroupBy(Function(it As FamilySymbol) it.FamilyName) _
                                                                               .Select(Function(it As IGrouping(Of String, FamilySymbol)) it.First()).ToList()

                        For Each symbol As FamilySymbol In symbols
                            familyAttrs.AddRange(GetFamilyParameters(symbol, AttributeSource.Element, True))
                        Next

                        If symbols.Count > 1 Then
                            ' Distinct uses ObjectAttribute equality to merge parameters shared by
                            ' several families; with a single family there is nothing to merge.
                            familyAttrs = familyAttrs.Distinct().ToList()
                        End If
                    Else
                        Dim instances As List(Of FamilyInstance) = doc.GetElementsOfCategory(category, True) _
                                                                                   .Where(Function(it As Element) TypeOf it Is FamilyInstance) _
                                                                                   .Cast(Of FamilyInstance)() _
                                                                                   .GroupBy(Function(it As FamilyInstance) it.Symbol.FamilyName) _
                                                                                   .Select(Function(it As IGrouping(Of String, FamilyInstance)) it.First()).ToList()

                        For Each instance As FamilyInstance In instances
                            familyAttrs.AddRange(GetFamilyParameters(instance, AttributeSource.Element, True))
                            ' For instances, the family type's parameters are added as well, under
                            ' TypeElement.
                            familyAttrs.AddRange(GetFamilyParameters(instance.Symbol, AttributeSource.TypeElement, True))
                        Next

                        If instances.Count > 1 Then
                            familyAttrs = familyAttrs.Distinct().ToList()
                        End If
                    End If

                    result.AddRange(familyAttrs)
                End If

            End If

            '-------------------------------------------------------------------------     SCHEDULE FIELDS   -----------------------------------------
            Try
                Dim fieldAttrs As New List(Of ObjectAttribute)()

                ' A throwaway schedule of the category lists every schedulable field, and its
                ' transaction is rolled back afterwards.
                Using trans As New Transaction(doc, "Temporary Schedule")
                    trans.Start()

                    Dim schedule As ViewSchedule = ViewSchedule.CreateSchedule(doc, New ElementId(category), ElementId.InvalidElementId)

                    For Each field As SchedulableField In schedule.Definition.GetSchedulableFields()
                        ' Only negative parameter ids, which belong to built-in parameters, are
                        ' turned into attributes.
                        If field.ParameterId.IntegerValue < 0 Then
                            Dim fieldAttr As ObjectAttribute = ViewScheduleUtils.GetAttributeFromField(doc, field)
                            If fieldAttr IsNot Nothing Then
                                fieldAttrs.Add(fieldAttr)
                            End If
                        End If
                    Next

                    trans.RollBack()
                End Using

                ' Fields already in result are not added twice. The existing attribute is tagged
                ' IsFromViewSchedule and the field is dropped, so only missing fields are
                ' appended. Example: 40 fields with 30 matches append 10.
                For Each attr As ObjectAttribute In result
                    Dim existing As ObjectAttribute = fieldAttrs.FirstOrDefault(Function(it As ObjectAttribute) it.Equals(attr))
                    If existing IsNot Nothing Then
                        ' Or adds the flag while keeping any FilterTag bits already set.
                        attr.FilterTag = attr.FilterTag Or AttributeFilterTag.IsFromViewSchedule
                        fieldAttrs.Remove(existing)
                    End If
                Next

                result.AddRange(fieldAttrs)
            Catch ex As Exception
            End Try

            Return result

        End Function

        Private Function GetAttributeData(elementlist As List(Of ObjectAttributeData), name As String, bip As BuiltInParameter, removeFromList As Boolean, Optional allowEmpty As Boolean = False) As ObjectAttributeData

            ' Shortcut for values whose attribute source is Element.
            Return GetAttributeData(elementlist, name, bip, AttributeSource.Element, removeFromList, allowEmpty)
        End Function

        ''' <summary>
        ''' Finds the row's value for an InternParameter with the given source and built-in
        ''' parameter; name appears only in error messages. A missing value raises
        ''' InvalidDataException, and an empty one raises AttributeException unless allowEmpty is
        ''' set. With removeFromList, the datum is removed from the list passed in, which is the
        ''' same list the caller gave to AddNew.
        ''' </summary>
        Private Function GetAttributeData(elementlist As List(Of ObjectAttributeData), name As String, bip As BuiltInParameter, source As AttributeSource, removeFromList As Boolean, Optional allowEmpty As Boolean = False) As ObjectAttributeData

            Dim data As ObjectAttributeData = elementlist.FirstOrDefault(
                                                        Function(it As ObjectAttributeData) _
                                                            TypeOf it.Attribute Is InternParameter AndAlso
                                                            it.Attribute.Source = source AndAlso
                                                            CType(it.Attribute, InternParameter).BuiltinParameter = bip)

            If data Is Nothing Then
                Throw New InvalidDataException(String.Format("Attribute {0} not found.", name))
            End If

            If Not allowEmpty Then
                ' Empty means Nothing or a value whose ToString is an empty string, so a value of
                ' only spaces counts as filled.
                If data.Value Is Nothing OrElse String.IsNullOrEmpty(data.Value.ToString()) Then
                    Throw New AttributeException(String.Format("{0} must not be empty.", name), data)
                End If
            End If

            If removeFromList Then
                elementlist.Remove(data)
            End If

            Return data
        End Function

        ''' <summary>
        ''' Keeps parameters defined by the family itself: their definition is an InternalDefinition
        ''' whose BuiltInParameter is INVALID. Every caller here passes True for onlyNonBuiltIn.
        ''' </summary>
        Private Shared Function GetFamilyParameters(elem As Element, source As AttributeSource, onlyNonBuiltIn As Boolean) As List(Of ObjectAttribute)

            Dim result As New List(Of ObjectAttribute)()

            For Each para As Parameter In elem.Parameters
                If onlyNonBuiltIn AndAlso
                   TypeOf para.Definition Is InternalDefinition AndAlso
                   CType(para.Definition, InternalDefinition).BuiltInParameter = BuiltInParameter.INVALID Then

                    result.Add(ElementParameter.CreateParameter(para, source))
                End If
            Next

            Return result
        End Function

        Private Shared Function CreateTemporaryElement(doc As Document, category As BuiltInCategory, isElementType As Boolean) As Element

            ' Only room and sheet instances can be made temporarily. Types and every other
            ' category give Nothing, and the caller then reports no attributes.
            If isElementType Then Return Nothing

            Select Case category
                Case BuiltInCategory.OST_Rooms
                    ' The room is left unplaced and belongs to the document's first phase.
                    Return doc.Create.NewRoom(doc.Phases(0))
                Case BuiltInCategory.OST_Sheets
                    ' InvalidElementId makes a sheet without a title block.
                    Return ViewSheet.Create(doc, ElementId.InvalidElementId)
            End Select

            Return Nothing
        End Function

        ''' <summary>
        ''' Lists the values that a new element of the category needs, marked as required. The
        ''' matching creator reads the same parameters through GetAttributeData, so a row lacking
        ''' them fails there. Categories without a case get an empty list.
        ''' </summary>
        Private Shared Function GetCreatingAttributes(category As BuiltInCategory) As List(Of ObjectAttribute)

            Dim result As New List(Of ObjectAttribute)()

            Select Case category

                Case BuiltInCategory.OST_Levels
                    result.Add(InternParameter.Create(CType(-1008000, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1007102, BuiltInParameter), ParameterType.Length, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1002050, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))

                Case BuiltInCategory.OST_Rooms
                    result.Add(InternParameter.Create(CType(-1006900, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1006901, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1012113, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))

                Case BuiltInCategory.OST_Sheets
                    result.Add(InternParameter.Create(CType(-1007400, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1007401, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    ' The sheet's third value comes from the TitleBlock source, matching the
                    ' lookup in CreateSheet.
                    result.Add(InternParameter.Create(CType(-1002050, BuiltInParameter), ParameterType.Text, AttributeSource.TitleBlock, True))

                Case CType(-2000279, BuiltInCategory)
                    result.Add(InternParameter.Create(CType(-1005112, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1005166, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))
                    result.Add(InternParameter.Create(CType(-1002050, BuiltInParameter), ParameterType.Text, AttributeSource.Element, True))

            End Select

            Return result
        End Function

        Private Function CreateElement(document As Document, elementlist As List(Of ObjectAttributeData)) As Element

            ' An empty or Nothing row creates nothing and raises no error.
            If elementlist Is Nothing OrElse elementlist.Count = 0 Then Return Nothing

            Try
                'RULE FOR INDIVUDUAL VIEWSCHEDUES
                If Me.IsKeySchedule Then
                    ' A key schedule adds a schedule row whatever CreationCategory says.
                    Return CreateSchedule()

                ElseIf CreationCategory = BuiltInCategory.INVALID Then
                    ' This exception is not caught below, because the handler only takes
                    ' ArgumentException, so it reaches the caller unchanged.
                    Throw New InvalidOperationException("No category defined for new elements.")

                Else

                    Dim newElem As Element = Nothing

                    Select Case CreationCategory

                        Case BuiltInCategory.OST_Levels
                            newElem = CreateLevels(document, elementlist)
                        Case BuiltInCategory.OST_Grids
                            newElem = CreateGrid(document)
                        Case BuiltInCategory.OST_Rooms
                            newElem = CreateRoom(document, elementlist)
                        Case BuiltInCategory.OST_Sheets
                            newElem = CreateSheet(document, elementlist)
                        Case CType(-2000279, BuiltInCategory)
                            newElem = CreateViewPlan(document, elementlist)
                        Case Else
                            ' Categories without a creator return Nothing without error, so AddNew
                            ' yields no row.
                            Return Nothing
                    End Select

                    If newElem Is Nothing Then
                        ' The error is attached to the first datum of the row.
                        Throw New AttributeException(String.Format("Element could not be created."), elementlist(0))
                    End If

                    Return newElem

                End If

            Catch ex As ArgumentException
                ' ArgumentException and its subclasses raised during creation are rewrapped as
                ' AttributeException on the row's first datum. Other exceptions pass through
                ' unchanged.
                Throw New AttributeException(ex.Message, elementlist(0))

            End Try

        End Function

        ''' <summary>
        ''' Validates the row: the first two values must be present and non-empty, while the
        ''' elevation may be empty. The level is then created at elevation 0.0.
        ''' </summary>
        Private Function CreateLevels(document As Document, elementlist As List(Of ObjectAttributeData)) As Level
            Dim oad As ObjectAttributeData = GetAttributeData(elementlist, "Id", CType(-1008000, BuiltInParameter), False, False)

            Dim buildingStory As ObjectAttributeData = GetAttributeData(elementlist, "Element type", CType(-1007102, BuiltInParameter), False, False)

            Dim elevation As ObjectAttributeData = GetAttributeData(elementlist, "Elevation", CType(-1002050, BuiltInParameter), False, True)


            Dim newLevel As Level = Level.Create(document, 0.0)

            Return newLevel
        End Function

        ''' <summary>
        ''' A new grid is a straight line of unit length at the origin; the row's values (its name)
        ''' are written to it afterwards like those of any new element.
        ''' </summary>
        Private Function CreateGrid(document As Document) As Grid
            Return Grid.Create(document, Line.CreateBound(XYZ.Zero, XYZ.BasisY))
        End Function

        ''' <summary>
        ''' Adds a row to the key schedule and returns the element behind that row.
        ''' </summary>
        Private Function [CreateSchedule]() As Element

            Dim vs As ViewSchedule = TryCast(MyRegistry.ActiveUIDocument.Document.
                                                        GetElement(Me.FilterData.ViewUniqueID),
                                             ViewSchedule)

            ' Fails when the schedule view named by FilterData no longer exists.
            If vs Is Nothing Then
                Throw New InvalidOperationException("")
            End If

            Dim tData As TableData = vs.GetTableData()
            Dim tsData As TableSectionData = tData.GetSectionData(SectionType.Body)

            ' The new row is inserted into the body section at index LastRowNumber.
            tsData.InsertRow(tsData.LastRowNumber)

            'Return elements of the schedule
            Using collector As New FilteredElementCollector(vs.Document, vs.Id)
                ' Among the elements the schedule view shows, the one with the largest integer id
                ' is returned as the new key row; the result is Nothing when the view lists none.
                Return collector.ToElements().OrderByDescending(Function(it As Element) it.Id.IntegerValue).FirstOrDefault()
            End Using

        End Function


        ''' <summary>
        ''' The first two values are validated and kept in the list. The third is removed from the
        ''' list, and its value must equal the name of an existing Phase, otherwise
        ''' AttributeException is raised on that datum. The room is then created unplaced in that
        ''' phase.
        ''' </summary>
        Private Function CreateRoom(ByVal document As Document,
                                    ByVal elementlist As List(Of ObjectAttributeData)) As Room

            Dim oad As ObjectAttributeData = GetAttributeData(elementlist, "Id", CType(-1006900, BuiltInParameter), False, False)
            Dim roomName As ObjectAttributeData = GetAttributeData(elementlist, "Room name", CType(-1006901, BuiltInParameter), False, False)
            Dim numberAttrData As ObjectAttributeData = GetAttributeData(elementlist, "Room Nummer", CType(-1012113, BuiltInParameter), True, False)
            Dim roomPhase As Phase = document.GetElements(Of Phase)().FirstOrDefault(Function(item As Phase) item.Name = CType(numberAttrData.Value, String))
            If roomPhase Is Nothing Then
                Throw New AttributeException(String.Format("Phase with name {0} does not exists.", numberAttrData.Value), numberAttrData)

            Else
                Return document.Create.NewRoom(roomPhase)
            End If
        End Function


        ''' <summary>
        ''' Id and sheet name are validated and kept in the list, while the TitleBlock value is
        ''' removed and may be empty. A title block type of category -2000280 with exactly that name
        ''' is used; no match gives a sheet without a title block rather than an error.
        ''' </summary>
        Private Function CreateSheet(document As Document, elementlist As List(Of ObjectAttributeData)) As ViewSheet

            Dim oad As ObjectAttributeData = GetAttributeData(elementlist, "Id", CType(-1007400, BuiltInParameter), False, False)
            Dim sheetName As ObjectAttributeData = GetAttributeData(elementlist, "Sheet name", CType(-1007401, BuiltInParameter), False, False)
            Dim tbName As ObjectAttributeData = GetAttributeData(elementlist, "TitleBlock", CType(-1002050, BuiltInParameter), AttributeSource.TitleBlock, True, True)
            Dim titleblock As ElementType = document.GetElementsOfCategory(CType(-2000280, BuiltInCategory), False).OfType(Of ElementType)().FirstOrDefault(Function(t) t.Name = CType(tbName.Value, String))
            Dim vs As ViewSheet = ViewSheet.Create(document, If(titleblock Is Nothing, ElementId.InvalidElementId, titleblock.Id))

            Return vs
        End Function


        ''' <summary>
        ''' The Id is validated and kept, while the two other values are removed from the list. A
        ''' Level and a ViewFamilyType are then resolved by name from those two values, and a name
        ''' without a match raises AttributeException attached to the datum that supplied it.
        ''' </summary>
        Private Function CreateViewPlan(document As Document, elementlist As List(Of ObjectAttributeData)) As ViewPlan
            Dim oad As ObjectAttributeData = GetAttributeData(elementlist, "Id", CType(-1005112, BuiltInParameter), False, False)

            Dim planName As ObjectAttributeData = GetAttributeData(elementlist, "Plan Name", CType(-1005166, BuiltInParameter), True, False)
            Dim levelName As ObjectAttributeData = GetAttributeData(elementlist, "Level", CType(-1002050, BuiltInParameter), True, False)
            Dim viewLevel As Level = document.GetElements(Of Level)().FirstOrDefault(Function(t) t.Name = CType(planName.Value, String))

            If viewLevel Is Nothing Then
                Throw New AttributeException(String.Format("Level with name {0} not exists.", planName.Value), planName)
            End If


            Dim viewType As ElementType = document.GetElements(Of ViewFamilyType)().FirstOrDefault(Function(t) t.Name = CType(levelName.Value, String))
            If viewType Is Nothing Then
                Throw New AttributeException(String.Format("Plan View with name {0} not exists.", levelName.Value), levelName)
            End If

            Dim vp As ViewPlan = ViewPlan.Create(document, viewType.Id, viewLevel.Id)

            Return vp
        End Function


        ''' <summary>
        ''' Reports problems by setting data.Exception and returning False instead of throwing. The
        ''' name must pass NamingUtils.IsValidName and must not equal any given element's name under
        ''' NamingUtils.CompareNames, where 0 means equal.
        ''' </summary>
        Private Function IsSheetNameValid(data As ObjectAttributeData, sheets As List(Of Element)) As Boolean
            Dim nameString As String = CType(data.Value, String)

            If Not Autodesk.Revit.DB.NamingUtils.IsValidName(nameString) Then

                data.Exception = New InvalidDataException("Invalid Sheet Name. It can't be converted to a Name.")
                Return False
            End If

            If sheets.Exists(Function(it As Element) Autodesk.Revit.DB.NamingUtils.CompareNames(it.Name, nameString) = 0) Then
                data.Exception = New InvalidDataException("Invalid Sheet Name. It's already in use.")
                Return False
            End If

            Return True
        End Function

#End Region
    End Class

End Namespace
