' Describes a project parameter by its name, parameter type and source. Create builds it from a
' Revit Definition, and GetParameter finds the matching parameter on an element by name.
Namespace Wellalor.RevitAddin.Tables.Data

    Public Class ProjectParameter
        Inherits ElementParameter
        ''' <summary>
        ''' Get the parameter from the element by its name
        ''' </summary>
        ''' <param name="element"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetParameter(ByVal element As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Parameter
            ' The lookup is by name only, so the element's parameter is found through the same
            ' Name that Create copied from the definition.
            Return element.LookupParameter(Name)
        End Function


        Public Shared Function Create(ByVal paramDef As Autodesk.Revit.DB.Definition, Optional ByVal source As AttributeSource = AttributeSource.Element) As ProjectParameter
            Dim param As New ProjectParameter()
            param.Name = paramDef.Name
            param.ParameterType = paramDef.ParameterType
            param.Source = source
            Return param
        End Function
    End Class
End Namespace
