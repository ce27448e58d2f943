' Strongly typed access to the Lng strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Lng

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.Lng", GetType(Lng).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_Analytical() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_Analytical", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_BaseLevel() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_BaseLevel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_BaseLevelType() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_BaseLevelType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_Custom() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_Custom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_Element() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_Element", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_FromRoom() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_FromRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_HostElement() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_HostElement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_HostType() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_HostType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_ProjectInfo() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_ProjectInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_Room() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_Room", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_TitleBlock() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_TitleBlock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_TitleBlockType() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_TitleBlockType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_ToRoom() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_ToRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_AttributeSource_TypeElement() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_AttributeSource_TypeElement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Average() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Average", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Count() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Count", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Max() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Max", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Min() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Min", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Standard() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Standard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_CalculationType_Sum() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_CalculationType_Sum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_FilterScope_CurrentView() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_FilterScope_CurrentView", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_FilterScope_Project() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_FilterScope_Project", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_FilterScope_Selection() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_FilterScope_Selection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Cut() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Cut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Projection() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Category_LineWeight_Projection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Count() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Count", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_CountOfInstance() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_CountOfInstance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Document_Central_Path() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Document_Central_Path", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Door_Swing_Direction() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Door_Swing_Direction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Center_Height() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Center_Height", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_X() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_X", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Y() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Y", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Z() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Centroid_Z", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Max_Height() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Max_Height", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Min_Height() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Min_Height", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_SurfaceArea() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_SurfaceArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Volumne() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Geometry_Volumne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Graphic_CutFillColor() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Graphic_CutFillColor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Graphic_ProjectionFillColor() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Graphic_ProjectionFillColor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Transparency() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Transparency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Visibility() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Graphic_Visibility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_PreviewImage() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_PreviewImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Room_IsPlaced() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Room_IsPlaced", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Sheet_CountOfViews() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Sheet_CountOfViews", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Sheet_PlacedViews() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Sheet_PlacedViews", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_View_PlacedOnSheet() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_View_PlacedOnSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Workset_Active() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Workset_Active", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelHelper_GetLabelFor_SpecialParameterType_Workset_CountOfElements() As String
            Get
                Return ResourceManager.GetString("LabelHelper_GetLabelFor_SpecialParameterType_Workset_CountOfElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_begins_with() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_begins_with", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_contains() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_contains", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_ends_with() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_ends_with", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_equals() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_equals", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than_or_equals() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_greater_than_or_equals", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_has_value() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_has_value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_invalid() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_invalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than_or_equals() As String
            Get
                Return ResourceManager.GetString("SaveFilterDialog_cbAttributeRuleOperator_GetItems_less_than_or_equals", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
