' Pairs a column index in the active table with one in the comparing table.
Namespace Wellalor.RevitAddin.Tables

    Public Class CompTableMapping

        Public Property ActiveTableColumnIndex As Integer
        Public Property ComparingTableColumnIndex As Integer


    End Class
End Namespace
