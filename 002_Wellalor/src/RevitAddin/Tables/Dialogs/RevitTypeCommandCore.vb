Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Dialogs
    ''' <summary>
    ''' The element type commands of the ribbon: each shows elements of the model in the element
    ''' dialog, starting from the rows selected in the sheet's table.
    ''' </summary>
    Friend Module RevitTypeCommandCore

        ''' <summary> The types of the elements in the selected rows. </summary>
        Public Sub ShowElementTypesDialog(sheet As DevExpress.Spreadsheet.Worksheet, doc As Document)
            ShowElements(GetSelectedTypes(sheet, doc))
        End Sub

        ''' <summary> The families loaded in the model. </summary>
        Public Sub ShowLoadedFamiliesDialog(sheet As DevExpress.Spreadsheet.Worksheet, doc As Document)
            ShowElements(doc.GetElements(GetType(Family)))
        End Sub

        ''' <summary> The type of the first selected row's element. </summary>
        Public Sub PreviewTypePropertiesDialog(sheet As DevExpress.Spreadsheet.Worksheet, doc As Document)
            ShowElements(GetSelectedTypes(sheet, doc).Take(1).ToList())
        End Sub

        ''' <summary> Every type of the families that the selected rows' types belong to. </summary>
        Public Sub ShowTypeCatalogDialog(sheet As DevExpress.Spreadsheet.Worksheet, doc As Document)
            Dim familyIds As List(Of Integer) = GetSelectedTypes(sheet, doc).OfType(Of FamilySymbol)().Where(Function(s) s.Family IsNot Nothing).Select(Function(s) s.Family.Id.IntegerValue).ToList()
            ShowElements(doc.GetElements(GetType(FamilySymbol)).Where(Function(s) CType(s, FamilySymbol).Family IsNot Nothing AndAlso familyIds.Contains(CType(s, FamilySymbol).Family.Id.IntegerValue)).ToList())
        End Sub

        ''' <summary> Types of the elements in the selected rows of the sheet's table, each once; a selected type stands for itself. </summary>
        Private Function GetSelectedTypes(sheet As DevExpress.Spreadsheet.Worksheet, doc As Document) As List(Of Element)
            Dim table As Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)
            If table Is Nothing Then Return New List(Of Element)
            Return table.GetSelectedObjects(False, False).OfType(Of Element)().Select(Function(e) If(TypeOf e Is ElementType, e, doc.GetElement(e.GetTypeId()))).Where(Function(t) t IsNot Nothing).GroupBy(Function(t) t.Id.IntegerValue).Select(Function(g) g.First()).ToList()
        End Function

        Private Sub ShowElements(elements As List(Of Element))
            If elements.Count = 0 Then Return
            Using dialog As New SimpleElementDialog(elements, GetObjectAttributes(elements(0)), False, True, Nothing)
                dialog.ShowDialog()
            End Using
        End Sub

    End Module
End Namespace
