' Wraps a Revit Category for display and builds sorted lists from a document's categories. Both
' shared builders walk doc.Settings.Categories and keep only top-level entries, those whose Parent
' is Nothing. One returns wrappers ordered by category name. The other returns BuiltInCategory
' values ordered by their enum text.
Imports Autodesk.Revit.DB
Namespace Wellalor.RevitAddin.Tables

    Partial Public Class CategoryItem

        Private _category As Category

        Public Sub New(category As Category)
            _category = category
        End Sub
        Public ReadOnly Property BIC As BuiltInCategory
            Get
                ' Casts the integer id straight to the enum, so an id with no named member gives
                ' an enum that holds the raw number instead of failing.
                Return CType(_category.Id.IntegerValue, BuiltInCategory)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _category.Name
            End Get
        End Property

        Public ReadOnly Property RevitCategory As Category
            Get
                Return _category
            End Get
        End Property

        Public Shared Function CategoriesList(ByVal doc As Document) As List(Of CategoryItem)
            Dim categories = New List(Of CategoryItem)
            For Each category As Category In doc.Settings.Categories
                ' Subcategories have a non-null Parent and are left out.
                If category.Parent IsNot Nothing Then
                    Continue For
                End If
                categories.Add(New CategoryItem(category))
            Next
            ' OrderBy is stable, so categories that share a name keep their enumeration order.
            Return categories.OrderBy(Function(c) c.Name).ToList()
        End Function

        Public Shared Function BICList(ByVal doc As Document) As List(Of BuiltInCategory)
            Dim bics = New List(Of Autodesk.Revit.DB.BuiltInCategory)
            For Each category As Category In doc.Settings.Categories
                If category.Parent IsNot Nothing Then
                    Continue For
                End If
                Try
                    bics.Add(CType(category.Id.IntegerValue, BuiltInCategory))
                Catch ex As Exception

                End Try

            Next
            ' Enum.ToString returns the digits for an unnamed value, so such ids sort by their
            ' numeric text among the named members.
            Return bics.OrderBy(Function(c) c.ToString).ToList()

        End Function

    End Class

End Namespace
