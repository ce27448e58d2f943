' Pairs an enum value with its display label from LabelHelper.GetLabelFor. Its shared factories
' turn whole enums, or a given set of values, into lists of such pairs. The class's own T plays no
' part in the shared factories, which build items of their own concrete enum type whatever T is.
Imports DevExpress.Spreadsheet.Charts
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Logger

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class EnumDisplayItem(Of T)
        Public Sub New(id As T, name As String)
            Me.ID = id
            Me.Name = name
        End Sub

        Public Property ID As T
        Public Property Name As String

        ''' <summary>
        ''' Items follow the order Enum.GetValues returns, which is by underlying value, and every
        ''' member is included.
        ''' </summary>
        Public Shared Function GetCalculationTypes() As List(Of EnumDisplayItem(Of CalculationType))
            Dim ga = New List(Of EnumDisplayItem(Of CalculationType))
            For Each calcType As CalculationType In [Enum].GetValues(GetType(CalculationType))
                ga.Add(New EnumDisplayItem(Of CalculationType)(calcType, LabelHelper.GetLabelFor(calcType)))
            Next

            Return ga
        End Function

        Public Shared Function GetAttributeFilterTypes() As List(Of EnumDisplayItem(Of AttributeFilterType))
            Dim fa = New List(Of EnumDisplayItem(Of AttributeFilterType))
            For Each filterType As AttributeFilterType In [Enum].GetValues(GetType(AttributeFilterType))
                ' Invalid is left out, so it never appears as a choice.
                If filterType <> AttributeFilterType.Invalid Then
                    fa.Add(New EnumDisplayItem(Of AttributeFilterType)(filterType, LabelHelper.GetLabelFor(filterType)))
                End If
            Next

            Return fa
        End Function

        ''' <summary>
        ''' Keeps the caller's order and any duplicates, dropping only Invalid; passing no values
        ''' gives an empty list.
        ''' </summary>
        Public Shared Function GetAttributeFilterTypes(ParamArray values() As AttributeFilterType) As List(Of EnumDisplayItem(Of AttributeFilterType))
            Dim fa = New List(Of EnumDisplayItem(Of AttributeFilterType))
            For Each filterType As AttributeFilterType In values
                If filterType <> AttributeFilterType.Invalid Then
                    fa.Add(New EnumDisplayItem(Of AttributeFilterType)(filterType, LabelHelper.GetLabelFor(filterType)))
                End If
            Next
            Return fa
        End Function

        Public Shared Function GetFilterScopeTypes() As List(Of EnumDisplayItem(Of FilterScope))
            Dim fa = New List(Of EnumDisplayItem(Of FilterScope))
            ' Unlike the filter types, no scope value is skipped here.
            For Each filterScopeEnum As FilterScope In [Enum].GetValues(GetType(FilterScope))
                fa.Add(New EnumDisplayItem(Of FilterScope)(filterScopeEnum, LabelHelper.GetLabelFor(filterScopeEnum)))
            Next

            Return fa
        End Function

        Public Shared Function GetChartTypes() As List(Of EnumDisplayItem(Of ChartType))
            Dim ga = New List(Of EnumDisplayItem(Of ChartType))()
            For Each chartTypeValue As ChartType In [Enum].GetValues(GetType(ChartType))
                ga.Add(New EnumDisplayItem(Of ChartType)(chartTypeValue, LabelHelper.GetLabelFor(chartTypeValue)))
            Next

            ' Sorted by label text rather than by value. OrderBy is stable, so items with equal
            ' labels keep their value order.
            Return ga.OrderBy(Function(it) it.Name).ToList()
        End Function


    End Class

End Namespace
