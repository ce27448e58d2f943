' Lists the active Revit document's categories, each followed by its subcategories, as one flat
' table data source. Rows are keyed by category Id, and the columns are Category's reflected
' properties plus two line-weight special parameters. Rows are kept only when all AttributeFilters
' accept them. New rows are refused, and Remove deletes a category's element from the document.
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Data
Public Class CategoryCollection
    Inherits Datasource

    ''' <summary>
    ''' Both flags are cleared, so the table should offer neither adding nor removing rows, although
    ''' Remove still works when called directly.
    ''' </summary>
    Public Sub New()
        MyBase.AllowNew = False
        MyBase.AllowRemove = False
    End Sub

    ''' <summary>
    ''' Always yields Nothing, matching AllowNew being False.
    ''' </summary>
    Public Overrides Function AddNew(datalist As List(Of ObjectAttributeData)) As Object
        Return Nothing
    End Function

    Public Overrides Function GetData() As List(Of Object)
        Dim uidoc As Autodesk.Revit.UI.UIDocument = MyRegistry.ActiveUIDocument
        Dim data As New List(Of Object)

        ' Only one level is walked: each category's direct subcategories are added right after it,
        ' but their own subcategories are not.
        For Each it As Autodesk.Revit.DB.Category In uidoc.Document.Settings.Categories.Cast(Of Category)()
            data.Add(it)
            If it.SubCategories IsNot Nothing Then
                For Each subCat In it.SubCategories
                    data.Add(subCat)
                Next
            End If
        Next

        ' A row survives only if every filter accepts it; with no filters the full list is
        ' returned.
        If AttributeFilters.Count > 0 Then
            data = data.Where(Function(it) AttributeFilters.All(Function(it2) it2.Filter(it))).ToList()
        End If

        Return data
    End Function

    Public Overrides Function GetKeyAttribute() As ObjectAttribute
        Return ClassProperty.Create(GetType(Autodesk.Revit.DB.Category), "Id", Nothing, False, AttributeSource.Element, Nothing)
    End Function

    Public Overrides Function GetObjectByKey(key As String) As Object
        Dim id As Integer
        ' The key is the integer Id as text, e.g. "42" becomes ElementId(42); an empty or
        ' non-numeric key gives Nothing.
        If String.IsNullOrEmpty(key) = False AndAlso Integer.TryParse(key, id) Then
            Return Category.GetCategory(MyRegistry.ActiveUIDocument.Document, New ElementId(id))
        End If
        Return Nothing
    End Function

    Protected Overrides Function LookupAvailableAttributes() As List(Of ObjectAttribute)
        Dim list As New List(Of ObjectAttribute)()
        For Each prop As System.Reflection.PropertyInfo In GetType(Autodesk.Revit.DB.Category).GetProperties()
            ' The key property "Id" and "Parent" are left out of the column list.
            If prop.Name <> GetKeyAttribute().Name And prop.Name <> "Parent" Then
                list.Add(ClassProperty.Create(GetType(Autodesk.Revit.DB.Category), prop.Name, Nothing, False, AttributeSource.Element, Nothing))
            End If
        Next

        ' Add a few "special" parameters.
        list.Add(SpecialParameter.Create(SpecialParameterType.Category_LineWeight_Cut, AttributeSource.Element))
        list.Add(SpecialParameter.Create(SpecialParameterType.Category_LineWeight_Projection, AttributeSource.Element))

        Return list
    End Function

    Public Overrides Function Remove(obj As Object) As Boolean
        Dim cat = TryCast(obj, Category)
        ' Built-in categories have negative Ids, so they are never deleted here.
        If cat IsNot Nothing AndAlso cat.Id.IntegerValue > 0 Then

            Dim elem As Element = MyRegistry.ActiveUIDocument.Document.GetElement(cat.Id)

            If elem IsNot Nothing Then


                ' Delete returns every removed Id, including dependents, and must run inside an
                ' open transaction.
                Dim deletedIds As ICollection(Of ElementId) = MyRegistry.ActiveUIDocument.Document.Delete(elem.Id)

                Return deletedIds.Count > 0
            End If
        End If
        Return False
    End Function

End Class
End Namespace
