' Holds the settings for one area report: its title, two header labels, area totals keyed by
' string, a report kind, two parameter definitions and a filter value.
Namespace Wellalor.RevitAddin.Tables
    Public Class AreaReportOptions

        Public Enum AreaReportType
            GroupReport = 0
            FilterReport = 1
        End Enum

        Public Property ReportTitle As String
        Public Property HeaderName As String
        Public Property HeaderNumber As String
        ''' <summary>
        ''' Each key maps to one Double total, since a Dictionary never holds a duplicate key.
        ''' </summary>
        Public Property ReportAreas As Dictionary(Of String, Double)
        Public Property ReportType As AreaReportType
        Public Property GroupingParameter As Autodesk.Revit.DB.Definition
        Public Property FitleringParameter As Autodesk.Revit.DB.Definition
        Public Property FilterValue As String
    End Class
End Namespace
