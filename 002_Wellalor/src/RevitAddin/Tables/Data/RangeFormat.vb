' Captures a DevExpress spreadsheet range's style name, row height and borders, and reapplies them
' to another range. SetFormat reads the values and ApplyTo writes them.
Imports DevExpress.Spreadsheet
Namespace Wellalor.RevitAddin.Tables.Data
Public Class RangeFormat
    Public Const DefaultStyleName As String = "Normal"
    Public Property StyleName As String
    Public Property Rowheight As Double
    Public Property Borders As BordersFormat

    Public Sub New()
        StyleName = DefaultStyleName
        Rowheight = 0
    End Sub

    Public Sub SetFormat(ByVal range As Range)
        Borders = BordersFormat.ReadFrom(range.Borders, False, False)
        ' Style and row height are read only from the range's first cell.
        Dim c = range(0)
        StyleName = If(c.Style Is Nothing, DefaultStyleName, c.Style.Name)
        Rowheight = c.RowHeight
    End Sub

    Public Sub ApplyTo(ByVal range As Range)
        Dim st As Style
        ' Uses the built-in Normal style when the target workbook has no style with the stored
        ' name.
        If Not range.Worksheet.Workbook.Styles.Contains(Me.StyleName) Then
            st = range.Worksheet.Workbook.Styles(BuiltInStyleId.Normal)
        Else
            st = range.Worksheet.Workbook.Styles(Me.StyleName)
        End If
        range.Style = st

        Dim pf As Formatting
        ' Zero, the constructor default, leaves the target's row height unchanged.
        If Rowheight > 0 Then
            range.RowHeight = Rowheight
        End If
        If Borders IsNot Nothing Then
            ' Borders are written inside a Begin/EndUpdateFormatting pair, so they are committed
            ' together.
            pf = range.BeginUpdateFormatting()
            Borders.ApplyTo(pf.Borders, False, False)
            range.EndUpdateFormatting(pf)
        End If

    End Sub
End Class
End Namespace
