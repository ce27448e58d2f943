Imports Wellalor.RevitAddin.Tables.Interfaces

Namespace Wellalor.RevitAddin.Tables.Data

    ''' <summary>
    ''' Formatting options for table columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TableColumnFormatOptions

#Region "Properties"

        ''' <summary>
        ''' Style applied on header row
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HeaderFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on footer rows
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FooterFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on group header
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupHeaderFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on group footer
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupFooterFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on group blank row
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GroupBlankFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on even data rows
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EvenRowFormatting() As CellFormat

        ''' <summary>
        ''' Style applied on odd data rows
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OddRowFormatting() As CellFormat

#End Region

#Region "Ctor"

        ''' <summary>
        ''' Friend constructor
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub New()
            'Do nothing
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' De-allocate any resources
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Clear()
            ' Every style is reset to Nothing, the same state a new instance has because the
            ' Friend constructor sets nothing. Only the references are dropped and nothing is
            ' disposed, so CellFormat objects still held elsewhere remain usable. Code reading
            ' these properties afterwards must handle Nothing for each of the seven.
            HeaderFormatting = Nothing
            FooterFormatting = Nothing
            GroupHeaderFormatting = Nothing
            GroupBlankFormatting = Nothing
            GroupFooterFormatting = Nothing
            EvenRowFormatting = Nothing
            OddRowFormatting = Nothing
        End Sub

#End Region

    End Class

End Namespace
