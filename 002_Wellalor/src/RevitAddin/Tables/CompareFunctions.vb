Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables
    ''' <summary> Row values and marks for comparing the tables of two sheets by key. </summary>
    Public Module CompareFunctions

        ''' <summary>
        ''' The texts of the row's mapped cells joined into one string; activeTable picks the
        ''' mappings' active-table columns, otherwise their comparing-table columns.
        ''' </summary>
        Public Function GetRowValues(sheet As Worksheet, rowIndex As Integer, mappings As List(Of CompTableMapping), activeTable As Boolean) As String
            Return String.Join(ChrW(31), mappings.Select(
                Function(m) sheet(rowIndex, If(activeTable, m.ActiveTableColumnIndex, m.ComparingTableColumnIndex)).Value.ToString()))
        End Function

        ''' <summary>
        ''' Fills the row's cells between the two columns: changed rows yellow, rows found on one
        ''' side only red.
        ''' </summary>
        Public Sub MarkRow(sheet As Worksheet, changed As Boolean, rowIndex As Integer, leftColumn As Integer, rightColumn As Integer)
            sheet.Range.FromLTRB(leftColumn, rowIndex, rightColumn, rowIndex).Fill.BackgroundColor =
                If(changed, System.Drawing.Color.LightYellow, System.Drawing.Color.LightSalmon)
        End Sub
    End Module
End Namespace
