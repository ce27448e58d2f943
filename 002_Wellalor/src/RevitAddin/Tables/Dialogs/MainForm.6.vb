' Ribbon click handlers for a spreadsheet form that lists Revit model data. Most handlers start
' from the active worksheet of sscMain and look up its Data.Table through
' WorkbookData.WorkbookDataStore. They then either pass the sheet and m_Doc to a factory
' (SpecialListFactory, ReportFactory, RevitTypeCommandCore) or act on the Revit elements behind
' the selected rows. Model edits run inside a Revit transaction that is committed only when a
' rename succeeded or the user confirmed a delete, and the table is then refreshed through
' BeginInvoke. Exceptions go to Utils.Helpers.HandleException, and many handlers then call
' HideWorksheet, which hides the failed sheet when another visible sheet exists. One element
' preview window is kept in ePreview and reused across clicks.
Option Strict Off
Option Explicit On
Option Infer On

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Services
Imports Wellalor.RevitAddin.Tables.Data

Imports System.ComponentModel

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


    ''' <summary>
    ''' Handles Ribbon's Special Lists -> Worksheets button click.
    ''' </summary>
    Private Sub SpecialListWorksheets_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' The special list is built entirely by SpecialListFactory on the main spreadsheet
        ' control. Unlike the report handlers, a failure here is only reported, and the worksheet
        ' stays visible.
        Try
            SpecialListFactory.CreateSpecialListSheets(sscMain)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Ribbon's Sepcial Lists -> Parameters button click.
    ''' </summary>
    Private Sub paramSpecialList_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' This follows the same pattern as the worksheets list: the factory fills the control,
            ' and an exception is reported without hiding any sheet.
            SpecialListFactory.CreateSpecialListParameters(Me.sscMain)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the active worksheet with a table whose rows come from a new workset collection.
    ''' </summary>
    Private Sub Worksets_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim sheet As DevExpress.Spreadsheet.Worksheet
        Dim worksetCollection As Data.WorksetCollection
        Dim table As Data.Table

        Try
            sheet = sscMain.ActiveWorksheet

            ' The sheet is cleared before the new table is built, so the workset list starts from
            ' an empty sheet.
            WorkbookData.WorkbookDataStore.ClearWorksheet(sheet)

            worksetCollection = New Data.WorksetCollection

            ' The table takes every attribute the workset collection reports as available.
            table = New Data.Table(worksetCollection.GetAvailableAttributes(), worksetCollection, False)

            ' The table is registered under the active worksheet, which is how GetTable in the
            ' other handlers finds it later.
            WorkbookData.WorkbookDataStore.AddTable(Me.sscMain.ActiveWorksheet, table)

        Catch ex As Exception
            ' On failure, the partly filled sheet is hidden, unless it is the only visible sheet.
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    ''' <summary>
    ''' Handles Ribbon's Special Lists -> Families button click.
    ''' </summary>
    Private Sub familySpecialList_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The families list is built by the factory; an error is reported and the sheet is
            ' left as it is.
            SpecialListFactory.CreateSpecialListFamilies(Me.sscMain)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    Private Sub dimensionTypeSpecialList_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The dimension types list uses the same delegate-and-report pattern as the other
            ' special lists.
            SpecialListFactory.CreateSpecialListDimensionTypes(Me.sscMain)
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the preview window and zooms it onto the element of the first selected row.
    ''' </summary>
    Private Sub ShowPlanView_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim table As Data.Table

        Try
            ' The window is created on first use and again after the user closes it, because a
            ' modeless WinForms form is disposed when closed and cannot be shown again.
            If (Me.ePreview Is Nothing) OrElse (Me.ePreview.IsDisposed) Then
                Try
                    ' Any failure while building the preview from the active graphical view is
                    ' rethrown as the add-in's own InvalidOperationException, with the cause kept
                    ' as the inner exception. The outer Catch handles it.
                    Me.ePreview = New ElementPreview(Utils.MyRegistry.ActiveUIDocument.ActiveGraphicalView)

                Catch ex As Exception
                    Throw New Wellalor.RevitAddin.Tables.Exceptions.InvalidOperationException("No available graphical view was detected in the target document.", ex)
                End Try
            End If

            If (Me.ePreview.Visible = False) Then
                ' Showing the window with this form as owner keeps it above the table and ties it
                ' to this form.
                Me.ePreview.Show(Me)
            End If

            table = WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet)

            If (table Is Nothing) = False Then
                ' Only the first selected object is used. When it is not an Element, for example a
                ' Category row, the window is shown without zooming.
                Dim element As Autodesk.Revit.DB.Element = TryCast(table.GetSelectedObjects(False, False).FirstOrDefault, Autodesk.Revit.DB.Element)

                If (element Is Nothing) = False Then
                    ' The bounding box is requested for the preview's view. When it comes back
                    ' Nothing, the selection and zoom steps are skipped.
                    Dim boundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = element.BoundingBox(Me.ePreview.RevitView)

                    If (boundingBox Is Nothing) = False Then
                        Dim uiDocument As Autodesk.Revit.UI.UIDocument = Utils.MyRegistry.ActiveUIDocument
                        Dim idList As New List(Of Autodesk.Revit.DB.ElementId)

                        idList.Add(element.Id)

                        ' The element is also selected in the Revit UI, so that the main window
                        ' matches the preview.
                        uiDocument.Selection.SetElementIds(idList)

                        Dim uiView As Autodesk.Revit.UI.UIView = CType(Me.ePreview.ehElementPreviewHost.Child, Autodesk.Revit.UI.PreviewControl).UIView

                        ' The zoom rectangle is the box grown by half its size on every side, so
                        ' the element fills half of each span. For example, Min (0,0,0) and Max
                        ' (10,4,2) give a half size of (5,2,1), and the rectangle runs from
                        ' (-5,-2,-1) to (15,6,3).
                        uiView.ZoomAndCenterRectangle((boundingBox.Min - ((boundingBox.Max - boundingBox.Min) / 2)), (boundingBox.Max + ((boundingBox.Max - boundingBox.Min) / 2)))
                    End If
                End If
            End If

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    ''' <summary>
    ''' The one preview window shared by clicks on this form; it is Nothing until the first preview
    ''' request.
    ''' </summary>
    Private ePreview As ElementPreview

    ''' <summary>
    ''' Opens the element types dialog for the active sheet, but only when a table is registered for
    ''' that sheet.
    ''' </summary>
    Private Sub ElementTypes_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim sheet As DevExpress.Spreadsheet.Worksheet = Me.sscMain.ActiveWorksheet
            Dim table As Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)

            ' A sheet without a table, such as an empty or unrelated sheet, is ignored without any
            ' message.
            If table Is Nothing Then
                Exit Sub
            End If

            RevitTypeCommandCore.ShowElementTypesDialog(sheet, Me.m_Doc)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    ''' <summary>
    ''' Selects and shows in Revit the elements behind the selected table rows.
    ''' </summary>
    Private Sub SelectFamily_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim sheet As DevExpress.Spreadsheet.Worksheet = sscMain.ActiveWorksheet
            Dim table As Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)

            If table Is Nothing Then
                Exit Sub
            End If

            ' Rows whose object is not an Element, such as categories, are skipped.
            Dim selectedObjects As List(Of Object) = table.GetSelectedObjects(False, False)
            Dim objIds As New List(Of ElementId)()

            For Each obj As Object In selectedObjects
                Dim element As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)

                If (element Is Nothing) Then
                    Continue For
                End If

                objIds.Add(element.Id)

            Next

            ' The id list is passed unchanged even when no selected row held an element.
            Me.m_uiDoc.Selection.SetElementIds(objIds)
            Me.m_uiDoc.ShowElements(objIds)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary> Copies the elements of the selected rows into the other open models the user picks. </summary>
    Private Sub bbiCopyToProject_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' Copying, including the choice of target documents, is handled by
            ' CopySelectedElementsToDocuments for the active sheet.
            CopySelectedElementsToDocuments(Me.sscMain.ActiveWorksheet, Me.m_Doc)
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    Private Sub DeleteElement_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The single delete button reuses the multi-delete handler, so both buttons behave the
            ' same way.
            DeleteMultipleElements_ItemClick(sender, e)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles ribbon delete element button click event.
    ''' </summary>
    ''' <remarks>The method allows user to delete multiple items in the table.
    ''' </remarks>
    Private Sub DeleteMultipleElements_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Deletes the Revit elements of the selected rows after showing the user what would be
        ' deleted, including dependent elements.
        Try
            Dim sheet As DevExpress.Spreadsheet.Worksheet = Me.sscMain.ActiveWorksheet
            Dim table As Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)

            If table Is Nothing Then
                Exit Sub
            End If

            'Get the selected objects which could be: revit elements and categories(which is  filtered in this method)
            Dim selectedobjects As List(Of Object) = table.GetSelectedObjects(False, False)

            ' An empty selection returns before any transaction is opened.
            If (selectedobjects.Count = 0) Then
                Exit Sub
            End If

            Dim lstDeleteLog As New List(Of DeletingLogItem)

            ' A single outer transaction holds every deletion. It is committed only after the user
            ' confirms in the log dialog; otherwise it is rolled back at the end of the Using
            ' block.
            Using trans As New Transaction(Me.m_Doc, String.Format(ResourceHelper.GetResourceString("CMD.Information.DeleteElement.Action"), My.Application.Info.Title))
                trans.Start()

                Dim elementIdList As New List(Of ElementId)
                Dim deletedIdsList As List(Of ElementId)

                For Each selectedObj As Object In selectedobjects
                    Dim revitElement As Element = Nothing

                    'Display deleting information for the category
                    If TypeOf selectedObj Is Category Then
                        Dim catgr As Category = CType(selectedObj, Category)
                        ' Categories with negative ids are skipped, as the comment notes. Other
                        ' categories are looked up as document elements and skipped when none
                        ' exists.
                        If (catgr.Id.IntegerValue < 0) Then
                            'ignore builtin categories
                            Continue For
                        Else
                            revitElement = m_Doc.GetElement(catgr.Id)
                            If revitElement Is Nothing Then
                                Continue For
                            End If
                        End If

                    Else
                        revitElement = TryCast(selectedObj, Element)
                        If revitElement Is Nothing Then
                            Continue For
                        End If

                    End If

                    deletedIdsList = New List(Of ElementId)

                    ' Each element is deleted inside a subtransaction that is rolled back at once.
                    ' This dry run returns every id Revit would remove along with it, without
                    ' changing the model.
                    Dim subTrans As New SubTransaction(Me.m_Doc)
                    Try
                        subTrans.Start()

                        deletedIdsList = CType(m_Doc.Delete(revitElement.Id), List(Of ElementId))

                        ' Rolling back before the log loop restores the dependents, so GetElement
                        ' below can still find them.
                        subTrans.RollBack()
                    Finally
                        If subTrans IsNot Nothing Then
                            subTrans.Dispose()
                        End If
                    End Try

                    ' More than one id means the delete would cascade. For example, if selected
                    ' element 101 yields ids 101, 205 and 206, then 101 is logged on its own and
                    ' 205 and 206 are logged with 101 as their cause.
                    If deletedIdsList.Count > 1 Then
                        For Each id As ElementId In deletedIdsList
                            If revitElement.Id.IntegerValue = id.IntegerValue Then
                                '------------------------------------------------------------------------------------------------------------------------------
                                'Add to DeleteLogList
                                '------------------------------------------------------------------------------------------------------------------------------
                                lstDeleteLog.Add(New DeletingLogItem(revitElement, Nothing))

                            Else
                                Dim element As Element = m_Doc.GetElement(id)

                                ' Ids that no longer resolve to an element are left out of the
                                ' log.
                                If element Is Nothing Then
                                    Continue For
                                End If

                                '------------------------------------------------------------------------------------------------------------------------------
                                'Add to DeleteLogList
                                '------------------------------------------------------------------------------------------------------------------------------
                                lstDeleteLog.Add(New DeletingLogItem(element, revitElement))
                            End If
                        Next
                    Else
                        '------------------------------------------------------------------------------------------------------------------------------
                        'Add to DeleteLogList
                        '------------------------------------------------------------------------------------------------------------------------------
                        lstDeleteLog.Add(New DeletingLogItem(revitElement, Nothing))
                    End If

                    ' Every element that got this far is collected for one real delete after the
                    ' loop.
                    elementIdList.Add(revitElement.Id)

                Next

                If (elementIdList.Count() > 0) Then
                    ' The real delete removes all collected ids at once. The count it returns
                    ' includes cascaded elements.
                    Dim deletedList As List(Of ElementId) = CType(m_Doc.Delete(elementIdList), List(Of ElementId))
                    Dim delMessage As String = String.Format(ResourceHelper.GetResourceString("TABLE.DeleteItem.DeleteSelected"), CInt((deletedList.Count())))

                    ' Example: with 3 elements selected and 5 ids deleted, the second message is
                    ' used with the values 5 and 2.
                    If (CInt((deletedList.Count())) > (elementIdList.Count())) Then
                        'Messages slightly different when pasted items were deleted.
                        delMessage = String.Format(CStr(ResourceHelper.GetResourceString("TABLE.DeleteItem.DeleteSelectedAndPasted")), CInt((deletedList.Count())), (CInt((deletedList.Count())) - (elementIdList.Count())))
                    End If

                    Dim form As New FormLogging(lstDeleteLog)
                    Try
                        form.LabelControl1.Text = delMessage

                        ' Only a Yes answer commits. Any other result falls through to the
                        ' rollback below.
                        If (form.ShowDialog() = DialogResult.Yes) Then
                            trans.Commit()

                            ' The refresh is queued with BeginInvoke, so it runs on the UI thread
                            ' after this handler has returned.
                            Me.BeginInvoke(New Action(Sub() table.RefreshData(False)))
                            ' Leaving here still disposes the transaction through Using and the
                            ' dialog through Finally.
                            Exit Sub
                        End If

                    Finally
                        If (form IsNot Nothing) Then
                            form.Dispose()
                        End If
                    End Try
                End If

                ' Reached when nothing could be deleted or the user did not confirm. The real
                ' deletions are undone here.
                trans.RollBack()
            End Using

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            ' Any exception is reported, and the active sheet is hidden if another sheet stays
            ' visible.
            HideWorksheet()
        End Try
    End Sub

    ''' <summary>
    ''' Renames the Revit elements of the selected rows to the text in their row's name column.
    ''' </summary>
    Private Sub saveElementName_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim sheet As DevExpress.Spreadsheet.Worksheet = Me.sscMain.ActiveWorksheet
            Dim table As Data.Table = WorkbookData.WorkbookDataStore.GetTable(sheet)

            If table Is Nothing Then
                Exit Sub
            End If

            ' Keys are sheet row indexes, which are used below to read the new name from the same
            ' row.
            Dim selectedelements As Dictionary(Of Integer, Object) = table.GetSelectedObjectsWithRowindex(False, True)
            If selectedelements.Count = 0 Then Exit Sub

            ' By default the name is read from the left column of the selected cell. When a
            ' visible column is bound to the "Name" attribute, that column is used instead.
            Dim nameColIdx As Integer = sheet.SelectedCell.LeftColumnIndex

            Dim nameColumn As Data.TableColumn = table.Columns.FirstOrDefault(Function(c) c.Visible AndAlso c.BoundAttribute IsNot Nothing AndAlso c.BoundAttribute.Name = "Name")
            If (nameColumn Is Nothing) = False Then
                nameColIdx = nameColumn.GetColumnIndex()
            End If

            ' Despite their names, these are flags: transCount marks at least one successful
            ' rename, and failCount marks at least one rejected rename.
            Dim transCount As Boolean = False
            Dim failCount As Boolean = False

            Dim trans As New Transaction(Me.m_Doc, String.Format(CStr(ResourceHelper.GetResourceString("TABLE.Edit.ChangeProperty.Description")), My.Application.Info.Title))
            Try
                trans.Start()

                For Each kvp As KeyValuePair(Of Integer, Object) In selectedelements
                    Dim index As Integer = kvp.Key
                    Dim revitElement As Autodesk.Revit.DB.Element = TryCast(kvp.Value, Autodesk.Revit.DB.Element)

                    If (revitElement Is Nothing) Then
                        Continue For
                    End If

                    Dim elementName As String = sheet(index, nameColIdx).Value.ToString()

                    ' An unchanged name is skipped, so it neither counts as a change nor risks an
                    ' error.
                    If (revitElement.Name = elementName) Then
                        Continue For
                    End If

                    ' A rejected rename is absorbed so the remaining rows are still processed; it
                    ' is only noted in failCount.
                    Try
                        revitElement.Name = elementName

                        If Not transCount Then
                            transCount = True
                        End If

                    Catch ex As Exception
                        If Not failCount Then
                            failCount = True
                        End If
                    End Try
                Next

                ' The transaction is committed only when something was renamed; otherwise it is
                ' rolled back.
                If transCount Then
                    trans.Commit()

                    Me.BeginInvoke(New Action(Sub() table.RefreshData(False)))
                Else
                    trans.RollBack()
                End If
            Finally
                If (trans IsNot Nothing) Then
                    trans.Dispose()
                End If
            End Try

            ' One message covers all rejected renames and is shown after the transaction is
            ' closed.
            If failCount Then
                MessageBox.Show(ResourceHelper.GetResourceString("CMD.Exception.RevertSuppressed"), My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    Private Sub TypeReportwithID_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The report is built on the active sheet by the factory; a failure hides that sheet.
            ReportFactory.CreateTypeReportByNumber(Me.sscMain.ActiveWorksheet, Me.m_Doc)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    Private Sub TypeReport_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The active sheet and the document go to the model-based elements report; a failure
            ' hides the sheet.
            ReportFactory.CreateModelBasedElementsReport(CType(Me.sscMain.ActiveWorksheet, DevExpress.Spreadsheet.Worksheet), Me.m_Doc)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    ''' <summary> The four view reports share this handler; the clicked item picks the report. </summary>
    Private Sub ViewReport_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiBenchmarksPlacedRooms.ItemClick, bbiBenchmarksViewsOnSheets.ItemClick, bbiViewFamilyTypes.ItemClick, bbiElementsOnWorksetsReport.ItemClick
        Try
            Dim sheet As DevExpress.Spreadsheet.Worksheet = Me.sscMain.ActiveWorksheet
            ' The clicked item selects the report, and any item other than the first three gets
            ' the workset elements report.
            If e.Item Is bbiBenchmarksPlacedRooms Then
                ReportFactory.CreatePlacedRoomsReport(sheet, Me.m_Doc)
            ElseIf e.Item Is bbiBenchmarksViewsOnSheets Then
                ReportFactory.CreateReportViewsOnSheets(sheet, Me.m_Doc)
            ElseIf e.Item Is bbiViewFamilyTypes Then
                ReportFactory.CreateViewFamilyReport(sheet, Me.m_Doc)
            Else
                ReportFactory.ElementsOfWorksetsReport(sheet, Me.m_Doc)
            End If

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    Private Sub LoadedFamily_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The loaded families dialog handles its own sheet work; an error is only reported.
            RevitTypeCommandCore.ShowLoadedFamiliesDialog(Me.sscMain.ActiveWorksheet, Me.m_Doc)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try

    End Sub

    Private Sub PreviewTypeProperty_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try

            ' Type properties are previewed for the active sheet; a failure hides the sheet.
            RevitTypeCommandCore.PreviewTypePropertiesDialog(sscMain.ActiveWorksheet, Me.m_Doc)
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try

    End Sub

    Private Sub TypeCatalog_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' The type catalog dialog works on the active sheet; a failure hides the sheet.
            RevitTypeCommandCore.ShowTypeCatalogDialog(Me.sscMain.ActiveWorksheet, Me.m_Doc)

        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
            HideWorksheet()
        End Try
    End Sub

    ''' <summary>
    ''' After a failed list or command the active worksheet is hidden, as long as another worksheet
    ''' stays visible to take its place.
    ''' </summary>
    Private Sub HideWorksheet()
        Dim sheet As DevExpress.Spreadsheet.Worksheet = sscMain.ActiveWorksheet
        ' Looks for a different worksheet that is still visible. If there is none, the method
        ' returns and the active sheet stays visible.
        Dim other As DevExpress.Spreadsheet.Worksheet = sscMain.Document.Worksheets.FirstOrDefault(Function(w) w IsNot sheet AndAlso w.Visible)
        If other Is Nothing Then Return
        ' Another sheet is activated first, so the sheet being hidden is no longer the active one.
        sscMain.ActiveWorksheet = other
        sheet.Visible = False
    End Sub

End Class
End Namespace
