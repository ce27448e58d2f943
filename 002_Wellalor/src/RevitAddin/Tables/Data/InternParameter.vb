' Wraps a Revit built-in parameter id as an element parameter, reading its value from an element
' by that id and defaulting its name to Revit's display label.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic.FileIO

Namespace Wellalor.RevitAddin.Tables.Data
Public Class InternParameter
    Inherits ElementParameter
    Public Property BuiltinParameter As BuiltInParameter
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        ' Reached only when the base comparison passes, so two instances are equal only if the
        ' inherited fields and the built-in id both match.
        If Me.BuiltinParameter <> CType(obj, InternParameter).BuiltinParameter Then Return False
        Return True
    End Function
    Public Overrides Function ToString() As String
        Dim Result = MyBase.ToString()
        ' Appends a second line naming the enum member to the base description.
        Result &= vbLf & "InternParameter: " & CType(Me.BuiltinParameter, System.Enum).ToString()
        Return Result
    End Function
    Public Overrides Function GetParameter(ByVal element As Element) As Autodesk.Revit.DB.Parameter
        ' The lookup is by built-in id on whichever element is passed in.
        Return element.Parameter(Me.BuiltinParameter)
    End Function
    Public Shared Function Create(ByVal builtinparam As BuiltInParameter, ByVal paramType As ParameterType, Optional ByVal source As AttributeSource = AttributeSource.Element,
                                  Optional ByVal obligatory As Boolean = False) As InternParameter
        Dim newparam As New InternParameter
        newparam.BuiltinParameter = builtinparam
        Try
            ' If the label lookup throws, the error is ignored, Name keeps its prior value, and
            ' creation still finishes.
            newparam.Name = Autodesk.Revit.DB.LabelUtils.GetLabelFor(builtinparam)
        Catch ex As Exception
        End Try
        newparam.ParameterType = paramType
        newparam.Source = source
        newparam.IsRequired = obligatory
        Return newparam
    End Function
End Class
End Namespace
