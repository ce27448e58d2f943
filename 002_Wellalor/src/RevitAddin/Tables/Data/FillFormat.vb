' Holds a DevExpress spreadsheet fill as plain values: fill type, pattern type, and the background
' and pattern colors as ARGB integers. SaveFrom reads a live Fill into these properties, and
' ApplyTo writes them onto another Fill, so a fill captured from one cell can be reproduced on
' another later.
Namespace Wellalor.RevitAddin.Tables.Data

    ''' <summary>
    ''' Class for fill
    ''' </summary>
    Public Class FillFormat
        ''' <summary>
        ''' BackgroundColor
        ''' </summary>
        Public Property BackgroundColor As Integer

        ''' <summary>
        ''' FillType
        ''' </summary>
        Public Property FillType As DevExpress.Spreadsheet.FillType

        ''' <summary>
        ''' PatternColor
        ''' </summary>
        Public Property PatternColor As Integer

        ''' <summary>
        ''' PatternType
        ''' </summary>
        Public Property PatternType As DevExpress.Spreadsheet.PatternType

        ''' <summary>
        ''' SaveFrom
        ''' </summary>
        Public Sub SaveFrom(obj As DevExpress.Spreadsheet.Fill)
            Me.FillType = obj.FillType
            Me.PatternType = obj.PatternType

            ' ToArgb packs alpha, red, green and blue into one 32-bit Integer, and FromArgb in
            ' ApplyTo unpacks the same value, so all four channels survive the round trip.
            Me.BackgroundColor = obj.BackgroundColor.ToArgb()
            Me.PatternColor = obj.PatternColor.ToArgb()
        End Sub

        ''' <summary>
        ''' ApplyTo
        ''' </summary>
        Public Sub ApplyTo(obj As DevExpress.Spreadsheet.Fill)
            obj.FillType = Me.FillType
            obj.PatternType = Me.PatternType

            obj.BackgroundColor = System.Drawing.Color.FromArgb(Me.BackgroundColor)
            obj.PatternColor = System.Drawing.Color.FromArgb(Me.PatternColor)
        End Sub
    End Class
End Namespace
