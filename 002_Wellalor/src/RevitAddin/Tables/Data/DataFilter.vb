' Records cell alignment and border settings from a DevExpress spreadsheet as plain property
' values and writes them back later. Each class pairs SaveFrom, which reads the spreadsheet
' object, with ApplyTo, which copies the stored values onto another object of the same type.
Option Explicit On

Imports System.Reflection

Namespace Wellalor.RevitAddin.Tables.Data

    Public Class AlignmentFormat
        Public Property Horizontal As DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment
        Public Property Indent As Integer
        Public Property RotationAngle As Integer
        Public Property ShrinkToFit As Boolean
        Public Property Vertical As DevExpress.Spreadsheet.SpreadsheetVerticalAlignment
        Public Property WrapText As Boolean

        Public Sub SaveFrom(ByVal align As DevExpress.Spreadsheet.Alignment)
            Dim pinfo As PropertyInfo
            For Each pinfo In Me.GetType().GetProperties()

                ' Values are copied by matching names. Every public property declared on this
                ' class needs a same-named, compatible property on Alignment; otherwise
                ' GetProperty returns Nothing and the call throws.
                pinfo.SetValue(Me, GetType(DevExpress.Spreadsheet.Alignment).GetProperty(pinfo.Name).GetValue(align))
            Next
        End Sub
        Public Sub ApplyTo(ByVal align As DevExpress.Spreadsheet.Alignment)
            Dim pinfo As PropertyInfo
            For Each pinfo In Me.GetType().GetProperties()

                ' This mirrors SaveFrom. A property added here that Alignment lacks, or cannot
                ' set, breaks both methods.
                GetType(DevExpress.Spreadsheet.Alignment).GetProperty(pinfo.Name).SetValue(align, pinfo.GetValue(Me))
            Next
        End Sub
    End Class
    Public Class BorderFormat
        Public Property Color As Integer
        Public Property LineStyle As DevExpress.Spreadsheet.BorderLineStyle
        Public Sub SaveFrom(ByVal border As DevExpress.Spreadsheet.Border)
            ' The color is kept as a packed ARGB integer so that ApplyTo can rebuild the same
            ' color with FromArgb.
            Me.Color = border.Color.ToArgb
            Me.LineStyle = border.LineStyle
        End Sub
        Public Sub ApplyTo(ByVal border As DevExpress.Spreadsheet.Border)
            border.Color = System.Drawing.Color.FromArgb(Me.Color)
            border.LineStyle = Me.LineStyle
        End Sub
    End Class

End Namespace
