' Ribbon and application-menu handlers for the main spreadsheet form, moving data between the open
' Revit model and the worksheet. The create and import handlers gather a choice through a dialog
' (schedule, categories or attribute), build a Data.Table or Data.SingleField from it, and
' register that object with WorkbookDataStore against the active worksheet. Refresh, update and
' delete commands then find the registered objects for the active sheet and act on them, with the
' longer work run through RunWithProgress. The four table-creating handlers first copy the current
' Revit selection into MyRegistry.SelectedElmenetIds. Each Try block passes exceptions to
' HandleException.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm


        ''' <summary>
        ''' Runs when the application menu closes: redraws the ribbon, hides the popup, loads
        ''' settings and then, if auto-save is on, saves the workbook over its current file as xlsx.
        ''' </summary>
        Private Sub appMenu_CloseUp(ByVal sender As Object, ByVal e As EventArgs)
            ribbonControl.Refresh()

            appMenu.HidePopup()

            LoadSettings(Me)

            ' A workbook that has never been saved has an empty Path, so auto-save is skipped and
            ' SaveDocument is never given an empty target.
            If IsAutoSaveEnabled(Me) AndAlso Not String.IsNullOrEmpty(sscMain.Document.Path) Then
                sscMain.SaveDocument(sscMain.Document.Path, DocumentFormat.Xlsx)
            End If
        End Sub

        Private Sub iAbout_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iAbout.ItemClick
            ' The Using block disposes the About box after its modal ShowDialog returns.
            Using About As New AboutBox()
                About.ShowDialog(Me)
            End Using

        End Sub

        ''' <summary>
        ''' Shows the settings dialog modally over the form; the menu popup is hidden first so it
        ''' does not stay open behind the dialog.
        ''' </summary>
        Private Sub bbiSettings_ItemClick(sender As Object, e As EventArgs)
            Using SettingsDlg As New SettingDialog
                Dim Result As DialogResult

                appMenu.HidePopup()

                Result = SettingsDlg.ShowDialog(Me)
                If Result = DialogResult.OK Then
                End If
            End Using
        End Sub

        Private Sub skinMenu_Gallery_ItemClick(sender As Object, e As EventArgs)
            ShowSettings(Me)
        End Sub

        ''' <summary>
        ''' Imports an existing Revit schedule as a table: pick a schedule, convert it with
        ''' ViewScheduleUtils.Create, then attach the result to the active worksheet.
        ''' </summary>
        Private Sub bbiImportSchedules_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiImportSchedules.ItemClick
            Try
                Dim activeWorksheet = sscMain.ActiveWorksheet
                ' The current Revit selection is stored before any dialog opens, so later code
                ' reading MyRegistry sees what was selected when the command started.
                Utils.MyRegistry.SelectedElmenetIds = m_uiDoc.Selection.GetElementIds()
                ' Despite its name this list holds ViewSchedule elements, reduced by
                ' IsImportableSchedule to the kinds that can be imported.
                Dim scheduleNames = New FilteredElementCollector(
                    m_Doc).OfClass(
                    GetType(ViewSchedule)).ToElements().Where(AddressOf IsImportableSchedule).ToList()

                ' With no importable schedules the handler ends without a dialog or message.
                If scheduleNames.Count > 0 Then
                    ' The attribute list is taken from the first schedule only and is used to
                    ' describe every entry in the dialog.
                    Using DlgTag As New SimpleElementDialog(
                        scheduleNames,
                        GetObjectAttributes(scheduleNames(0)),
                        False,
                        False,
                        Nothing)

                        Dim scheduleName As String
                        Dim scheduleElement As ViewSchedule = Nothing

                        Dim result As DialogResult = DlgTag.ShowDialog(Me)

                        If result = DialogResult.OK Then

                            Dim table As Data.Table
                            scheduleElement = CType(DlgTag.SelectedElement, ViewSchedule)
                            ' scheduleName is cleared before Create; if it holds text afterwards,
                            ' that text is shown as a warning, but the table is still added.
                            scheduleName = Nothing
                            table = Data.ViewScheduleUtils.Create(
                                    scheduleElement,
                                    scheduleName)
                            If Not String.IsNullOrEmpty(scheduleName) Then
                                Utils.Helpers.ShowWarning(scheduleName)
                            End If
                            WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table)
                        End If
                    End Using
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new table from categories the user picks, with False as the second
        ''' ElementCollection.Create argument, and adds it only if the edit dialog is confirmed.
        ''' </summary>
        Private Sub bbiNewCategorySchedule_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try

                Dim activeWorksheet = sscMain.ActiveWorksheet
                Utils.MyRegistry.SelectedElmenetIds = m_uiDoc.Selection.GetElementIds()
                Dim bics As New List(Of BuiltInCategory)
                Using CatDlg As New CategoriesDialog(
                    m_Doc.Settings.Categories,
                    True,
                    Nothing)
                    If CatDlg.ShowDialog(Me) = DialogResult.OK Then
                        bics = CatDlg.SelectedBICs
                    End If
                End Using
                ' bics starts as an empty list, so a cancelled category dialog or an empty
                ' selection both end here before any collection is built.
                If bics.Count = 0 Then Return
                ' The False argument is the only difference from bbiNewCategoryInstance, which
                ' passes True and also restyles the table afterwards.
                Dim c = Data.ElementCollection.Create(
                    bics,
                    False)

                Dim table As New Data.Table(
                    Nothing,
                    c,
                    False)

                ' The edit dialog receives the spreadsheet document; on Cancel the table is never
                ' added to the store and is simply dropped.
                Using EditDlg As New TableEditDialog(
                    table,
                    Me.sscMain.Document)

                    If EditDlg.ShowDialog(Me) = DialogResult.OK Then
                        WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table)
                    End If
                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
                Return
            End Try
        End Sub

        ''' <summary>
        ''' Same flow as bbiNewCategorySchedule, but passes True to ElementCollection.Create and
        ''' restyles the table after adding it.
        ''' </summary>
        Private Sub bbiNewCategoryInstance_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Dim activeWorksheet = sscMain.ActiveWorksheet
                Utils.MyRegistry.SelectedElmenetIds = m_uiDoc.Selection.GetElementIds()
                Dim bics As New List(Of BuiltInCategory)
                Using CatDlg As New CategoriesDialog(
                    m_Doc.Settings.Categories,
                    True,
                    Nothing)
                    If CatDlg.ShowDialog(Me) = DialogResult.OK Then
                        bics = CatDlg.SelectedBICs
                    End If
                End Using

                If bics.Count = 0 Then Return
                Dim c = Data.ElementCollection.Create(
                    bics,
                    True)

                Dim table As New Data.Table(Nothing, c, False)
                Using TblEditDlg As New TableEditDialog(
                    table,
                    Me.sscMain.Document)

                    If TblEditDlg.ShowDialog(Me) = DialogResult.OK Then
                        WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table)
                        ' UpdateStyle runs only after AddTable, so the table is already tied to
                        ' the worksheet when styling is applied.
                        Utils.Helpers.RunWithProgress(New Action(Sub() table.UpdateStyle()), Me)
                    End If
                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Same steps as bbiNewCategorySchedule, so both create a collection with False and add the
        ''' table only when the edit dialog returns OK.
        ''' </summary>
        Private Sub bbiNewInstanceSchedule_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiNewInstanceSchedule.ItemClick
            Try
                Dim activeWorksheet = sscMain.ActiveWorksheet
                Utils.MyRegistry.SelectedElmenetIds = m_uiDoc.Selection.GetElementIds()

                Dim bics As New List(Of BuiltInCategory)
                Using CatDlg As New CategoriesDialog(
                    m_Doc.Settings.Categories,
                    True,
                    Nothing)
                    If CatDlg.ShowDialog(Me) = DialogResult.OK Then
                        bics = CatDlg.SelectedBICs
                    End If
                End Using
                If bics.Count = 0 Then Return
                Dim c = Data.ElementCollection.Create(
                    bics,
                    False)
                Dim table As New Data.Table(Nothing, c, False)
                If Not table Is Nothing Then
                    Using TblEditDlg As New TableEditDialog(
                        table,
                        Me.sscMain.Document)

                        If TblEditDlg.ShowDialog(Me) = DialogResult.OK Then
                            WorkbookData.WorkbookDataStore.AddTable(sscMain.ActiveWorksheet, table)
                        End If
                    End Using
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Inserts one model attribute as a single-cell field at the current selection.
        ''' </summary>
        Private Sub bbiSingleField_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiSingleField.ItemClick
            Try

                ' Any selection other than exactly one cell returns silently, with no message to
                ' the user.
                If Not HasValidSelection(sscMain.ActiveWorksheet) Then
                    Return
                End If

                Using AttributeDlg As New SingleAttributeDialog(
                    Data.SingleField.GetAvailableAttributes())

                    If AttributeDlg.ShowDialog(Me) = DialogResult.OK Then
                        ' The field is built from the model document and the chosen attribute and
                        ' attached to the active worksheet.
                        WorkbookData.WorkbookDataStore.AddSingleField(sscMain.ActiveWorksheet,
                            New Data.SingleField(
                            m_Doc,
                            AttributeDlg.SelectedAttribute))
                    End If
                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Reloads data through LoadSheetObjects; the context-menu variant bbiPMRefreshAll calls
        ''' LoadAllObjects instead.
        ''' </summary>
        Private Sub bbiRefreshAll_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Utils.Helpers.RunWithProgress(New Action(AddressOf LoadSheetObjects), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        Private Sub bbiRefreshSelectedColumns_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                ' Columns come from the active sheet's selection; with none selected the command
                ' does nothing.
                Dim columns = WorkbookData.WorkbookDataStore.GetSelectedColumns(sscMain.ActiveWorksheet, True)
                If columns.Count = 0 Then Return
                ' RefreshData runs only on the selected columns of the active sheet's table,
                ' inside RunWithProgress.
                Utils.Helpers.RunWithProgress(New Action(Sub() WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet).RefreshData(True, Nothing, columns)), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Same body as bbiRefreshSelectedColumns_ItemClick, for the entry wired through its
        ''' Handles clause.
        ''' </summary>
        Private Sub bbiPMRefreshSelectedColumns_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiPMRefreshSelectedColumns.ItemClick
            Try
                Dim columns = WorkbookData.WorkbookDataStore.GetSelectedColumns(sscMain.ActiveWorksheet, True)
                If columns.Count = 0 Then Return
                Utils.Helpers.RunWithProgress(New Action(Sub() WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet).RefreshData(True, Nothing, columns)), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Calls LoadAllObjects, where the ribbon's Refresh All calls LoadSheetObjects.
        ''' </summary>
        Private Sub bbiPMRefreshAll_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Utils.Helpers.RunWithProgress(New Action(AddressOf LoadAllObjects), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Writes through WriteCurrentSheetItems; the context-menu Update All calls
        ''' WriteConnectedItems.
        ''' </summary>
        Private Sub bbiUpdateAll_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Utils.Helpers.RunWithProgress(New Action(AddressOf WriteCurrentSheetItems), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        Private Sub bbiUpdateSelectedColumns_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                ' An empty column selection ends the command before any write starts.
                Dim columns = WorkbookData.WorkbookDataStore.GetSelectedColumns(sscMain.ActiveWorksheet, True)
                If columns.Count = 0 Then Return
                ' WriteData is limited to the selected columns, mirroring RefreshData in the
                ' refresh handlers.
                Utils.Helpers.RunWithProgress(New Action(Sub() WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet).WriteData(True, Nothing, columns)), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Same body as bbiUpdateSelectedColumns_ItemClick.
        ''' </summary>
        Private Sub bbiPMUpdateSelectedColumns_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Dim columns = WorkbookData.WorkbookDataStore.GetSelectedColumns(sscMain.ActiveWorksheet, True)
                If columns.Count = 0 Then Return
                Utils.Helpers.RunWithProgress(New Action(Sub() WorkbookData.WorkbookDataStore.GetTable(sscMain.ActiveWorksheet).WriteData(True, Nothing, columns)), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Calls WriteConnectedItems, where the ribbon's Update All calls WriteCurrentSheetItems.
        ''' </summary>
        Private Sub bbiPMUpdateAll_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                Utils.Helpers.RunWithProgress(New Action(AddressOf WriteConnectedItems), Me)
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary>
        ''' Removes the connected object under the first selected cell after a type-specific Yes/No
        ''' confirmation.
        ''' </summary>
        Private Sub bbiDeleteObject_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try
                ' The lookup uses only SelectedCell(0), so with a multi-cell range only its first
                ' cell decides which object is found.
                Dim connectedObject As Data.ConnectedObject = WorkbookData.WorkbookDataStore.FindConnectedObject(
                    sscMain.Document,
                    sscMain.ActiveWorksheet.SelectedCell(0))

                ' If no object sits under the cell, or it is neither a SingleField nor a Table,
                ' nothing is removed and no message is shown.
                If connectedObject IsNot Nothing Then
                    If TypeOf connectedObject Is Data.SingleField Then
                        If DevExpress.XtraEditors.XtraMessageBox.Show(
                            My.Resources.DeleteFieldQuestion,
                            My.Application.Info.Title,
                            MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            WorkbookData.WorkbookDataStore.RemoveObject(sscMain.ActiveWorksheet, connectedObject)
                        End If
                    ElseIf TypeOf connectedObject Is Data.Table AndAlso
                        DevExpress.XtraEditors.XtraMessageBox.Show(
                            My.Resources.DeleteTableQuestion,
                            My.Application.Info.Title,
                            MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        WorkbookData.WorkbookDataStore.RemoveObject(sscMain.ActiveWorksheet, connectedObject)
                    End If
                End If
            Catch exp As Exception
                Utils.Helpers.HandleException(exp)
            End Try
        End Sub


        ''' <summary> A single field goes into one cell, so exactly one cell must be selected. </summary>
        Private Shared Function HasValidSelection(sheet As DevExpress.Spreadsheet.Worksheet) As Boolean
            ' Example: a selection of B2:C2 gives ColumnCount 2, so the check fails and no field
            ' is inserted.
            Return sheet.Selection.RowCount = 1 AndAlso sheet.Selection.ColumnCount = 1
        End Function

        ''' <summary> Schedules that list elements; templates, revision and keynote schedules are left out. </summary>
        Private Shared Function IsImportableSchedule(element As Element) As Boolean
            ' TryCast yields Nothing for any element that is not a ViewSchedule, and the first
            ' condition then rejects it.
            Dim schedule As ViewSchedule = TryCast(element, ViewSchedule)
            Return schedule IsNot Nothing AndAlso Not schedule.IsTemplate AndAlso
                Not schedule.IsTitleblockRevisionSchedule AndAlso Not schedule.IsInternalKeynoteSchedule
        End Function

        ''' <summary>
        ''' Opens the edit dialog for the table on the active worksheet and reloads its data when
        ''' the user confirms.
        ''' </summary>
        Private Sub bbiTableProperty_ItemClick(sender As Object, e As ItemClickEventArgs)
            Try

                Dim table = WorkbookData.WorkbookDataStore.GetTable(
                    sscMain.ActiveWorksheet)
                If Not table Is Nothing Then
                    ' Sheet redraws stay locked from here until the Finally block, covering the
                    ' format read, the dialog and the reload.
                    sscMain.BeginUpdate()

                    ' The format is read back from the sheet first, so changes the user made
                    ' directly in the sheet appear in the dialog.
                    table.UpdateFormatFromSheet()
                    ' Unlike the creation handlers, no spreadsheet document is passed to the
                    ' dialog here.
                    Using EditDlg As New TableEditDialog(
                        table,
                        Nothing)
                        If EditDlg.ShowDialog(Me) = DialogResult.OK Then
                            Utils.Helpers.RunWithProgress(
                                New Action(Sub() table.LoadData()), Me)
                            ' Formulas are recalculated after the load, so cells depending on the
                            ' table show its new values.
                            sscMain.Document.Calculate()
                        Else
                            ' Cancel is turned into an OperationCanceledException, which reaches
                            ' HandleException like any other failure.
                            Throw New OperationCanceledException
                        End If
                    End Using
                End If

            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
                Return
            Finally
                ' EndUpdate runs only when the lock is held, so a sheet without a table, where
                ' BeginUpdate was never called, is not unlocked.
                If sscMain.IsUpdateLocked Then sscMain.EndUpdate()
            End Try
        End Sub

    End Class

End Namespace
