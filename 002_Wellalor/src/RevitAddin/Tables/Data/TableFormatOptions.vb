Imports Wellalor.RevitAddin.Tables.Interfaces

Namespace Wellalor.RevitAddin.Tables.Data

    ''' <summary>
    ''' Formatting properties of the table
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TableFormatOptions

#Region "Properties"

        ''' <summary>
        ''' Format of the header (first) row
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HeaderStyle() As RangeFormat

        Public Sub New()
            HeaderStyle = New RangeFormat()
            FooterStyle = New RangeFormat()
            GroupHeaderStyle = New RangeFormat()
            GroupFooterStyle = New RangeFormat()
            GroupBlankStyle = New RangeFormat()
            EvenRowStyle = New RangeFormat()
            OddRowStyle = New RangeFormat()
        End Sub

        ''' <summary>
        ''' Format of the footer (last) rows
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FooterStyle() As RangeFormat

        ''' <summary>
        ''' Format of the group header rows
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupHeaderStyle() As RangeFormat

        ''' <summary>
        ''' Format of the group footer row
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupFooterStyle() As RangeFormat

        ''' <summary>
        ''' Format of the group blank row
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupBlankStyle() As RangeFormat

        ''' <summary>
        ''' Format of the even rows (2nd, 4th, ...)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EvenRowStyle() As RangeFormat

        ''' <summary>
        ''' Format of the odd data rows (3rd, 5th, ...)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OddRowStyle() As RangeFormat

        ''' <summary>
        ''' Show gridlines on the sheet
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ShowGridLines() As Boolean

        ''' <summary>
        ''' Show heading on the sheet
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ShowSheetHeadings() As Boolean

        ''' <summary>
        ''' Integers default to 0 when never set.
        ''' </summary>
        Public Property SplitTopPosition() As Integer
        Public Property SplitLeftPosition() As Integer

        ''' <summary>
        ''' Borders around the table
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OuterBorder() As BordersFormat

        ''' <summary>
        ''' Borders inside table
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataInsideBorder() As BordersFormat

#End Region

#Region "Methods"

        ''' <summary>
        ''' Clear all borders
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearBorder()
            ' The table-level borders are dropped entirely. The row styles below are kept and only
            ' their Borders cleared, so their other settings survive. ShowGridLines and
            ' ShowSheetHeadings are left unchanged.
            OuterBorder = Nothing
            DataInsideBorder = Nothing
            ' All seven row styles must be set before calling. A Nothing style throws a
            ' NullReferenceException, and the borders cleared before it stay cleared.
            HeaderStyle.Borders = Nothing
            FooterStyle.Borders = Nothing
            GroupBlankStyle.Borders = Nothing
            GroupFooterStyle.Borders = Nothing
            GroupHeaderStyle.Borders = Nothing
            EvenRowStyle.Borders = Nothing
            OddRowStyle.Borders = Nothing
        End Sub

#End Region

    End Class

End Namespace
