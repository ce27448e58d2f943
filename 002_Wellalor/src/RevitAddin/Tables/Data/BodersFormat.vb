' Copies spreadsheet border and cell formatting from DevExpress ranges into plain objects and
' writes it back to ranges. BordersFormat holds six BorderFormat parts and CellFormat holds
' alignment, fill, font, protection and a number-format string. Each class is filled by a shared
' ReadFrom and replayed by an instance ApplyTo, so a format read from one range can later be
' applied to another.
Imports DevExpress.Office
Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Data
    Public Class BordersFormat
        Property TopBorder As BorderFormat
        Property BottomBorder As BorderFormat
        Property LeftBorder As BorderFormat
        Property RightBorder As BorderFormat
        Property InsideHorizontalBorders As BorderFormat
        Property InsideVerticalBorders As BorderFormat

        ''' <summary> The six borders are created up front because ReadFrom calls SaveFrom on them. </summary>
        Public Sub New()
            TopBorder = New BorderFormat
            BottomBorder = New BorderFormat
            LeftBorder = New BorderFormat
            RightBorder = New BorderFormat
            InsideHorizontalBorders = New BorderFormat
            InsideVerticalBorders = New BorderFormat
        End Sub

        ''' <summary>
        ''' Reads only the outer edge by cutting a one-cell-wide strip along each side and taking
        ''' the matching border of that strip. For B2:D5 (columns 1–3, rows 1–4), the top strip is
        ''' FromLTRB(1, 1, 3, 1), which is B2:D2, and the left strip is B2:B5. The inside borders
        ''' stay as freshly constructed BorderFormat objects.
        ''' </summary>
        Public Shared Function ReadFromOuterBorder(range As Range) As BordersFormat
            Dim result As New BordersFormat
            Dim sheet As Worksheet = range.Worksheet
            result.TopBorder.SaveFrom(sheet.Range.FromLTRB(range.LeftColumnIndex, range.TopRowIndex, range.RightColumnIndex, range.TopRowIndex).Borders.TopBorder)
            result.BottomBorder.SaveFrom(sheet.Range.FromLTRB(range.LeftColumnIndex, range.BottomRowIndex, range.RightColumnIndex, range.BottomRowIndex).Borders.BottomBorder)
            result.LeftBorder.SaveFrom(sheet.Range.FromLTRB(range.LeftColumnIndex, range.TopRowIndex, range.LeftColumnIndex, range.BottomRowIndex).Borders.LeftBorder)
            result.RightBorder.SaveFrom(sheet.Range.FromLTRB(range.RightColumnIndex, range.TopRowIndex, range.RightColumnIndex, range.BottomRowIndex).Borders.RightBorder)
            Return result
        End Function

        ''' <summary>
        ''' The flags choose which group is copied. onlyOuter skips the two inside borders and
        ''' onlyInside skips the four edges. Passing both as true returns a result whose parts are
        ''' all left in their constructed state.
        ''' </summary>
        Public Shared Function ReadFrom(borders As DevExpress.Spreadsheet.Borders, Optional onlyOuter As Boolean = False, Optional onlyInside As Boolean = False) As BordersFormat
            Dim result As New BordersFormat

            With result
                If Not onlyInside Then
                    .TopBorder.SaveFrom(borders.TopBorder)
                    .BottomBorder.SaveFrom(borders.BottomBorder)
                    .LeftBorder.SaveFrom(borders.LeftBorder)
                    .RightBorder.SaveFrom(borders.RightBorder)

                End If

                If Not onlyOuter Then
                    .InsideHorizontalBorders.SaveFrom(borders.InsideHorizontalBorders)
                    .InsideVerticalBorders.SaveFrom(borders.InsideVerticalBorders)
                End If
            End With

            Return result
        End Function

        ''' <summary>
        ''' Uses the same flag meanings as ReadFrom, so the same pair of flags limits writing to the
        ''' same border group. With both flags true, nothing is written.
        ''' </summary>
        Public Sub ApplyTo(borders As DevExpress.Spreadsheet.Borders, Optional onlyOuter As Boolean = False, Optional onlyInside As Boolean = False)
            With Me
                If Not onlyInside Then
                    .TopBorder.ApplyTo(borders.TopBorder)
                    .BottomBorder.ApplyTo(borders.BottomBorder)
                    .LeftBorder.ApplyTo(borders.LeftBorder)
                    .RightBorder.ApplyTo(borders.RightBorder)
                End If
                If Not onlyOuter Then
                    .InsideHorizontalBorders.ApplyTo(borders.InsideHorizontalBorders)
                    .InsideVerticalBorders.ApplyTo(borders.InsideVerticalBorders)
                End If
            End With
        End Sub
    End Class

    ''' <summary>
    ''' The four part objects are created in the constructor because ReadFrom and ApplyTo call into
    ''' them directly. NumberFormat stays Nothing until ReadFrom sets it.
    ''' </summary>
    Public Class CellFormat
        Public Sub New()
            Me.Alignment = New AlignmentFormat
            Me.Fill = New FillFormat
            Me.Font = New FontFormat
            Me.Protection = New ProtectionFormat
        End Sub

        Property Alignment As AlignmentFormat
        Property Fill As FillFormat
        Property Font As FontFormat
        Property NumberFormat As String
        Property Protection As ProtectionFormat

        Public Shared Function ReadFrom(range As Range) As CellFormat
            Dim result As New CellFormat
            With result
                .Alignment.SaveFrom(range.Alignment)
                .Fill.SaveFrom(range.Fill)
                .Font.SaveFrom(range.Font)
                .NumberFormat = range.NumberFormat
                .Protection.SaveFrom(range.Protection)
            End With

            Return result
        End Function

        ''' <summary>
        ''' Writes every part through one Formatting object obtained from BeginUpdateFormatting. The
        ''' changes reach the range when EndUpdateFormatting is called with that same object, so
        ''' each property must be set between the two calls.
        ''' </summary>
        Public Sub ApplyTo(range As DevExpress.Spreadsheet.Range)
            With Me
                Dim formating As DevExpress.Spreadsheet.Formatting = range.BeginUpdateFormatting
                .Alignment.ApplyTo(formating.Alignment)
                .Fill.ApplyTo(formating.Fill)
                .Font.ApplyTo(formating.Font)
                formating.NumberFormat = .NumberFormat
                .Protection.ApplyTo(formating.Protection)

                range.EndUpdateFormatting(formating)
            End With
        End Sub
    End Class
End Namespace
