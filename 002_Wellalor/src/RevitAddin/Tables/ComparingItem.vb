' Pairs a row index with the string that row is compared by.
Namespace Wellalor.RevitAddin.Tables

    Public Class ComparingItem

        Public Property RowIndex As Integer
        Public Property CompareString As String

    End Class
End Namespace
