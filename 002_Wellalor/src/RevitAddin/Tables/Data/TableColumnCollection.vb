' Holds the columns of one parent table. Add sets each column's parent and, unless told not to,
' gives it an ID one above the current maximum. UpdateColumns rebuilds the list in the order of a
' given attribute list. It reuses columns already bound to those attributes, creates new ones with
' fresh IDs, drops any others and puts a key column last. Clone copies the list with cloned
' columns under the same parent.
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Interfaces

Namespace Wellalor.RevitAddin.Tables.Data

    Public Class TableColumnCollection
        Inherits List(Of TableColumn)
        Implements ICloneable

#Region "Fields"

        ' Parent table holding this collection
        Private _table As Table

#End Region

#Region "Constructors"

        ''' <summary>
        ''' A public constructor that initializes the Table member
        ''' </summary>
        ''' <param name="table"></param>
        Public Sub New(ByVal table As Table)
            MyBase.New()
            _table = table
        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Add tablecolumn to the list
        ''' </summary>
        ''' <param name="item"></param>
        ''' <param name="autoSetID"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal item As TableColumn, Optional autoSetID As Boolean = True)
            item.Table = _table
            If (autoSetID) Then
                ' IDs are never reused: with IDs 1, 2 and 5 the new column gets 6, and an empty
                ' list starts at 1.
                item.ID = If(Count = 0, 1, Me.Max(Function(it) it.ID) + 1)
            End If
            MyBase.Add(item)
        End Sub

        ''' <summary>
        ''' Update columns
        ''' </summary>
        ''' <param name="attributes"></param>
        ''' <remarks></remarks>
        Public Sub UpdateColumns(attributes As IList(Of ObjectAttribute))
            If attributes Is Nothing OrElse attributes.Count = 0 Then _
                Throw New InvalidArgumentException("Attribute parameter cannot be null or empty")

            Try
                Dim i As Integer
                ' The maximum is taken before Clear, so new columns continue above every earlier
                ' ID (old max 4 gives 5, 6, ...).
                Dim maxColId As Integer = If(Count = 0, 0, Me.Max(Function(it) it.ID))

                Dim key As TableColumn
                ' This copy keeps the old columns, so they can still be matched and reused after
                ' Clear.
                Dim newColumns = New List(Of TableColumn)(Me)

                ' -- Clear & Sort
                Clear()
                For i = 0 To attributes.Count - 1
                    Dim col = newColumns.FirstOrDefault(Function(it) it.BoundAttribute.Equals(attributes(i)))
                    If (col IsNot Nothing) Then
                        ' The key column is skipped here and re-added once after the loop, so it
                        ' always ends up last.
                        If (col.IsKey) Then Continue For
                        ' Passing False keeps the column's existing ID.
                        Me.Add(col, False)
                    Else
                        col = New TableColumn(attributes(i), False) With {.ID = maxColId + 1}
                        Me.Add(col, False)
                        maxColId += 1
                    End If
                Next
                key = newColumns.FirstOrDefault(Function(it) it.IsKey)
                If (key IsNot Nothing) Then Me.Add(key, False)
            Catch ex As Exception
                Throw New ApplicationException("Updating table columns failed", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Clone implementation
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim collection = New TableColumnCollection(_table)
            ' AddRange skips the Add overload, so the cloned IDs are kept and Table is not
            ' reassigned here.
            collection.AddRange(Me.Select(Function(it) DirectCast(it.Clone, TableColumn)))
            Return collection
        End Function
#End Region

    End Class

End Namespace
