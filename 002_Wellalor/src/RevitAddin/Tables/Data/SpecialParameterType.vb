' Special parameter codes grouped by hundreds per topic; a member without a value counts up from
' the last explicit one, so Geometry_Centroid is 108.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum SpecialParameterType
        CountOfInstance = 1
        Count = 2

        ''' <summary>
        ''' Count values 1, 2 and 4 leave 3 unused.
        ''' </summary>
        PreviewImage = 4

        'Geometry
        Geometry_Min_Height = 100
        Geometry_Max_Height
        Geometry_Center_Height
        Geometry_Volumne
        Geometry_SurfaceArea
        Geometry_Centroid_X
        Geometry_Centroid_Y
        Geometry_Centroid_Z
        Geometry_Centroid

        'Graphic
        Graphic_CutFillColor = 200
        Graphic_ProjectionFillColor
        ''' <summary>
        ''' 203 skips 202; Graphic_Transparency follows as 204.
        ''' </summary>
        Graphic_Visibility = 203
        Graphic_Transparency

        'Workset
        Workset_Active = 300
        Workset_CountOfElements

        'Sheet
        Sheet_PlacedViews = 400
        Sheet_CountOfViews

        'Room
        Room_IsPlaced = 500

        'View
        View_PlacedOnSheet = 600

        'Category 
        Category_LineWeight_Projection = 700
        Category_LineWeight_Cut

        'Door 
        Door_Swing_Direction = 800

        ''' <summary>
        ''' No member is zero, so a default value matches none of them.
        ''' </summary>
        Document_Central_Path = 900
    End Enum
End Namespace
