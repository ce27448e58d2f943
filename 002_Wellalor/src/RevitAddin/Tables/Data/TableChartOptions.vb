' Plain mutable settings with no logic of their own: an on/off flag, a spreadsheet chart type, a
' dock position, two column IDs, a chart ID and a distance, with Boolean and Integer values False
' or 0 until set.
Imports Wellalor.RevitAddin.Tables.Data
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Charts

Namespace Wellalor.RevitAddin.Tables.Data

    Public Class TableChartOptions

        Public Property Enabled As Boolean

        Public Property ChartType As ChartType

        Public Property Position As DockPosition

        Public Property DescriptionColumnID As Integer

        Public Property ValueColumnID As Integer

        Public Property ChartID As Integer

        Public Property DistanceToTable As Integer

    End Class

End Namespace
