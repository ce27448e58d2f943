Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary>
    ''' The extra columns each special list offers for its element class.
    ''' </summary>
    Public NotInheritable Class SpecialListAttributes

        ''' <summary>
        ''' Builds one ClassProperty attribute per name, in the order given, each read from the
        ''' element itself. It returns a fresh list, so a caller can append to it as
        ''' GetAllFamilyPropertiesList does; no names give an empty list.
        ''' </summary>
        Private Shared Function Properties(type As Type, ParamArray names As String()) As List(Of ObjectAttribute)
            Return names.Select(Function(n) CType(ClassProperty.Create(type, n, Nothing, False, AttributeSource.Element, Nothing), ObjectAttribute)).ToList()
        End Function

        Public Shared Function GetAllViewBasicPropertiesList() As List(Of ObjectAttribute)
            Return Properties(GetType(View), "IsTemplate", "Title")
        End Function

        Public Shared Function GetAllMaterialPropertiesList() As List(Of ObjectAttribute)
            Return Properties(GetType(Material), "MaterialClass", "Transparency")
        End Function

        ''' <summary>
        ''' Sheets get no class properties here, only two special parameters: the placed views and
        ''' their count.
        ''' </summary>
        Public Shared Function GetAllSheetPropertiesList() As List(Of ObjectAttribute)
            Return New List(Of ObjectAttribute) From {SpecialParameter.Create(SpecialParameterType.Sheet_PlacedViews),
                                                      SpecialParameter.Create(SpecialParameterType.Sheet_CountOfViews)}
        End Function

        Public Shared Function GetAllFamilyPropertiesList() As List(Of ObjectAttribute)
            ' The FamilyCategory property comes first and the instance-count parameter is appended
            ' after it, which fixes the order of the two columns.
            Dim result As List(Of ObjectAttribute) = Properties(GetType(Family), "FamilyCategory")
            result.Add(SpecialParameter.Create(SpecialParameterType.CountOfInstance))
            Return result
        End Function

        ''' <summary>
        ''' A single-property list for graphics styles, using the same helper as views and
        ''' materials.
        ''' </summary>
        Public Shared Function GetAllGraphicsStylePropertiesList() As List(Of ObjectAttribute)
            Return Properties(GetType(GraphicsStyle), "GraphicsStyleCategory")
        End Function
    End Class
End Namespace
