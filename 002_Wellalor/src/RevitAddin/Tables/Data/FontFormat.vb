' Copies a DevExpress SpreadsheetFont's settings into plain properties and back. SaveFrom and
' ApplyTo use reflection over this class's public properties and match each one by name to a
' SpreadsheetFont property. Any property added here therefore needs a same-named SpreadsheetFont
' property of a compatible type; otherwise GetProperty returns Nothing and the call on it throws.
' The constructor gives defaults for name, size and color.
Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Data

    Partial Public Class FontFormat
        ''' <summary>
        ''' Font name
        ''' </summary>
        Public Property Name As String

        ''' <summary>
        ''' Font color
        ''' </summary>
        Public Property Color As Integer
        Public Property Size As Double
        Public Property FontStyle As SpreadsheetFontStyle

        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Script As ScriptType
        Public Property Strikethrough As Boolean
        Public Property UnderlineType As UnderlineType

        Public Sub New()
            BindProperties()
        End Sub

        ''' <summary> A new format stands for plain black text in the reports' font until SaveFrom reads a cell's font. </summary>
        Private Sub BindProperties()
            Name = My.Resources.Labels.Font
            Size = 10
            Color = System.Drawing.Color.Black.ToArgb()
        End Sub

        Public Sub SaveFrom(font As SpreadsheetFont)
            For Each propertyInfo In Me.[GetType]().GetProperties()
                ' Color is skipped because the font exposes a System.Drawing.Color while this
                ' class stores an Integer, so it is converted after the loop.
                If propertyInfo.Name = "Color" Then
                    Continue For
                End If

                propertyInfo.SetValue(Me, GetType(SpreadsheetFont).GetProperty(propertyInfo.Name).GetValue(font))
            Next

            Me.Color = font.Color.ToArgb()
        End Sub

        Public Sub ApplyTo(font As SpreadsheetFont)
            For Each propertyInfo In Me.[GetType]().GetProperties()
                If propertyInfo.Name = "Color" Then
                    Continue For
                End If

                GetType(SpreadsheetFont).GetProperty(propertyInfo.Name).SetValue(font, propertyInfo.GetValue(Me))
            Next

            font.Color = System.Drawing.Color.FromArgb(Me.Color)
        End Sub
    End Class
End Namespace
