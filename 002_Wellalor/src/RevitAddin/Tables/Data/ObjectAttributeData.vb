Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Data
    Public Class ObjectAttributeData
        Public Property Attribute As ObjectAttribute
        Public Property Cell As Cell
        Public Property Value As Object
        Public Property Exception As Exception
        ''' <summary> Sheet column index of the cell. </summary>
        Public Property Column As Integer
        Public Function SaveData(obj As Object, ignoreNullOrEmpty As Boolean) As Boolean
            ' Reset so an earlier save's error does not linger.
            Me.Exception = Nothing
            If (ignoreNullOrEmpty) Then
                ' Nothing counts as empty; skipped values leave the object unchanged and return
                ' False.
                If String.IsNullOrEmpty(CType(Me.Value, String)) Then
                    Return False
                End If
            End If
            Return Me.Attribute.SetValue(obj, Me.Value)
        End Function
    End Class
End Namespace
