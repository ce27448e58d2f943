' Ribbon click handlers for the main spreadsheet form, each acting on the active worksheet of
' sscMain and, where needed, the Revit document in m_Doc. Most handlers pass the worksheet or the
' spreadsheet control to CreationFactory, SpecialListFactory or ReportFactory, and send any
' exception to Utils.Helpers.HandleException so it is reported instead of escaping the click
' event. Column-aware handlers first ask WorkbookData.WorkbookDataStore for the TableColumn
' registered for the active worksheet, and return silently when there is none. The
' element-selection handler writes the chosen elements' display values into the selected cells.
' When the column is bound to the element type parameter, it also fills the other visible
' type-source columns from the chosen types.
Imports Autodesk.Revit.DB
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Menu
Imports Wellalor.RevitAddin.Tables.Data
Imports QlmLicenseLib

Namespace Wellalor.RevitAddin.Tables.Dialogs

  Partial Public Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


    ''' <summary>
    ''' Shows the bound attribute's text in the flyout. A worksheet with no registered column, or a
    ''' column with no bound attribute, ends the handler before the flyout opens.
    ''' </summary>
    Private Sub bbiColumnInfo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Dim column As TableColumn = WorkbookData.WorkbookDataStore.GetTableColumn(sscMain.ActiveWorksheet)
      If column Is Nothing Then Return
      Dim boundAttribute As ObjectAttribute = column.BoundAttribute
      If boundAttribute Is Nothing Then Return
      LabelControl2.Text = boundAttribute.Text
      FlyoutPanel1.ShowBeakForm()
    End Sub

    Private Sub bbiSelectElements_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        Dim column As TableColumn = WorkbookData.WorkbookDataStore.GetTableColumn(sscMain.ActiveWorksheet)
        If column Is Nothing Then Return
        ' The column supplies the candidate elements. An empty or missing list ends the handler
        ' before any dialog opens or any cell changes.
        Dim elements As List(Of Element) = column.GetSelectionDatasource(m_Doc)
        If elements Is Nothing OrElse elements.Count = 0 Then Return
        ' The attribute list handed to the dialog is built from the first candidate alone.
        Using dialog As New SimpleElementDialog(elements, GetObjectAttributes(elements.First()), True, False, Nothing)
          If dialog.ShowDialog(Me) = DialogResult.OK Then
            ' The update lock is taken only after OK, so cancelling the dialog never locks the
            ' control.
            sscMain.BeginUpdate()
            Dim ws As DevExpress.Spreadsheet.Worksheet = sscMain.ActiveWorksheet
            If dialog.PasteSpecial Then
              ' Paste-special writes one element per row down a single column, starting at the
              ' selection's left column and the active cell's top row. Each following row comes
              ' from NextVisibleRowIndex, so three elements starting at row 4 land on row 4 and on
              ' the next two rows that helper returns.
              Dim columnIndex As Integer = ws.Selection.LeftColumnIndex
              Dim rowIndex As Integer = ws.SelectedCell.TopRowIndex
              For Each elem As Element In dialog.SelectedElements
                ws(rowIndex, columnIndex).SetValue(Utils.Helpers.GetDisplayValue(elem))
                rowIndex = Utils.Helpers.NextVisibleRowIndex(rowIndex, ws)
              Next
            ElseIf column.BoundAttribute.AllowList Then
              ' A list-valued attribute puts all picked elements into one cell, the top-left of
              ' the selection, joined by JoinElementsWithSeparator. The rest of the selection is
              ' left as it was.
              Dim targetColumnIndex As Integer = ws.SelectedCell.LeftColumnIndex
              Dim targetRowIndex As Integer = ws.Selection.TopRowIndex
              ws(targetRowIndex, targetColumnIndex).SetValue(JoinElementsWithSeparator(dialog.SelectedElements))
            Else
              ' Otherwise the single picked element is written into every selected cell whose row
              ' is visible, so rows hidden by a filter keep their values.
              For Each cell As DevExpress.Spreadsheet.Cell In ws.Selection
                If ws.Rows(cell.RowIndex).Visible Then
                  cell.SetValue(Utils.Helpers.GetDisplayValue(dialog.SelectedElement))
                End If
              Next
            End If
            ' Other columns are filled only when this column is bound to the built-in element type
            ' parameter. Any other bound attribute stops after the cell writes above.
            If TypeOf column.BoundAttribute Is InternParameter Then
              Dim builtinParam As BuiltInParameter = CType(column.BoundAttribute, InternParameter).BuiltinParameter
              If builtinParam = BuiltInParameter.ELEM_TYPE_PARAM Then
                For Each otherColumn As TableColumn In column.Table.Columns
                  ' Hidden columns take the empty first branch. Columns with no bound attribute,
                  ' or with a non-type source, fall through every branch untouched.
                  If Not otherColumn.Visible Then
                  ElseIf otherColumn.BoundAttribute IsNot Nothing AndAlso otherColumn.BoundAttribute.Source = AttributeSource.TypeElement AndAlso dialog.PasteSpecial Then
                    ' Paste-special fills one row per picked element, so each of those rows takes the
                    ' values of its own type.
                    Dim pasteColumnIndex As Integer = otherColumn.GetColumnIndex()
                    ' Starts at the same row as the first paste loop and advances the same way, so
                    ' row n of this column describes the element written to row n of the type
                    ' column.
                    Dim pasteRowIndex As Integer = ws.SelectedCell.TopRowIndex
                    For Each elem As Element In dialog.SelectedElements
                      Dim pasteValue As String = GetTypeParameterValue(elem, otherColumn.BoundAttribute.Name)
                      ' An empty value still advances the row below, which keeps later elements
                      ' aligned. That cell simply keeps its old content.
                      If Not String.IsNullOrEmpty(pasteValue) Then
                        ws(pasteRowIndex, pasteColumnIndex).SetValue(pasteValue)
                      End If
                      pasteRowIndex = Utils.Helpers.NextVisibleRowIndex(pasteRowIndex, ws)
                    Next
                  ElseIf otherColumn.BoundAttribute IsNot Nothing AndAlso otherColumn.BoundAttribute.Source = AttributeSource.TypeElement Then
                    ' One type value, taken from the single picked element, is copied into every
                    ' visible selected row of the other column. An empty value leaves that column
                    ' unchanged.
                    Dim paramValue As String = GetTypeParameterValue(dialog.SelectedElement, otherColumn.BoundAttribute.Name)
                    If Not String.IsNullOrEmpty(paramValue) Then
                      Dim columnIndex As Integer = otherColumn.GetColumnIndex()
                      For Each cell As DevExpress.Spreadsheet.Cell In ws.Selection
                        If ws.Rows(cell.RowIndex).Visible Then
                          ws(cell.RowIndex, columnIndex).SetValue(paramValue)
                        End If
                      Next
                    End If
                  End If
                Next
              End If
            End If
          End If
        End Using
      Catch ex As Exception
        ' Errors from the dialog, the cell writes or the Revit parameter reads are reported here,
        ' and the Finally block still runs afterwards.
        Utils.Helpers.HandleException(ex)
      Finally
        ' Checking IsUpdateLocked keeps EndUpdate from running without a matching BeginUpdate, as
        ' after a cancel or an early return. It still releases the lock when an exception follows
        ' BeginUpdate.
        If sscMain.IsUpdateLocked Then
          sscMain.EndUpdate()
        End If
      End Try
    End Sub

    ''' <summary>
    ''' The type's value of the parameter of the column's attribute name, empty where the type has
    ''' no parameter of that name. String parameters are read raw; other storage types give the
    ''' display string, which includes units and formatting.
    ''' </summary>
    Private Function GetTypeParameterValue(elem As Element, name As String) As String
      Dim param As Parameter = elem.LookupParameter(name)
      ' A missing parameter yields an empty string, which both callers treat as nothing to write.
      If param Is Nothing Then Return String.Empty
      ' AsString can return Nothing for an unset value. The callers' IsNullOrEmpty test treats
      ' that the same as empty.
      If param.StorageType = StorageType.String Then Return param.AsString()
      Return param.AsValueString()
    End Function

    Private Sub bbiCreateSheets_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

      Try
        ' Sheet creation is driven entirely by the worksheet passed in. A failure is reported
        ' rather than propagated out of the click event.
        CreationFactory.CreateSheets(sscMain.ActiveWorksheet)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try

    End Sub

    Private Sub bbiCreateLevels_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCreateLevels.ItemClick
      Try
        ' Level creation reads the active worksheet in the same way as the other CreationFactory
        ' handlers.
        CreationFactory.CreateLevels(sscMain.ActiveWorksheet)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try

    End Sub

    Private Sub bbiCreateGrids_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Grid creation follows the same pattern: the active worksheet in, and errors reported.
        CreationFactory.CreateGrids(sscMain.ActiveWorksheet)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try

    End Sub

    Private Sub bbiCreateViews_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' View creation follows the same pattern.
        CreationFactory.CreateViews(sscMain.ActiveWorksheet)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiAllInstanceElements_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAllInstanceElements.ItemClick
      Try
        ' Passes False as the third argument. The next handler makes the same call with True.
        SpecialListFactory.CreateSpecialListAllInstanceElements(sscMain, m_Doc, False)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Wired to bbiAllInstanceElementsOfActiveView. It differs from the handler above only in
    ''' passing True as the third argument.
    ''' </summary>
    Private Sub bbiAllInstanceElementsOfAllModels_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAllInstanceElementsOfActiveView.ItemClick
      Try
        SpecialListFactory.CreateSpecialListAllInstanceElements(sscMain, m_Doc, True)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiModelElementsOfAllModels_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Passes True as the third argument, where bbiModelElements_ItemClick passes False.
        SpecialListFactory.CreateSpecialistModelelements(sscMain, m_Doc, True)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiModelElements_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Passes False as the third argument.
        SpecialListFactory.CreateSpecialistModelelements(sscMain, m_Doc, False)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiAllInstanceElementsOfActiveView_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Makes the same call, with the same False argument, as bbiModelElements_ItemClick.
        SpecialListFactory.CreateSpecialistModelelements(sscMain, m_Doc, False)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLDetailGroupInstances_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSLDetailGroupInstances.ItemClick
      Try
        ' Needs only the spreadsheet control, not m_Doc.
        SpecialListFactory.CreateSLDetailGroupInstances(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiAllTypeElements_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAllTypeElements.ItemClick, bbiAllTypesElementsOfActiveView.ItemClick
      Try
        ' One handler serves two ribbon items. The third argument is True only when the clicked
        ' item is bbiAllTypesElementsOfActiveView.
        SpecialListFactory.CreateSpecialListAllTypeElements(sscMain, m_Doc, e.Item Is bbiAllTypesElementsOfActiveView)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiCreateRooms_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCreateRooms.ItemClick
      Try
        ' Room creation reads the active worksheet like the other CreationFactory handlers.
        CreationFactory.CreateRooms(sscMain.ActiveWorksheet)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLDetailGroupTypes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSLDetailGroupTypes.ItemClick
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSLDetailGroupTypes(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLTextNoteTypes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListTextNoteTypes(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLViews_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialistViews(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLModelGroupInstances_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSLModelGroupInstances.ItemClick
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSLModelGroupInstances(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLViewTemplates_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialistViewTemplates(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLCADLayers_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Wired to the CAD layers item, yet it builds the list through
        ' CreateSpecialListGraphicsStyle.
        SpecialListFactory.CreateSpecialListGraphicsStyle(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub
    Private Sub bbiSLFillPatterns_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListFillPatterns(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub
    Private Sub bbiSLFilters_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSLFilters.ItemClick
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListViewFilters(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub
    Private Sub bbiSLLinePatterns_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListLinePatterns(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub
    Private Sub bbiSLMaterials_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSLMaterials.ItemClick
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListMaterials(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub
    Private Sub bbiSharedParameterCategoryMatrix_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' The worksheet is captured before the dialog opens, and the report is written to it.
        Dim ws As DevExpress.Spreadsheet.Worksheet = sscMain.ActiveWorksheet
        ' Starts as an empty list, so a cancelled dialog leaves Count at zero and the handler
        ' returns without building a report.
        Dim categories As New List(Of Autodesk.Revit.DB.Category)
        Using dialog As New CategoriesDialog(m_Doc.Settings.Categories, True, Nothing)
          If dialog.ShowDialog(Me) = DialogResult.OK Then
            categories = dialog.SelectedCategories
          End If
        End Using
        If categories.Count = 0 Then Return
        ' The report covers only the categories chosen in the dialog.
        ReportFactory.CreateSharedParameterCategoryMatrixReport(ws, m_Doc, categories, True)

      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiCategoriesTable_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Any data stored for the worksheet is cleared first, so the new table replaces rather
        ' than joins what was there.
        WorkbookData.WorkbookDataStore.ClearWorksheet(sscMain.ActiveWorksheet)
        Dim tmpCatCol As New CategoryCollection

        ' The table's columns are every attribute the fresh CategoryCollection offers, and the
        ' table is built over that same collection.
        Dim t As New Table(tmpCatCol.GetAvailableAttributes, tmpCatCol, False)
        ' Registering the table is what later lets GetTableColumn find a column for this
        ' worksheet.
        WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, t)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)

      End Try
    End Sub

    Private Sub bbiSLGroupTypes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListGroups(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLIndependentTags_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSpecialListIndependentTags(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

    Private Sub bbiSLModelGroupTypes_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
      Try
        ' Needs only the spreadsheet control.
        SpecialListFactory.CreateSLModelGroupTypes(sscMain)
      Catch ex As Exception
        Utils.Helpers.HandleException(ex)
      End Try
    End Sub

  End Class
End Namespace
