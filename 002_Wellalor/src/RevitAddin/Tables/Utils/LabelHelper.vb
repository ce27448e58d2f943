' Turns enum values and Revit categories into display text for the tables add-in, and keeps the
' shared "null text" shown for parameters that have no value. Each GetLabelFor overload is a plain
' lookup: listed members map to a matching Lng property, and any other value falls back to the
' enum's own name through ToString(). Category labels instead come from the document held by
' MyRegistry.ActiveUIDocument. GetNullTextFor and SetNullText use the same key rule on
' MyRegistry.NullTextDict. A text stored by SetNullText can later be read by GetNullTextFor for
' any attribute that resolves to the same key.
Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet.Charts
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Utils
''' <summary>
''' Holds only Shared members and keeps no state of its own. All mutable state it touches lives on
''' MyRegistry.
''' </summary>
Public Class LabelHelper

    ''' <summary>
    ''' Project, CurrentView and Selection get Lng text. Any other value, such as one added to
    ''' FilterScope later, returns its identifier. A value with no defined name returns its number,
    ''' so a cast from 7 with no such member gives "7".
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal fs As FilterScope) As String
        Dim result As String
        ' Exit Select only leaves the Select. Visual Basic cases never fall through, so each case
        ' reaches the final Return result with result assigned.
        Select Case fs
            Case FilterScope.Project
                result = Lng.LabelHelper_GetLabelFor_FilterScope_Project
                Exit Select
            Case FilterScope.CurrentView
                result = Lng.LabelHelper_GetLabelFor_FilterScope_CurrentView
                Exit Select
            Case FilterScope.Selection
                result = Lng.LabelHelper_GetLabelFor_FilterScope_Selection
                Exit Select
            Case Else
                Return fs.ToString()
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Maps the six aggregation kinds to Lng text. As with the other overloads, unlisted values
    ''' show their enum name, so the caller always gets a non-empty string for a named member.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal ct As CalculationType) As String
        Dim result As String
        Select Case ct
            Case CalculationType.Sum
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Sum
                Exit Select
            Case CalculationType.Min
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Min
                Exit Select
            Case CalculationType.Max
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Max
                Exit Select
            Case CalculationType.Average
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Average
                Exit Select
            Case CalculationType.Count
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Count
                Exit Select
            Case CalculationType.Standard
                result = Lng.LabelHelper_GetLabelFor_CalculationType_Standard
                Exit Select
            Case Else
                Return ct.ToString()
        End Select
        Return result
    End Function

    ''' <summary>
    ''' ChartType comes from DevExpress.Spreadsheet.Charts and is not translated here. The caller
    ''' gets the identifier exactly as the enum spells it.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal ct As ChartType) As String
        Return ct.ToString()
    End Function

    ''' <summary>
    ''' Each listed source has its own Lng entry, from element and type through levels, rooms and
    ''' title blocks. If a member is added to AttributeSource without a case here, it silently shows
    ''' its raw identifier instead of failing.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal source As AttributeSource) As String
        Dim result As String
        Select Case source
            Case AttributeSource.Custom
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_Custom
                Exit Select
            Case AttributeSource.Analytical
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_Analytical
                Exit Select
            Case AttributeSource.Element
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_Element
                Exit Select
            Case AttributeSource.HostElement
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_HostElement
                Exit Select
            Case AttributeSource.TypeElement
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_TypeElement
                Exit Select
            Case AttributeSource.HostType
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_HostType
                Exit Select
            Case AttributeSource.BaseLevel
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_BaseLevel
                Exit Select
            Case AttributeSource.BaseLevelType
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_BaseLevelType
                Exit Select
            Case AttributeSource.ProjectInfo
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_ProjectInfo
                Exit Select
            Case AttributeSource.Room
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_Room
                Exit Select
            Case AttributeSource.FromRoom
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_FromRoom
                Exit Select
            Case AttributeSource.ToRoom
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_ToRoom
                Exit Select
            Case AttributeSource.TitleBlock
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_TitleBlock
                Exit Select
            Case AttributeSource.TitleBlockType
                result = Lng.LabelHelper_GetLabelFor_AttributeSource_TitleBlockType
                Exit Select
            Case Else
                Return source.ToString()
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Member names such as Geometry_Volumne are used as they stand, and the Lng property names
    ''' follow them exactly. Renaming either side alone breaks the build rather than the label.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal specialParamType As SpecialParameterType) As String
        Dim result As String
        Select Case specialParamType
            Case SpecialParameterType.Geometry_Centroid_X
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_X
                Exit Select
            Case SpecialParameterType.Geometry_Centroid_Y
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Y
                Exit Select
            Case SpecialParameterType.Geometry_Centroid_Z
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Z
                Exit Select
            Case SpecialParameterType.Geometry_Max_Height
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Max_Height
                Exit Select
            Case SpecialParameterType.Geometry_Center_Height
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Center_Height
                Exit Select
            Case SpecialParameterType.Geometry_Min_Height
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Min_Height
                Exit Select
            Case SpecialParameterType.Geometry_Volumne
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Volumne
                Exit Select
            Case SpecialParameterType.Geometry_SurfaceArea
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_SurfaceArea
                Exit Select
            Case SpecialParameterType.Geometry_Centroid
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid
                Exit Select
            Case SpecialParameterType.PreviewImage
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_PreviewImage
                Exit Select
            Case SpecialParameterType.Count
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Count
                Exit Select
            Case SpecialParameterType.CountOfInstance
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_CountOfInstance
                Exit Select
            Case SpecialParameterType.Room_IsPlaced
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Room_IsPlaced
                Exit Select
            Case SpecialParameterType.View_PlacedOnSheet
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_View_PlacedOnSheet
                Exit Select
            Case SpecialParameterType.Sheet_PlacedViews
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Sheet_PlacedViews
                Exit Select
            Case SpecialParameterType.Sheet_CountOfViews
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Sheet_CountOfViews
                Exit Select
            Case SpecialParameterType.Workset_Active
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Workset_Active
                Exit Select
            Case SpecialParameterType.Workset_CountOfElements
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Workset_CountOfElements
                Exit Select
            Case SpecialParameterType.Document_Central_Path
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Document_Central_Path
                Exit Select
            Case SpecialParameterType.Door_Swing_Direction
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Door_Swing_Direction
                Exit Select
            Case SpecialParameterType.Graphic_CutFillColor
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Graphic_CutFillColor
                Exit Select
            Case SpecialParameterType.Graphic_ProjectionFillColor
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Graphic_ProjectionFillColor
                Exit Select
            Case SpecialParameterType.Graphic_Transparency
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Transparency
                Exit Select
            Case SpecialParameterType.Graphic_Visibility
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Visibility
                Exit Select
            Case SpecialParameterType.Category_LineWeight_Projection
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Projection
                Exit Select
            Case SpecialParameterType.Category_LineWeight_Cut
                result = Lng.LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Cut
                Exit Select
            Case Else
                Return specialParamType.ToString()
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Operator labels reuse the Lng entries whose names refer to the save-filter dialog's operator
    ''' list, so editing those entries changes this text too. HasAttribute maps to the has_value
    ''' entry and Equal to the equals entry, not to entries named after the enum members.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal attributeFilterType As AttributeFilterType) As String
        Dim result As String
        Select Case attributeFilterType
            Case AttributeFilterType.BeginsWith
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_begins_with
                Exit Select
            Case AttributeFilterType.Contains
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_contains
                Exit Select
            Case AttributeFilterType.EndsWith
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_ends_with
                Exit Select
            ' Equal is bracketed because it is also a Visual Basic keyword in some contexts. The
            ' brackets make it read as the enum member.
            Case AttributeFilterType.[Equal]
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_equals
                Exit Select
            Case AttributeFilterType.Greater
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than
                Exit Select
            Case AttributeFilterType.GreaterOrEqual
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than_or_equals
                Exit Select
            Case AttributeFilterType.HasAttribute
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_has_value
                Exit Select
            Case AttributeFilterType.Invalid
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_invalid
                Exit Select
            Case AttributeFilterType.Less
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than
                Exit Select
            Case AttributeFilterType.LessOrEqual
                result = Lng.SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than_or_equals
                Exit Select
            Case Else
                Return attributeFilterType.ToString()
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Tries two ways to get the document's own category name, then falls back to the enum name.
    ''' For example, BuiltInCategory.OST_Walls becomes "OST_Walls" when both lookups fail.
    ''' </summary>
    Public Shared Function GetLabelFor(ByVal category As BuiltInCategory) As String
        Dim result As String
        Try
            ' Uses the category table of the active document. If there is no active UI document,
            ' the resulting exception is swallowed and the enum name is returned.
            Dim cat = MyRegistry.ActiveUIDocument.Document.Settings.Categories(category)
            If cat IsNot Nothing Then
                result = cat.Name
                Return result
            End If
            ' Used only when the category table gives Nothing. It reads the category name from the
            ' first element of that category. The collector is disposed when the block exits,
            ' including on the early Return.
            Using collector = New FilteredElementCollector(MyRegistry.ActiveUIDocument.Document)
                Dim e = collector.OfCategory(category).FirstElement()
                If e IsNot Nothing Then
                    ' If the element has no Category, the NullReferenceException lands in the
                    ' empty Catch below and the method falls through to the enum name.
                    result = e.Category.Name
                    Return result
                End If
            End Using
        Catch ex As Exception
        End Try
        ' Reached when neither lookup produced a name or when any step threw. The method therefore
        ' never propagates an exception to its caller.
        Return category.ToString()
    End Function

    ''' <summary>
    ''' Returns the stored placeholder text for an attribute, or Nothing when the attribute is not
    ''' an ElementParameter or no text is stored under its key.
    ''' </summary>
    Public Shared Function GetNullTextFor(ByVal attribte As ObjectAttribute) As String
        Dim a As ElementParameter
        Dim p As InternParameter
        If TypeOf attribte Is ElementParameter Then
            a = DirectCast(attribte, ElementParameter)
            ' Material, Image and FamilyType parameters share one entry per parameter type. This
            ' is checked first, so an InternParameter of one of these types is keyed by its
            ' ParameterType, not by its BuiltinParameter. Or evaluates every comparison, which is
            ' harmless here because they have no side effects.
            If a.ParameterType = ParameterType.Material Or a.ParameterType = ParameterType.Image Or a.ParameterType = ParameterType.FamilyType Then
                If MyRegistry.NullTextDict.ContainsKey(a.ParameterType) Then
                    Return MyRegistry.NullTextDict(a.ParameterType)
                End If
            ElseIf TypeOf a Is InternParameter Then
                p = DirectCast(a, InternParameter)
                If MyRegistry.NullTextDict.ContainsKey(p.BuiltinParameter) Then
                    Return MyRegistry.NullTextDict(p.BuiltinParameter)
                End If
            End If
        End If
        ' Also returned for an ElementParameter that is neither one of the three shared types nor
        ' an InternParameter.
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores placeholder text under the same key GetNullTextFor reads, so the two methods must
    ''' keep identical branching. If they differ, stored text becomes unreachable.
    ''' </summary>
    Public Shared Sub SetNullText(ByVal attribute As ObjectAttribute, ByVal text As String)
        Dim a As ElementParameter
        Dim p As InternParameter
        If TypeOf attribute Is ElementParameter Then
            a = DirectCast(attribute, ElementParameter)
            ' A text set for one Material parameter becomes the text for every Material parameter,
            ' because the key is the parameter type alone.
            If a.ParameterType = ParameterType.Material Or a.ParameterType = ParameterType.Image Or a.ParameterType = ParameterType.FamilyType Then
                ' Only the first text stored for a key is kept. Later calls with a different text
                ' for the same key are ignored, with no error and no update.
                If Not MyRegistry.NullTextDict.ContainsKey(a.ParameterType) Then
                    MyRegistry.NullTextDict.Add(a.ParameterType, text)
                End If
            ElseIf TypeOf a Is InternParameter Then
                p = DirectCast(a, InternParameter)
                ' The same first-write-wins rule applies per built-in parameter. For example, if
                ' two InternParameters share a BuiltinParameter and are set to "a" and then "b",
                ' both read back "a".
                If Not MyRegistry.NullTextDict.ContainsKey(p.BuiltinParameter) Then
                    MyRegistry.NullTextDict.Add(p.BuiltinParameter, text)
                End If
            End If
        End If
    End Sub
End Class
End Namespace
