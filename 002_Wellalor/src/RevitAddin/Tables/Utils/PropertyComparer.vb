Imports System.ComponentModel
Imports System.Reflection

Namespace Wellalor.RevitAddin.Tables.Utils
    ''' <summary>
    ''' Orders items of T by the value of one property, in the direction held in the sort direction
    ''' field. Compare reads both values by reflection through GetPropertyValue, then passes them to
    ''' CompareAscending or to its negation, CompareDescending. Equals and GetHashCode use the
    ''' items' own methods, not the property value.
    ''' </summary>
    Public Class PropertyComparer(Of T)
        Inherits Comparer(Of T)
        ''' <summary>
        ''' Only its Name is used, to find the matching property on each item.
        ''' </summary>
        Private m_propertyDescriptor As PropertyDescriptor
        ''' <summary>
        ''' Any value other than Ascending gives descending order.
        ''' </summary>
        Private m_sortDirection As ListSortDirection
        Public Overrides Function Compare(ByVal xWord As T, ByVal yWord As T) As Integer
            ' Each property is looked up by name on the item's runtime type, not on T.
            Dim xValue = GetPropertyValue(xWord, m_propertyDescriptor.Name)
            Dim yValue = GetPropertyValue(yWord, m_propertyDescriptor.Name)

            If m_sortDirection = ListSortDirection.Ascending Then
                Return Me.CompareAscending(xValue, yValue)
            Else
                Return Me.CompareDescending(xValue, yValue)
            End If
        End Function

        Public Overloads Function Equals(ByVal xWord As T, ByVal yWord As T) As Boolean
            Return xWord.Equals(yWord)
        End Function

        Public Overloads Function GetHashCode(ByVal obj As T) As Integer
            Return obj.GetHashCode()
        End Function
        Private Function CompareAscending(a As Object, b As Object) As Integer
            Dim result As Integer

            ' Order of fallback: IComparable, then equality as 0, then Nothing before any value, then
            ' comparing ToString text.
            If TypeOf a Is IComparable Then
                ' b is passed as is, so how a Nothing or differently typed b compares is up to a's
                ' own CompareTo.
                result = CType(a, IComparable).CompareTo(b)
            ElseIf Object.Equals(a, b) Then
                result = 0
            ElseIf a Is Nothing Then
                result = -1
            ElseIf b Is Nothing Then
                result = 1
            Else
                ' This compares text, so values whose ToString gives "10" sort before values
                ' giving "9".
                result = a.ToString().CompareTo(b.ToString())
            End If

            Return result
        End Function
        Private Function CompareDescending(a As Object, b As Object) As Integer
            ' Negating the ascending result reverses order and keeps ties at 0.
            Return CompareAscending(a, b) * -1
        End Function
        Private Function GetPropertyValue(ByVal item As T, ByVal propName As String) As Object
            ' If no public property has this name, GetProperty returns Nothing and the GetValue
            ' call then throws.
            Dim prop As PropertyInfo = item.GetType().GetProperty(propName)
            Return prop.GetValue(item, Nothing)
        End Function
    End Class
End Namespace
