' Describes a shared parameter by its GUID as well as its name, parameter type and source. Either
' Create overload builds it, one from a SharedParameterElement and the other from a GUID plus a
' Definition. Equality and the text form extend the base class with the GUID. GetParameter finds
' the parameter on an element by GUID rather than by name.
Namespace Wellalor.RevitAddin.Tables.Data

    Public Class SharedParameter
        Inherits ElementParameter
        ''' <summary>
        ''' The GUID of the shared parameter
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Guid() As System.Guid
        Public Overrides Function Equals(obj As Object) As Boolean
            If (Not MyBase.Equals(obj)) Then
                Return False
            End If
            ' This line runs only when the base comparison holds, so two shared parameters are
            ' equal only when their GUIDs also match.
            Dim guidMatches As Boolean = Guid.Equals(CType(obj, SharedParameter).Guid)
            Return guidMatches
        End Function

        Public Overrides Function ToString() As String
            Dim str As String = MyBase.ToString()
            ' The GUID follows the base text after a tab, in the default hyphenated Guid form.
            str += vbTab + Guid.ToString()
            Return str
        End Function
        Public Shared Function Create(ByVal sharedParam As Autodesk.Revit.DB.SharedParameterElement, Optional ByVal source As AttributeSource = AttributeSource.Element) As SharedParameter
            Dim param As New SharedParameter()
            param.Guid = sharedParam.GuidValue
            param.Name = sharedParam.GetDefinition.Name
            param.ParameterType = sharedParam.GetDefinition.ParameterType
            param.Source = source
            Return param
        End Function
        Public Shared Function Create(ByVal guid As System.Guid, ByVal paramdef As Autodesk.Revit.DB.Definition, Optional ByVal source As AttributeSource = AttributeSource.Element) As SharedParameter
            Dim param As New SharedParameter()
            param.Guid = guid
            param.Name = paramdef.Name
            param.ParameterType = paramdef.ParameterType
            param.Source = source
            Return param
        End Function

        ''' <summary>
        ''' Get the parameter from the element
        ''' </summary>
        ''' <param name="element"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetParameter(ByVal element As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Parameter
            ' The lookup is by GUID, so the parameter is found by its identity even when its name
            ' differs from the stored Name.
            Dim param As Autodesk.Revit.DB.Parameter = element.Parameter(Guid)
            Return param
        End Function
    End Class

End Namespace
