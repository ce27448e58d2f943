' Carries the data for a table column's context menu event: the column and the Revit elements that
' make up its data, both set by the constructor.
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Utils
Public Class ContextMenuEventArgs
    Inherits EventArgs


    Public Sub New(theActualColumn As TableColumn, theColumnDataSource As List(Of Autodesk.Revit.DB.Element))
        Me.ActualColumn = theActualColumn
        Me.ColumnDataSource = theColumnDataSource
    End Sub

    Public Property ActualColumn As TableColumn

    Public Property ColumnDataSource As List(Of Autodesk.Revit.DB.Element)
End Class
End Namespace
