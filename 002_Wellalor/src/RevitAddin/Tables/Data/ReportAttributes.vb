Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary> Columns the type reports share. </summary>
    Public NotInheritable Class ReportAttributes
        ''' <summary> The type name parameter of the element, a text column. </summary>
        Public Shared Function CreateTypeNameAttribute() As ObjectAttribute
            Return InternParameter.Create(CType(-1002002, BuiltInParameter), ParameterType.Text, AttributeSource.Element, False)
        End Function
    End Class
End Namespace
