' Holds the main form's ribbon and spreadsheet handlers. They convert cell fill colors to text
' codes and back, clear Revit view overrides for the elements selected in a linked table, refresh
' table styles, and open and save workbooks. ConfigureCustomCommandFactory sends the spreadsheet's
' own New, Open, Save and Save As commands to the handlers here. Before a document is replaced,
' these handlers check CanClose. After a load, the workbook's custom XML is read into
' WorkbookDataStore against m_uiDoc, and paths chosen in a dialog are added to m_MRU. Cell edits
' run between BeginUpdate and EndUpdate, and Revit edits run inside a Transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Menu
Imports DevExpress.XtraSpreadsheet.Services
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Imports Color = System.Drawing.Color

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm


#Region "Spread Sheet Events"

        ''' <summary> Writes the fill color of the selected visible cells into them as a color code. </summary>
        Private Sub bbiColorToCode_ItemClick(a As Object, c As DevExpress.XtraBars.ItemClickEventArgs)

            ' Batches all cell changes into one update; the Finally block calls EndUpdate on every
            ' path, including after an exception.
            sscMain.BeginUpdate()

            ' color must be not empty AND
            ' its color code must be appended into Cell
            Try

                Dim ws As Worksheet = sscMain.ActiveWorksheet
                Dim clr As Color

                ' The selection can cover rows hidden by filtering, so cells in hidden rows are
                ' left unchanged.
                For Each cell As Cell In ws.Selection

                    If ws.Rows(cell.RowIndex).Visible Then

                        clr = cell.FillColor
                        ' Cells with no fill keep their content; a filled cell's existing value is
                        ' overwritten by its code.
                        If Not clr.IsEmpty Then

                            Dim str As String = Nothing
                            ' Gives text such as "R:255 G:128 B:0", which is the form
                            ' bbiCodeToColor parses; alpha is not written.
                            str = String.Format("R:{0} G:{1} B:{2}", cell.FillColor.R.ToString, cell.FillColor.G.ToString,
                                                cell.FillColor.B)
                            cell.SetValue(str)

                        End If
                    End If
                Next cell
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            Finally
                sscMain.EndUpdate()
            End Try
        End Sub

        ''' <summary> Sets the fill color of the selected visible cells from their color code. </summary>
        Private Sub bbiCodeToColor_ItemClick(a As Object, c As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles bbiCodeToColor.ItemClick
            sscMain.BeginUpdate()
            Try
                Dim ws As Worksheet = sscMain.ActiveWorksheet
                Dim arr() As String
                For Each cell As Cell In ws.Selection
                    If ws.Rows(cell.RowIndex).Visible Then
                        ' Any value is turned into text, so numbers and empty cells simply fail
                        ' the "R:" test below.
                        Dim str As String = cell.Value.ToString
                        ' Only text starting with "R:" is parsed. The code written by ColorToCode,
                        ' "R:10 G:20 B:30", and "R:10-20-30" both give red 10, green 20, blue 30.
                        If str.StartsWith("R:") Then
                            ' Trace: "R:10 G:20 B:30" becomes "10 G:20 B:30", then "10-20 B:30",
                            ' then "10-20-30", and splits into "10", "20", "30".
                            arr = str.Replace("R:", "").Replace(" G:", "-").Replace(" B:", "-").Split(New Char() {"-"c})
                            ' Text that does not give exactly three parts, such as "R:10 G:20", is
                            ' skipped and the loop moves on.
                            If arr.Length <> 3 Then
                                Continue For
                            End If
                            ' Non-numeric parts make Convert.ToInt32 throw, and values outside 0
                            ' to 255 make FromArgb throw. Either exception ends the whole loop,
                            ' and cells colored earlier keep their new fill. The three-value
                            ' FromArgb gives an opaque color.
                            cell.FillColor = Color.FromArgb(Convert.ToInt32(arr(0)),
                                                            Convert.ToInt32(arr(1)),
                                                            Convert.ToInt32(arr(2)))
                        End If
                    End If
                Next cell
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            Finally
                sscMain.EndUpdate()
            End Try
        End Sub

        ''' <summary> Clears the graphic overrides of the elements selected in the active table. </summary>
        Private Sub bbiTestFormat_ItemClick(a As Object, c As DevExpress.XtraBars.ItemClickEventArgs)

            Try

                Dim ws As Worksheet = sscMain.ActiveWorksheet
                ' Nothing means the active worksheet has no linked table in the store.
                Dim table As Wellalor.RevitAddin.Tables.Data.Table = WorkbookData.WorkbookDataStore.GetTable(ws)

                If table Is Nothing Then Return

                Dim el As List(Of Object) = table.GetSelectedObjects(False, False)
                If el.Count = 0 Then Return

                ' Apply graphic override

                Dim v As Autodesk.Revit.DB.View = m_uiDoc.ActiveView
                ' Overrides are set per view, so without an active view there is nothing to clear.
                If v Is Nothing Then Return
                ' Revit allows model changes only inside a started transaction; its name carries
                ' the application title.
                Using tx As New Transaction(m_Doc, String.Format("{0} - SpreadSheet Publish",
                                                               My.Application.Info.Title))

                    tx.Start()

                    For Each o As Object In el

                        ' Selected objects that are not Revit elements are ignored.
                        Dim vrev As Element = TryCast(o, Element)

                        ' Only elements with no owner view, which are not view-specific, are
                        ' reset.
                        If vrev IsNot Nothing AndAlso vrev.OwnerViewId = ElementId.InvalidElementId Then

                            ' Clear any prev overrides
                            Dim og As New OverrideGraphicSettings()
                            ' A new OverrideGraphicSettings carries no overrides, so applying it
                            ' resets the element's look in this view.
                            v.SetElementOverrides(vrev.Id, og)
                        End If
                    Next

                    tx.Commit()
                End Using

                ' Posted to the form's message queue, so the table restyles after this handler and
                ' the transaction have finished.
                Me.BeginInvoke(New Action(Sub() table.UpdateStyle()))

            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary> Executes the 'refresh' item click action. </summary>
        Private Sub bbiRefresh_ItemClick(a As Object, c As DevExpress.XtraBars.ItemClickEventArgs)
            Try
                ' Restyles only the tables on the active worksheet; see UpdateTableStyles.
                UpdateTableStyles()
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

#End Region

        Public Sub InitSkins()
            ' Turns on skinning of the form frame and registers the extra skin set so those skins
            ' can be chosen.
            DevExpress.Skins.SkinManager.EnableFormSkins()
            DevExpress.UserSkins.BonusSkins.Register()
        End Sub

        Private Sub ConfigureCustomCommandFactory()
            ' The control's current command factory is fetched so it can be handed to the
            ' replacement service.
            Dim svc As ISpreadsheetCommandFactoryService = CType(sscMain.GetService(GetType(ISpreadsheetCommandFactoryService)), ISpreadsheetCommandFactoryService)
            Dim cs As CustomService = New CustomService(svc)
            ' After this call the control builds its commands through cs; Control is set just
            ' after.
            sscMain.ReplaceService(Of ISpreadsheetCommandFactoryService)(cs)
            cs.Control = sscMain
            ' Each file command id is bound to a callback on this form, replacing the stock
            ' behavior of those commands.
            cs.AddCustomCommand(SpreadsheetCommandId.FileNew, New CustomNewDocumentCommand(sscMain, AddressOf sscMain_NewClick))
            cs.AddCustomCommand(SpreadsheetCommandId.FileOpen, New CustomOpenDocumentCommand(sscMain, AddressOf sscMain_OpenClick))
            cs.AddCustomCommand(SpreadsheetCommandId.FileSave, New CustomSaveDocumentCommand(sscMain, AddressOf sscMain_SaveDocumentChangesItemClick))
            cs.AddCustomCommand(SpreadsheetCommandId.FileSaveAs, New CustomSaveDocumentAsCommand(sscMain, AddressOf sscMain_SaveClick))
        End Sub

        ''' <summary> Creates a new spreadsheet document. </summary>
        Private Sub sscMain_NewClick()
            Try
                ' A False result keeps the current document untouched.
                If Not CanClose() Then
                    Return
                End If

                sscMain.CreateNewDocument()
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary> Executes the 'spreadsheet control open click' action. </summary>
        Private Sub sscMain_OpenClick()
            Try
                Dim ofd As New OpenFileDialog With {
                    .Filter = "dat27 sheet(*.xlsx)|*.xlsx"
                }

                ' ReadOnlyChecked only sets the dialog's read-only box; the load below does not
                ' read it.
                ofd.RestoreDirectory = True
                ofd.ReadOnlyChecked = True
                ofd.CheckPathExists = True
                ofd.DereferenceLinks = True
                ofd.ValidateNames = True
                ofd.AddExtension = False

                Using ofd
                    If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        ' CanClose is asked only after a file is picked, so cancelling the dialog
                        ' never prompts.
                        If Not CanClose() Then
                            Return
                        End If
                        sscMain.LoadDocument(ofd.FileName, DocumentFormat.Xlsx)
                        ' Must follow LoadDocument, because it reads the custom XML from the
                        ' document that was just loaded.
                        WorkbookData.WorkbookDataStore.LoadFromCustomXml(sscMain.Document, m_uiDoc)

                        ' Adds the opened path to the recent-files list.
                        m_MRU.InsertElement(ofd.FileName)
                    End If
                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary> Opens the recent file whose path the clicked label passes as sender. </summary>
        Private Sub MRUList_LabelClicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If Not CanClose() Then
                    Return
                End If
                ' The sender is the file path itself, cast to String; this load does not add it to
                ' m_MRU again.
                sscMain.LoadDocument(CStr(sender), DocumentFormat.Xlsx)
                WorkbookData.WorkbookDataStore.LoadFromCustomXml(sscMain.Document, m_uiDoc)
                setStatusString()
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Sub sscMain_SaveDocumentChangesItemClick()
            Try

                ' A document with no path, or one still at the default start file path (a
                ' case-sensitive match), goes to Save As so the start file is not overwritten.
                If String.IsNullOrEmpty(sscMain.Document.Path) Or
                        String.Compare(sscMain.Document.Path, My.Settings.GlobalSettings.DefaultStartFilePath, False) = 0 Then

                    sscMain_SaveClick()
                    Return
                End If

                ' Otherwise the document is written back to its current path.
                sscMain.Document.SaveDocument(sscMain.Document.Path)
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        Private Sub sscMain_SaveClick()
            Dim sf As SaveFileDialog
            Try
                sf = New SaveFileDialog With {
                    .Filter = "dat27 sheet(*.xlsx)|*.xlsx"
                }

                sf.RestoreDirectory = True
                sf.CreatePrompt = False
                sf.CheckPathExists = True
                ' Choosing an existing file asks for confirmation before replacing it.
                sf.OverwritePrompt = True
                sf.DereferenceLinks = True
                sf.ValidateNames = True
                sf.AddExtension = False

                If sf.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                    sscMain.SaveDocument(sf.FileName, DocumentFormat.Xlsx)

                    ' The saved path goes to the recent-files list, and the title is refreshed to
                    ' show the new file name.
                    m_MRU.InsertElement(sf.FileName)

                    setStatusString()
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try
        End Sub

        ''' <summary> Updates the style of the tables on the active worksheet. </summary>
        Private Sub UpdateTableStyles()
            'Apply style to data
            For Each c As ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(sscMain.Document).ConnectedObjects
                ' A connected object is restyled only when it is a Table whose defined name lies
                ' on the active worksheet.
                If c.DefinedName.Range.Worksheet Is sscMain.ActiveWorksheet And TypeOf c Is Wellalor.RevitAddin.Tables.Data.Table Then
                    CType(c, Wellalor.RevitAddin.Tables.Data.Table).UpdateStyle()
                End If
            Next
        End Sub

        ''' <summary> Sets a status string. </summary>
        Private Sub setStatusString()

            Dim strStatus As String
            strStatus = ""

            ' During evaluation the title also shows the remaining days; otherwise the status part
            ' is empty.
            If MyRegistry.GetLicenseManager().IsEvaluating Then
                strStatus = String.Format(My.Resources.EvaluationStatus, MyRegistry.GetLicenseManager().RemainingDays)
            End If

            ' TitleFormat receives the file name, or Untitled when the document has no path,
            ' followed by the status text.
            Me.Text = String.Format(My.Resources.TitleFormat,
                                    If(String.IsNullOrEmpty(sscMain.Document.Path), My.Resources.Untitled, System.IO.Path.GetFileName(sscMain.Document.Path)),
                                    strStatus)

        End Sub

#Region "MRU Properties"

        Private Sub navigateToMRUView(ByVal a As Object, ByVal c As System.EventArgs)
            Dim item As SpreadsheetMenuItem = CType(a, SpreadsheetMenuItem)
            ' The menu item's Tag holds the Revit view to show; any other tag ends the handler.
            Dim selView As Autodesk.Revit.DB.View = TryCast(item.Tag, Autodesk.Revit.DB.View)
            If selView Is Nothing Then Exit Sub

            m_uiDoc.ActiveView = selView

            ' Only a view already open in the UI can be zoomed, so a view with no open window is
            ' activated without zooming.
            Dim u As UIView = m_uiDoc.GetOpenUIViews().FirstOrDefault(Function(uiv) uiv.ViewId = selView.Id)
            If u IsNot Nothing Then
                u.ZoomToFit()
            End If
        End Sub

#End Region

        Private Sub RefreshShortcut_Click(ByVal a As Object, ByVal c As System.EventArgs)
            ' Reuses the Refresh button's click so the shortcut and the ribbon item run the same
            ' path.
            bbiRefresh.PerformClick()
        End Sub

    End Class

End Namespace
