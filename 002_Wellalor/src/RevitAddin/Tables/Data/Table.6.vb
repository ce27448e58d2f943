' Holds the helper types used to sort and group table rows. RowData pairs a row index with its
' cell values, RowComparer orders RowData objects by the sort columns, and RowGroup records a set
' of rows with their first and last positions and header texts.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows
Imports Autodesk.Revit.DB.Architecture
Imports DicomRt = Autodesk.Revit.DB.ExtensibleStorage

Imports QlmLicenseLib
Imports Wellalor.RevitAddin.Tables.Data
Imports System.Linq
Namespace Wellalor.RevitAddin.Tables.Data
Partial Public Class Table
    Inherits ConnectedObject

    Private Class RowData
        Public Property Values As New List(Of Object)
        Public Property Index As Integer

        Public Sub New(rowIndex As Integer, rowValues As List(Of Object))
            Me.Index = rowIndex
            ' Stores the caller's list itself, replacing the default empty list.
            Me.Values = rowValues
        End Sub
    End Class

    Private Class RowComparer
        Implements IComparer(Of Object)
        Private values As ICollection(Of SortGroupColumn)
        Public Sub New(values As ICollection(Of SortGroupColumn))
            Me.values = values
        End Sub

        ''' <summary>
        ''' Compares cell values case-insensitively at each sort column's position, and the first
        ''' column where they differ decides the result. That result is negated when the column
        ''' sorts descending, so "b" against "A" returns a negative number. Returns 0 when all sort
        ''' columns are equal.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
            For icolIndex As Integer = 0 To Me.values.Count - 1
                Dim tmp As Integer = New CaseInsensitiveComparer().Compare(
                CType(x, Table.RowData).Values(icolIndex),
                CType(y, Table.RowData).Values(icolIndex))
                If tmp <> 0 Then
                    If Me.values.ElementAtOrDefault(icolIndex).SortOrder = SortingOrder.Descending Then
                        Return -tmp
                    Else
                        Return tmp
                    End If
                End If
            Next
            Return 0
        End Function
    End Class

    Private Class RowGroup
        Public Property Rows As IEnumerable(Of Object)
        Public Property FirstRow As Integer
        Public Property LastRow As Integer
        Public Property Headers As List(Of String)
    End Class
End Class
End Namespace
