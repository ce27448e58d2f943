' Converts a Revit ViewSchedule into the add-in's Table model. It picks an element source that
' matches the schedule, turns each schedule field into a column backed by an ObjectAttribute,
' turns the schedule's filters into AttributeFilters on that element source, and copies the
' sort/group and grand-total settings. Create drives the whole process. It takes the first element
' of the collection as a sample so GetAttributeFromScheduleFieldType can tell whether a parameter
' sits on the instance or on its type. Columns must exist before filters and sorts are resolved,
' because GetColumn finds them by the schedule field's integer ID.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Wellalor.RevitAddin.Tables.Data
Imports System.Windows.Forms
Imports DevExpress.XtraEditors

Namespace Wellalor.RevitAddin.Tables.Data
Public Class ViewScheduleUtils
    ''' <summary>
    ''' Returns a Table whose Datasource is the element collection, with the schedule's filters
    ''' attached to that collection. Fields, filters and unsupported features that cannot be mapped
    ''' are reported as text in messages, which is overwritten on every call and is empty when
    ''' nothing was reported.
    ''' </summary>
    Public Shared Function Create(ByVal vs As Autodesk.Revit.DB.ViewSchedule, ByRef messages As String) As Table
        Dim col As TableColumn = Nothing
        Dim seci As Integer, seciCount As Integer
        Dim se As ScheduleField
        Dim ele As Autodesk.Revit.DB.Element = Nothing
        Dim headercol As TableColumn = Nothing
        Dim resultTable As Table = Nothing
        Dim filterField As ScheduleField
        Dim filterColumn As TableColumn
        Dim filterAttribute As ObjectAttribute
        Dim attFilter As AttributeFilter
        Dim filterElement As Autodesk.Revit.DB.Element

        Dim bufferWarning As Text.StringBuilder = New Text.StringBuilder

        Dim sched As ElementCollection = Nothing
        ' Key schedules build their collection from the view itself; all other schedules build it
        ' from a category and carry link, view and phase settings in FilterData.
        If vs.Definition.IsKeySchedule Then
            sched = ElementCollection.Create(vs)

        Else
            ' A schedule with an invalid category id gets an empty category list, so the invalid
            ' id is never cast to BuiltInCategory.
            If vs.Definition.CategoryId = Autodesk.Revit.DB.ElementId.InvalidElementId Then
                sched = ElementCollection.Create(New List(Of Autodesk.Revit.DB.BuiltInCategory), False)
            Else
                ' The category id's integer value is cast straight to BuiltInCategory.
                sched = ElementCollection.Create(CType(vs.Definition.CategoryId.IntegerValue, Autodesk.Revit.DB.BuiltInCategory), False)
            End If
            sched.FilterData.IncludeLinkedElement = vs.Definition.IncludeLinkedFiles

            ''set the viewunique ID of the schedule
            sched.FilterData.ViewUniqueID = vs.UniqueId
            ' Phase and phase filter are passed as display strings, not as element ids.
            sched.FilterData.PhaseName = vs.Parameter(BuiltInParameter.VIEW_PHASE).AsValueString
            sched.FilterData.PhasFilterName = vs.Parameter(BuiltInParameter.VIEW_PHASE_FILTER).AsValueString
        End If

        ' Only this first element, or Nothing when the collection is empty, is used to resolve
        ' every column's parameter. With Nothing, attributes are built from definitions rather
        ' than from a found parameter.
        ele = sched.GetData.FirstOrDefault
        resultTable = New Table
        resultTable.Caption = vs.Name
        resultTable.Datasource = sched

        ' A schedule with zero fields gives -1 here, so the loop does not run and the table has no
        ' columns.
        seciCount = vs.Definition.GetFieldCount() - 1
        For seci = 0 To seciCount
            'create the tables columns list
            se = vs.Definition.GetField(seci)

            col = ViewScheduleUtils.CreateColumn(vs.Document, ele, se)
            ' Fields whose type GetAttributeFromScheduleFieldType does not handle produce no
            ' column. The table can therefore have fewer columns than the schedule has fields, and
            ' later lookups by field ID can miss.
            If col Is Nothing Then
                bufferWarning.AppendLine(String.Format("Column: {0} was not found ", se.GetName))
                Continue For
            End If
            resultTable.Columns.Add(col, False)
        Next
        resultTable.AddTableColumns()

        'apply the schedule filters
        For Each schedFilter As ScheduleFilter In vs.Definition.GetFilters
            ' A filter on a field that produced no column is dropped here without a warning.
            filterField = vs.Definition.GetField(schedFilter.FieldId)
            filterColumn = ViewScheduleUtils.GetColumn(resultTable, filterField.FieldId)
            If filterColumn Is Nothing Then
                Continue For
            End If

            attFilter = New AttributeFilter
            ' The filter holds the column's own BoundAttribute object, so setting UseDisplayUnit
            ' below also changes how that column's attribute is set up.
            filterAttribute = filterColumn.BoundAttribute
            attFilter.ObjAttribute = filterAttribute

            ' Negated Revit filter types map onto their positive type with Inverted set; for
            ' example, NotBeginsWith becomes BeginsWith with Inverted = True. Any other type skips
            ' the filter without a warning.
            Select Case schedFilter.FilterType
                Case ScheduleFilterType.HasParameter
                    attFilter.FilterType = AttributeFilterType.HasAttribute
                Case ScheduleFilterType.Equal
                    attFilter.FilterType = AttributeFilterType.Equal
                Case ScheduleFilterType.NotEqual
                    attFilter.FilterType = AttributeFilterType.Equal
                    attFilter.Inverted = True
                Case ScheduleFilterType.GreaterThan
                    attFilter.FilterType = AttributeFilterType.Greater
                Case ScheduleFilterType.GreaterThanOrEqual
                    attFilter.FilterType = AttributeFilterType.GreaterOrEqual
                Case ScheduleFilterType.LessThan
                    attFilter.FilterType = AttributeFilterType.Less
                Case ScheduleFilterType.LessThanOrEqual
                    attFilter.FilterType = AttributeFilterType.LessOrEqual
                Case ScheduleFilterType.Contains
                    attFilter.FilterType = AttributeFilterType.Contains
                Case ScheduleFilterType.NotContains
                    attFilter.FilterType = AttributeFilterType.Contains
                    attFilter.Inverted = True
                Case ScheduleFilterType.BeginsWith
                    attFilter.FilterType = AttributeFilterType.BeginsWith
                Case ScheduleFilterType.NotBeginsWith
                    attFilter.FilterType = AttributeFilterType.BeginsWith
                    attFilter.Inverted = True
                Case ScheduleFilterType.EndsWith
                    attFilter.FilterType = AttributeFilterType.EndsWith
                Case ScheduleFilterType.NotEndsWith
                    attFilter.FilterType = AttributeFilterType.EndsWith
                    attFilter.Inverted = True
                Case Else
                    Continue For
            End Select

            ' Double values are compared without display-unit conversion, which is why
            ' UseDisplayUnit is switched off on the shared attribute.
            If schedFilter.IsDoubleValue Then
                attFilter.CheckValue = schedFilter.GetDoubleValue
                filterAttribute.UseDisplayUnit = False
            ElseIf schedFilter.IsIntegerValue Then
                attFilter.CheckValue = schedFilter.GetIntegerValue
            ElseIf schedFilter.IsStringValue Then
                attFilter.CheckValue = schedFilter.GetStringValue
            ElseIf schedFilter.IsElementIdValue Then
                ' Element-id values are compared through the display value of the referenced
                ' element. If that element cannot be found, the check value is Nothing.
                filterElement = vs.Document.GetElement(schedFilter.GetElementIdValue)
                If filterElement Is Nothing Then
                    attFilter.CheckValue = Nothing
                Else
                    attFilter.CheckValue = Utils.Helpers.GetDisplayValue(filterElement)
                End If
                ' Element-id filters are kept only when their type is Equal, which includes
                ' NotEqual because it maps to Equal with Inverted. Other types are warned about
                ' and dropped. AppendFormat adds no line break, so these warnings run on after one
                ' another.
                If attFilter.FilterType <> AttributeFilterType.Equal Then
                    bufferWarning.AppendFormat("Filter on column: {0} with filter type {1} is not supported ", filterField.GetName, attFilter.FilterType)
                    Continue For
                End If
            End If

            ' Filters are attached to the element collection, not to the table.
            sched.AttributeFilters.Add(attFilter)
        Next

        'apply the field sorts
        For Each ssg As ScheduleSortGroupField In vs.Definition.GetSortGroupFields
            Dim sgcolumn As SortGroupColumn = New SortGroupColumn
            ' A sort/group entry on a field that produced no column is skipped without a warning.
            headercol = ViewScheduleUtils.GetColumn(resultTable, ssg.FieldId)
            If Not headercol Is Nothing Then

                ' ColumnID uses the same key as TableColumn.ID, the field id's integer value.
                sgcolumn.ColumnID = ssg.FieldId.IntegerValue

                ' Every sort order other than Ascending is treated as Descending.
                If ssg.SortOrder = ScheduleSortOrder.Ascending Then
                    sgcolumn.SortOrder = SortingOrder.Ascending
                Else
                    sgcolumn.SortOrder = SortingOrder.Descending
                End If

                sgcolumn.ShowFooter = ssg.ShowFooter
                sgcolumn.ShowHeader = ssg.ShowHeader
                sgcolumn.ShowFooterCount = ssg.ShowFooterCount
                sgcolumn.ShowFooterTitle = ssg.ShowFooterTitle
                sgcolumn.ShowBlankLine = ssg.ShowBlankLine

                resultTable.SortGroupColumns.Add(sgcolumn)
            End If
        Next

        ' Grand-total and itemization settings are copied unchanged from the schedule definition.
        resultTable.ShowGrandTotal = vs.Definition.ShowGrandTotal
        resultTable.ShowGrandTotalCount = vs.Definition.ShowGrandTotalCount
        resultTable.ShowGrandTotalTitle = vs.Definition.ShowGrandTotalTitle
        resultTable.IsItemized = vs.Definition.IsItemized

        messages = bufferWarning.ToString
        Return resultTable
    End Function

    ''' <summary>
    ''' Given a Revit Schedule Field, returns the Parameter associated with it, wrapped in an ObjectAttribute.
    ''' </summary>
    ''' <param name="field">Revit Schedule Field</param>
    ''' <returns>ObjectAttribute</returns>
    Public Shared Function GetAttributeFromField(doc As Autodesk.Revit.DB.Document, oneElement As Autodesk.Revit.DB.Element, field As Autodesk.Revit.DB.ScheduleField) As ObjectAttribute
        ' Passes the field's unit type, so a built-in parameter that cannot be found on the sample
        ' element becomes a Number attribute when the unit type is defined.
        Return GetAttributeFromScheduleFieldType(doc, oneElement, field.FieldType, field.ParameterId, field.UnitType)
    End Function

    ''' <summary>
    ''' A SchedulableField has no sample element and no unit type, so an unresolved built-in
    ''' parameter always becomes a Text attribute here.
    ''' </summary>
    Public Shared Function GetAttributeFromField(doc As Autodesk.Revit.DB.Document, field As Autodesk.Revit.DB.SchedulableField) As ObjectAttribute
        Return GetAttributeFromScheduleFieldType(doc, Nothing, field.FieldType, field.ParameterId, UnitType.UT_Undefined)
    End Function

    ''' <summary>
    ''' Maps the field type to an AttributeSource and returns Nothing for any field type not listed.
    ''' Count fields become a special attribute. A negative ParamId is treated as a built-in
    ''' parameter, and any other id is looked up as a ParameterElement. When a sample element is
    ''' given, the source is corrected to wherever the parameter is actually found.
    ''' </summary>
    Private Shared Function GetAttributeFromScheduleFieldType(doc As Autodesk.Revit.DB.Document, oneElement As Autodesk.Revit.DB.Element, FieldType As ScheduleFieldType, ParamId As ElementId, fieldUnitType As UnitType) As ObjectAttribute
        Dim oAttribute As ObjectAttribute
        Dim sAttributeSource As AttributeSource
        Dim bip As BuiltInParameter
        Dim oParameter As Parameter = Nothing
        Dim dee, ee As Autodesk.Revit.DB.Element
        dee = Nothing
        Dim param As Parameter = Nothing
        Dim paramelement As ParameterElement
        Dim typeElement As Autodesk.Revit.DB.Element = Nothing

        Select Case FieldType
            Case ScheduleFieldType.Instance, ScheduleFieldType.Count, ScheduleFieldType.Formula
                sAttributeSource = AttributeSource.Element
            Case ScheduleFieldType.ElementType
                sAttributeSource = AttributeSource.TypeElement
            Case ScheduleFieldType.Room
                sAttributeSource = AttributeSource.Room
            Case ScheduleFieldType.FromRoom
                sAttributeSource = AttributeSource.FromRoom
            Case ScheduleFieldType.ToRoom
                sAttributeSource = AttributeSource.ToRoom
            Case ScheduleFieldType.ProjectInfo
                sAttributeSource = AttributeSource.ProjectInfo
            Case Else
                Return Nothing
        End Select

        oAttribute = Nothing

        If FieldType = ScheduleFieldType.Count Then
            oAttribute = SpecialParameter.Create(SpecialParameterType.Count, sAttributeSource)
        Else
            'built in parameter
            If (ParamId.IntegerValue < 0) Then
                bip = CType(ParamId.IntegerValue, BuiltInParameter)
                oParameter = Nothing
                If oneElement IsNot Nothing Then
                    ' Only Element and TypeElement sources probe the sample element; Room,
                    ' FromRoom, ToRoom and ProjectInfo sources skip straight to InternParameter.
                    ' The instance is checked first and then its type. For example, an ElementType
                    ' field whose parameter exists on the instance ends up with source Element.
                    If sAttributeSource = AttributeSource.TypeElement Or sAttributeSource = AttributeSource.Element Then
                        oParameter = oneElement.Parameter(bip)
                        If oParameter Is Nothing Then
                            ee = oneElement.Document.GetElement(oneElement.GetTypeId)
                            If ee IsNot Nothing Then
                                oParameter = ee.Parameter(bip)
                                If oParameter IsNot Nothing Then
                                    sAttributeSource = AttributeSource.TypeElement
                                End If
                            End If
                        Else
                            sAttributeSource = AttributeSource.Element
                        End If
                    End If
                End If

                If oParameter Is Nothing Then
                    ' With no parameter found, the attribute is built from the built-in id, and
                    ' the unit type decides between Text (UT_Undefined) and Number.
                    oAttribute = InternParameter.Create(bip, If(fieldUnitType = UnitType.UT_Undefined, ParameterType.Text, ParameterType.Number), sAttributeSource, False)
                Else
                    oAttribute = ElementParameter.CreateParameter(oParameter, sAttributeSource)
                End If
            Else

                dee = doc.GetElement(ParamId)
                ' If the id does not resolve to a ParameterElement, oAttribute stays Nothing and
                ' the method returns Nothing.
                If dee IsNot Nothing AndAlso TypeOf dee Is ParameterElement Then
                    paramelement = DirectCast(dee, ParameterElement)
                    param = Nothing

                    If oneElement IsNot Nothing Then
                        ' The lookup is by definition name, so any parameter on the sample element
                        ' with the same name matches, instance first and then type.
                        param = oneElement.LookupParameter(paramelement.GetDefinition.Name)
                        If param IsNot Nothing Then
                            sAttributeSource = AttributeSource.Element
                        Else
                            typeElement = oneElement.Document.GetElement(oneElement.GetTypeId)
                            If typeElement IsNot Nothing Then
                                param = typeElement.LookupParameter(paramelement.GetDefinition.Name)
                                If param IsNot Nothing Then
                                    sAttributeSource = AttributeSource.TypeElement
                                End If
                            End If
                        End If
                    End If

                    ' With no matching parameter, shared parameters are identified by their GUID
                    ' and other project parameters by their definition.
                    If param Is Nothing Then
                        If TypeOf dee Is SharedParameterElement Then
                            oAttribute = SharedParameter.Create(DirectCast(dee, SharedParameterElement).GuidValue, paramelement.GetDefinition, sAttributeSource)
                        Else
                            oAttribute = ProjectParameter.Create(paramelement.GetDefinition, sAttributeSource)
                        End If
                    Else
                        oAttribute = ElementParameter.CreateParameter(param, sAttributeSource)
                    End If
                End If
            End If
        End If

        If oAttribute IsNot Nothing Then
            ' Tags every attribute this method builds as coming from a view schedule.
            oAttribute.FilterTag = AttributeFilterTag.IsFromViewSchedule
        End If
        Return oAttribute

    End Function

    Private Shared Function GetColumn(ByVal tbl As Table, ByVal fieldId As ScheduleFieldId) As TableColumn
        ' Matches the ID that CreateColumn sets from the field id. It returns Nothing when no
        ' column has that ID and the first match if several do.
        Return tbl.Columns.FirstOrDefault(Function(it) it.ID = fieldId.IntegerValue)
    End Function

    Private Shared Function CreateColumn(ByVal doc As Autodesk.Revit.DB.Document, ByVal oneElement As Autodesk.Revit.DB.Element, ByVal s As ScheduleField) As TableColumn
        Dim p As ObjectAttribute
        Dim sac As TableColumn

        p = ViewScheduleUtils.GetAttributeFromField(doc, oneElement, s)
        If p Is Nothing Then
            Return Nothing
        End If

        sac = New TableColumn(p, False)
        sac.HeaderText = s.ColumnHeading
        ' Hidden fields still get a column, only marked invisible, so filters and sorts on hidden
        ' fields can still find their column.
        sac.Visible = Not s.IsHidden

        ' MinMax has no single calculation type and falls back to Standard, as do display types
        ' not listed.
        Select Case s.DisplayType
            Case ScheduleFieldDisplayType.Standard
                sac.CalculationType = CalculationType.Standard
            Case ScheduleFieldDisplayType.Totals
                sac.CalculationType = CalculationType.Sum
            Case ScheduleFieldDisplayType.MinMax
                sac.CalculationType = CalculationType.Standard
            Case ScheduleFieldDisplayType.Max
                sac.CalculationType = CalculationType.Max
            Case ScheduleFieldDisplayType.Min
                sac.CalculationType = CalculationType.Min
            Case Else
                sac.CalculationType = CalculationType.Standard
        End Select
        sac.ID = s.FieldId.IntegerValue

        Return sac

    End Function

End Class
End Namespace
