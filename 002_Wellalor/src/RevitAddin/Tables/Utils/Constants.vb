' Holds shared settings for the table add-in: the default workbook location, the separator for
' object lists, the format and pattern for defined names, and lists of Revit parameters and
' categories. The lists are filled once by the shared constructor before any member of the class
' is first used.
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Utils
Public Class Constants

    ''' <summary>
    ''' Points to defaulttable.xlsm in a folder named after the application's company and then its
    ''' product, under the user's local application data folder.
    ''' </summary>
    Public Shared ReadOnly Default_Workbook_Path As String = IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), My.Application.Info.CompanyName, My.Application.Info.ProductName, "defaulttable.xlsm")

    ''' <summary>
    ''' Placed between items when several objects are written as one string.
    ''' </summary>
    Public Shared SeperatorInObjectList As String = "; "

    ''' <summary>
    ''' Defined names of connected objects are the class name and a number, e.g. Table_3;
    ''' the pattern takes the class name and captures the number.
    ''' </summary>
    Public Const UniqueNameNumPattern As String = "^{0}_(\d+)$"
    ''' <summary>
    ''' Builds the names the pattern above matches: class Table and number 3 give Table_3.
    ''' </summary>
    Public Const UniqueNameFormat As String = "{0}_{1}"

    ''' <summary> Comment put on the defined names the add-in creates. </summary>
    Public Const Name_Comment As String = "Tables"

    ''' <summary>
    ''' Liste aller builtin parameter, die als ValueString ausgelesen werden sollen
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ShowValueStringBuiltinParameters As List(Of BuiltInParameter)

    ''' <summary>
    ''' Parameters left out for instances.
    ''' </summary>
    Public Shared IgnoredBuiltinParametersForInstanz As List(Of BuiltInParameter)
    ''' <summary>
    ''' Shares its first two entries with the instance list and also leaves out the type and
    ''' family-and-type parameters.
    ''' </summary>
    Public Shared IgnoredBuiltinParametersForType As List(Of BuiltInParameter)

    ''' <summary>
    ''' Seven categories: structural columns, foundations, framing, framing systems, trusses, walls
    ''' and floors.
    ''' </summary>
    Public Shared CategoriesWithAnalyticalModel As List(Of BuiltInCategory)
    Shared Sub New()
        ShowValueStringBuiltinParameters = New List(Of BuiltInParameter)
        ' Raw integers are cast to BuiltInParameter and stored beside named members, so every
        ' entry is compared as an enum value.
        ShowValueStringBuiltinParameters.Add(CType(-1140400, BuiltInParameter))
        ShowValueStringBuiltinParameters.Add(BuiltInParameter.ELEM_FAMILY_PARAM)
        ShowValueStringBuiltinParameters.Add(CType(-1005163, BuiltInParameter))
        ShowValueStringBuiltinParameters.Add(CType(-1011002, BuiltInParameter))
        ShowValueStringBuiltinParameters.Add(CType(-1011003, BuiltInParameter))

        IgnoredBuiltinParametersForInstanz = New List(Of BuiltInParameter)
        IgnoredBuiltinParametersForInstanz.Add(CType(-1005199, BuiltInParameter))
        IgnoredBuiltinParametersForInstanz.Add(BuiltInParameter.ELEM_CATEGORY_PARAM_MT)
        IgnoredBuiltinParametersForInstanz.Add(CType(-1002002, BuiltInParameter))
        IgnoredBuiltinParametersForInstanz.Add(CType(-1002001, BuiltInParameter))
        IgnoredBuiltinParametersForInstanz.Add(CType(-1010105, BuiltInParameter))

        IgnoredBuiltinParametersForType = New List(Of BuiltInParameter)
        IgnoredBuiltinParametersForType.Add(CType(-1005199, BuiltInParameter))
        IgnoredBuiltinParametersForType.Add(BuiltInParameter.ELEM_CATEGORY_PARAM_MT)
        IgnoredBuiltinParametersForType.Add(BuiltInParameter.ELEM_TYPE_PARAM)
        IgnoredBuiltinParametersForType.Add(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)

        CategoriesWithAnalyticalModel = New List(Of BuiltInCategory)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_StructuralColumns)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_StructuralFoundation)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_StructuralFraming)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_StructuralFramingSystem)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_StructuralTruss)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_Walls)
        CategoriesWithAnalyticalModel.Add(BuiltInCategory.OST_Floors)
    End Sub


End Class
End Namespace
