Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary> Kind of a worksheet row of a table; each kind has its own format. </summary>
    Public Enum RowType
        Header
        Footer
        SortGroupHeader
        SortGroupData
        SortGroupFooter
        GrandTotalHeader
        GrandTotal
        OddDataRow
        EvenDataRow
        CategoryRow
        SummaryRow
        FlaggedRow
        BottomRow
    End Enum
End Namespace
