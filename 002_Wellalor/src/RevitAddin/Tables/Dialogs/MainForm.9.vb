' Handles context-menu and ribbon actions of the spreadsheet editor form, moving Revit element
' data into worksheet cells and tables. The element menu item opens a picker dialog over the
' elements carried in its Tag. It writes the chosen element's name into the visible selected
' cells. When the active column is bound to the type id parameter, it also copies the matching
' type parameter values into sibling columns of the same rows. Several short handlers forward to
' ribbon buttons through PerformClick, and batch edits are wrapped in BeginUpdate/EndUpdate on
' sscMain so the control redraws once.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSpreadsheet.Menu
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        ''' <summary>
        ''' The sender must be a SpreadsheetMenuItem whose Tag holds a non-empty element list; First
        ''' throws on an empty list, and the dialog's attribute set is taken from the first element
        ''' only.
        ''' </summary>
        Private Sub ElementMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim mi As SpreadsheetMenuItem = CType(sender, SpreadsheetMenuItem)
            Dim tag As List(Of Element) = CType(mi.Tag, List(Of Element))
            Using uceDialog As New SimpleElementDialog(tag, GetObjectAttributes(tag.First()), False, False, Nothing)
                If (uceDialog.ShowDialog(Me) = DialogResult.OK) Then
                    Dim ws As Worksheet = sscMain.ActiveWorksheet
                    ' The Finally makes EndUpdate run even if writing a cell or reading a
                    ' parameter throws, so the control is not left suspended.
                    sscMain.BeginUpdate()
                    Try
                    For Each c As Cell In ws.Selection
                        ' Hidden rows, such as those filtered out, are skipped so only rows the
                        ' user can see receive the new name.
                        If ws.Rows(c.RowIndex).Visible Then
                            c.SetValue(uceDialog.SelectedElement.Name)
                        End If
                    Next

                    Dim tc As Data.TableColumn = WorkbookData.WorkbookDataStore.GetTableColumn(sscMain.ActiveWorksheet)
                    ' Propagation happens only when the active worksheet's table column is bound
                    ' to an InternParameter; any other binding stops after the name is written.
                    If tc IsNot Nothing AndAlso TypeOf tc.BoundAttribute Is InternParameter Then
                        Dim par As InternParameter = CType(tc.BoundAttribute, InternParameter)
                        Dim bip As BuiltInParameter = par.BuiltinParameter
                        ' Only a column bound to the type id parameter triggers the copy, since
                        ' choosing another type changes every type-sourced value in those rows.
                        If bip = BuiltInParameter.SYMBOL_ID_PARAM Then
                            For Each column As Data.TableColumn In tc.Table.Columns
                                ' Unbound columns are skipped; each bound one is treated as an
                                ' ObjectAttribute, and only type-element sourced ones are filled.
                                If column.BoundAttribute Is Nothing Then Continue For
                                Dim objAttr = CType(column.BoundAttribute, ObjectAttribute)
                                If objAttr.Source = AttributeSource.TypeElement Then
                                    ' The parameter is looked up on the chosen element by the
                                    ' attribute's name; when the element has no such parameter,
                                    ' the column is left untouched.
                                    Dim schedparam As Parameter = uceDialog.SelectedElement.LookupParameter(CType(column.BoundAttribute, ObjectAttribute).Name)
                                    If schedparam Is Nothing Then Continue For

                                    Dim schedvalue As String = String.Empty
                                    ' String parameters give their raw text, while other storage
                                    ' types give the formatted display value with units from
                                    ' AsValueString.
                                    If schedparam.StorageType = StorageType.String Then
                                        schedvalue = schedparam.AsString()
                                    Else
                                        schedvalue = schedparam.AsValueString()
                                    End If

                                    ' An empty value skips the column, so existing cell content is
                                    ' kept rather than blanked.
                                    If String.IsNullOrEmpty(schedvalue) Then Continue For
                                    Dim colIndex As Integer = column.GetColumnIndex()
                                    For Each cell As Cell In ws.Selection
                                        If Not ws.Rows(cell.RowIndex).Visible Then Continue For
                                        ' The row comes from the selected cell and the column from
                                        ' the table column, so selecting rows 3 to 5 in any column
                                        ' writes cells (3, colIndex) through (5, colIndex).
                                        ws(cell.RowIndex, colIndex).Value = schedvalue
                                    Next cell
                                End If
                            Next column
                        End If
                    End If
                    Finally
                    sscMain.EndUpdate()
                    End Try
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Context-menu handlers forward to the ribbon buttons so both entry points run the same
        ''' code.
        ''' </summary>
        Private Sub SingleFieldMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            bbiSingleField.PerformClick()
        End Sub

        Private Sub EditScheduleMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            bbiEditSchedule.PerformClick()
        End Sub

        Private Sub NewTable_Click(ByVal sender As Object, ByVal e As EventArgs)
            bbiNewInstanceSchedule.PerformClick()
        End Sub

        Private Sub Preview_Click(ByVal sender As Object, ByVal e As EventArgs)
            bbiPreview.PerformClick()
        End Sub

        ''' <summary>
        ''' Any exception from opening the link goes to the shared handler instead of escaping the
        ''' event.
        ''' </summary>
        Private Sub ribbonControl_HyperlinkClick(ByVal sender As Object, ByVal e As HyperlinkClickEventArgs)
            Try
                Process.Start(e.Link)
            Catch ex As System.Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' With updateCPLifecycle set, success ends the update batch, cancellation rolls it back
        ''' silently, and any other error is reported and then rolled back. With it cleared, no
        ''' Begin, End or Cancel call is made. updateUI routes the operation through the progress
        ''' runner.
        ''' </summary>
        Private Sub Test1(ByVal operation As Action, Optional ByVal updateCPLifecycle As Boolean = True, Optional ByVal updateUI As Boolean = False)
            Try
                If (updateCPLifecycle) Then sscMain.BeginUpdate()

                If (updateUI) Then
                    Utils.Helpers.RunWithProgress(operation, Me)
                Else
                    operation()
                End If

                If (updateCPLifecycle) Then sscMain.EndUpdate()
            Catch ex As OperationCanceledException
                If (updateCPLifecycle) Then sscMain.CancelUpdate()
            Catch ex As System.Exception
                Utils.Helpers.HandleException(ex)
                If (updateCPLifecycle) Then sscMain.CancelUpdate()
            End Try
        End Sub

        Private Function CanClose() As Boolean
            Dim dr = DialogResult.Yes
            ' The prompt appears only when the document is modified and has recorded history; the
            ' third button, Cancel, is the default.
            If (sscMain.Document.Modified And sscMain.Document.History.Count > 0) Then
                dr = XtraMessageBox.Show(My.Resources.SaveChangesQuestion, My.Application.Info.ProductName,
                                         MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question,
                                         MessageBoxDefaultButton.Button3)

                If (dr = DialogResult.Yes) Then
                    ' Yes saves and then still allows closing, No closes without saving, and
                    ' Cancel alone returns False.
                    sscMain_SaveClick()
                End If

                If (dr = DialogResult.Cancel) Then
                    Return False
                End If
            End If
            Return True
        End Function

        Private Sub CreateLegend(ByVal sender As Object, ByVal e As ItemClickEventArgs)
            Dim workBook = sscMain.Document
            Dim ws As Worksheet = sscMain.ActiveWorksheet
            Dim rowIndex As Integer = 1
            Dim n As DefinedName = Nothing
            Dim def As Range = Nothing
            Try
                Dim cell As Range = ws.Selection
                ' Adds the defined name LegendName, built from a resource format and the sheet
                ' name, and resolves it to a range; any failure is only traced.
                n = ws.DefinedNames.Add("LegendName", String.Format(My.Resources.TableLegendName, ws.Name))
                def = ws.Range(n.RefersTo)
            Catch ex As System.Exception
                Trace.TraceInformation(ex.Message)
            End Try
        End Sub

        Private Sub bbiTest1_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles bbiTest1.ItemClick
            Dim workBook As IWorkbook = sscMain.Document
            Dim ws As Worksheet = sscMain.ActiveWorksheet
            Dim selectedCell As Range = ws.Selection

            ' Traces the selection's A1 address including the sheet name.
            Dim refA = selectedCell.GetReferenceA1(ReferenceElement.IncludeSheetName)
            Trace.TraceInformation(refA)
        End Sub

        Private Sub NewSchedule(ByVal sender As Object, ByVal e As ItemClickEventArgs)
            Dim n As String

            Dim elements As List(Of Element)
            ' Collects every ViewSchedule in m_Doc; the picker is shown only when at least one
            ' exists.
            elements = New FilteredElementCollector(m_Doc).OfClass(GetType(ViewSchedule)).ToElements().ToList()

            If (elements.Count > 0) Then
                Dim dialog As SimpleElementDialog = New SimpleElementDialog(elements, GetObjectAttributes(elements(0)), False, False, Nothing)

                Try
                    If (dialog.ShowDialog(Me) = DialogResult.OK) Then
                        Dim viewSchedule As ViewSchedule = CType(dialog.SelectedElement, ViewSchedule)

                        Dim table1 As Data.Table

                        n = Nothing

                        table1 = ViewScheduleUtils.Create(viewSchedule, n)
                        ' Odd and even rows get the same style name before the table is attached
                        ' to the active worksheet.
                        table1.FormatOptions.OddRowStyle.StyleName = "AddToAlternateRowStyle"
                        table1.FormatOptions.EvenRowStyle.StyleName = "AddToAlternateRowStyle"

                        WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table1)
                    End If
                Finally
                    ' The dialog is disposed whether it was confirmed, cancelled or threw.
                    If (dialog IsNot Nothing) Then dialog.Dispose()
                End Try
            End If
        End Sub

        Private Sub GetActiveCell(ByVal sender As Object, ByVal e As ItemClickEventArgs)
            Dim ws As Worksheet = sscMain.ActiveWorksheet
            Dim selectedCell As Range = ws.Selection
            Dim selectedCellAddress As String = selectedCell.GetReferenceA1(ReferenceElement.IncludeSheetName)
            Trace.TraceInformation(selectedCellAddress)
            ' Writes fixed text into the first cell of the selection, addressed by that cell's row
            ' and column index.
            Dim c As Cell = selectedCell(0)
            Dim rowIndex As Integer = c.RowIndex
            Dim column As Integer = c.ColumnIndex
            ws.Cells(rowIndex, column).Value = "Hello"
        End Sub

        Private Sub CalculatedValueString(ByVal sender As Object, ByVal e As ItemClickEventArgs)
            ' Builds a table over level elements with three attributes: an instance count, an
            ' element length parameter given by a numeric built-in id, and a calculation attribute
            ' given the text pieces "ROUND(" and ",2)".
            Dim cat As BuiltInCategory = BuiltInCategory.OST_Levels
            Dim elemColl = ElementCollection.Create(cat, False)

            Dim attributes As List(Of ObjectAttribute) = New List(Of ObjectAttribute)
            attributes.Add(SpecialParameter.Create(SpecialParameterType.CountOfInstance))
            attributes.Add(InternParameter.Create(CType(-1007102, BuiltInParameter), ParameterType.Length, AttributeSource.Element, False))
            attributes.Add(CalculationAttribute.Create("ROUND(", ",2)", AttributeSource.Element))

            Dim internalAttributes As List(Of ObjectAttribute) = attributes
            ' Table construction and registration share one update batch so the sheet redraws
            ' once.
            sscMain.BeginUpdate()
            Dim table1 = New Data.Table(internalAttributes, elemColl, False)
            WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table1)
            sscMain.EndUpdate()
        End Sub
    End Class

End Namespace
