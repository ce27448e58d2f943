' Stores a Table in a shortcut by turning it into an XML string and back through the base class's
' DataToString and StringToData overrides. After loading, each column is linked back to the new
' table and its bound attribute to the column, and the names are cleared.
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables
Public Class ShortcutTable
    Inherits ShortCutFramework.ShortcutBase

    Public Const ShortcutType As String = "ShortcutTable"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Table() As Table


    Public Overrides Function DataToString() As String
        ' With no table, this returns an empty string, and StringToData returns False for that
        ' same input.
        If Me.Table Is Nothing Then
            Return String.Empty
        End If
        Return Utils.XMLSerializationHelper.SerializeToString(Of Table)(Me.Table)
    End Function

    Public Overrides Function StringToData(ByVal strValue As String) As Boolean
        If String.IsNullOrEmpty(strValue) Then
            Return False
        End If


        Me.Table = Utils.XMLSerializationHelper.DeserializeFromString(Of Table)(strValue)


        If Me.Table Is Nothing Then
            Return False
        End If

        ' The table's name and each column's name are set to Nothing after loading.
        Table.Name = Nothing

        For Each column As TableColumn In Me.Table.Columns
            column.Table = Me.Table
            column.BoundAttribute.Host = column
            column.Name = Nothing
        Next
        Return True
    End Function
End Class
End Namespace
