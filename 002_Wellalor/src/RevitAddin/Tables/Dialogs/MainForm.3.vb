' Runs the main form's lifecycle and the spreadsheet's context menu. On load it restores the
' window layout, makes sure the default workbook exists, opens the start document chosen in
' settings, restores the shortcut presets and their drop-down menu, and reads the workbook data
' store from the document's custom XML. On close it writes the presets, the MRU list and the
' layout back to My.Settings. Export writes the data store into the document, and the Apply
' handlers write connected items back to the model. The cell popup menu gains table-specific items
' at its top.
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.Data
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Menu
Imports Wellalor.RevitAddin.Tables.Configuration
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Class Member Variables"

#End Region ' Class Member Variables

#Region "Main Form - MRU, Tooltip, Context Menu"


#End Region ' Main Form - MRU, Tooltip, Context Menu

    ''' <summary>
    ''' A close is refused while the cancel button is visible or CanClose returns False, and a
    ''' refused close persists nothing.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        If bbiCancel.Visibility = BarItemVisibility.Always Then
            e.Cancel = True
            Return
        End If
        If Not CanClose() Then
            e.Cancel = True
            Return
        End If
        ' This is the same presets string that MainForm_Load reads back.
        My.Settings.GlobalSettings.TablePresetsXmlString = m_shortcutManager.ShortcutsToXMLString()
        If m_MRU IsNot Nothing Then
            m_MRU.Save()
        End If
        My.Settings.LastGUILayout.StartPosition = Me.Location
        My.Settings.LastGUILayout.FormSize = Me.Size
        My.Settings.LastGUILayout.Maximized = (Me.WindowState = FormWindowState.Maximized)
        My.Settings.Save()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs)
        ' Any exception stops the rest of loading, except a failed start-file load: that is
        ' shown and loading goes on with the document already there, so the presets are loaded.
        Try
            ' m_MRU is assigned first, so if a later load step throws, closing can still save it.
            m_MRU = New MRUArrayList(pcAppMenuFileLabels, My.Resources.PinOff, My.Resources.PinOn)
            AddHandler m_MRU.LabelClicked, AddressOf MRUList_LabelClicked
            m_MRU.Init()
            ' On the first run there is no saved layout, so a new GUILayout is stored and the
            ' designer size and position stay.
            If My.Settings.LastGUILayout Is Nothing Then
                My.Settings.LastGUILayout = New GUILayout()
            Else
                Me.Size = My.Settings.LastGUILayout.FormSize
                Me.Location = My.Settings.LastGUILayout.StartPosition
                Dim formLocation As Point = Me.Location
                ' A negative X or Y, for example a saved position of (-8, 120), moves the form to
                ' (0, 0). A position past the right or bottom edge is not checked.
                If formLocation.X < 0 Or Me.Location.Y < 0 Then
                    Me.Location = New Point(0, 0)
                End If
                If My.Settings.LastGUILayout.Maximized Then
                    Me.WindowState = FormWindowState.Maximized
                End If
            End If

            ' The default workbook's folder and an empty xlsx file are created if they are
            ' missing, so later code can find a file at that path.
            If Not Directory.Exists(Path.GetDirectoryName(Utils.Constants.Default_Workbook_Path)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(Utils.Constants.Default_Workbook_Path))
            End If
            If Not File.Exists(Utils.Constants.Default_Workbook_Path) Then
                sscMain.CreateNewDocument()
                sscMain.SaveDocument(Utils.Constants.Default_Workbook_Path, DevExpress.Spreadsheet.DocumentFormat.Xlsx)
            End If

            ' The project-default and empty modes both start a new document, and default-file mode
            ' loads the configured path as xlsx. Any other value leaves whatever document the
            ' control already holds.
            Select Case My.Settings.GlobalSettings.StartFileMode
                Case StartFileMode.ProjectDefaultFile
                    sscMain.CreateNewDocument()
                Case StartFileMode.EmptyFile
                    sscMain.CreateNewDocument()
                Case StartFileMode.DefaultFile
                    Try
                        sscMain.LoadDocument(My.Settings.GlobalSettings.DefaultStartFilePath, DevExpress.Spreadsheet.DocumentFormat.Xlsx)
                    Catch ex As Exception
                        Utils.Helpers.HandleException(ex)
                    End Try
            End Select

            ' Presets are restored only when a saved string exists. Otherwise the manager keeps
            ' its current shortcuts.
            If Not String.IsNullOrEmpty(My.Settings.GlobalSettings.TablePresetsXmlString) Then
                m_shortcutManager.XMLStringToShortcuts(My.Settings.GlobalSettings.TablePresetsXmlString)
            End If

            m_shortcutManager.TypeNamesSingular.Add("", My.Resources.ShortcutTypeSingular)
            m_shortcutManager.TypeNamesPlural.Add("", My.Resources.ShortcutTypePlural)
            ' The menu works on ShortcutTable objects and calls back into ApplyShortcut,
            ' SaveShortcut and ShortcutMenuOpening on this form. It opens as the drop-down of
            ' bbiShortcuts.
            m_shortcutContextMenu = New ShortCutDevExpressUI.ShortcutContextMenu(m_shortcutManager, "", GetType(ShortcutTable), AddressOf ApplyShortcut, AddressOf SaveShortcut, Me, AddressOf ShortcutMenuOpening, Nothing, Nothing, 0, 5, 5, Nothing, Nothing, Nothing, Nothing, True)
            bbiShortcuts.DropDownControl = m_shortcutContextMenu

            ' This runs after the start document is settled, so the data store reflects whichever
            ' file was actually opened.
            WorkbookData.WorkbookDataStore.LoadFromCustomXml(sscMain.Document, m_uiDoc)

            ' The shared default controller is changed, so KeepWhileHovered affects every control
            ' that uses it. Hovering keeps a tooltip open long enough to click its hyperlinks.
            Dim toolTip As ToolTipController = ToolTipController.DefaultController
            toolTip.KeepWhileHovered = True
            AddHandler toolTip.HyperlinkClick, AddressOf ribbonControl_HyperlinkClick

            Ribbon.SelectedPage = rpRevit
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Before each export the modified flag is cleared and the data store is written into custom
    ''' XML, so the file carries what LoadFromCustomXml reads on the next load.
    ''' </summary>
    Private Sub sscMain_BeforeExport(sender As Object, e As DevExpress.Spreadsheet.SpreadsheetBeforeExportEventArgs)
        sscMain.Document.Modified = False
        WorkbookData.WorkbookDataStore.SaveToCustomXml(sscMain.Document)
    End Sub

    ''' <summary>
    ''' Reloading after the write makes the sheets show the model's state as it is after the write.
    ''' </summary>
    Private Sub OnApply(sender As Object, e As EventArgs)
        WriteConnectedItems()
        LoadAllObjects()
    End Sub

    Private Sub sscMain_ContentChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' This skips the reload and refreshes the active view instead. Close then goes through
    ''' FormClosing, so CanClose can still stop it.
    ''' </summary>
    Private Sub OnApplyAndClose(sender As Object, e As EventArgs)
        WriteConnectedItems()
        m_uiDoc.RefreshActiveView()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The sheet found by the inserted name and the active worksheet are passed to
    ''' WorksheetTags.CopyTags.
    ''' </summary>
    Private Sub sscMain_SheetInserted(sender As Object, e As DevExpress.Spreadsheet.SheetInsertedEventArgs)
        If e.SheetName.StartsWith("") Then
            WorksheetTags.CopyTags(sscMain.Document.Worksheets(e.SheetName), sscMain.ActiveWorksheet)
        End If
    End Sub

    ''' <summary>
    ''' Items are each inserted at index 0, so the last one added ends up on top. The final order is
    ''' Select, Open view, Preview, Edit, then the standard items.
    ''' </summary>
    Private Sub sscMain_PopupMenuShowing(sender As Object, e As DevExpress.XtraSpreadsheet.PopupMenuShowingEventArgs)
        If sscMain.IsCellEditorActive Then
            Return
        End If
        If e.MenuType <> CType(7, SpreadsheetMenuType) Then
            Return
        End If

        Try
            ' A group separator goes above the first standard item. On an empty menu, First
            ' throws, the catch reports it, and no items are added.
            e.Menu.Items.First().BeginGroup = True

            ' A worksheet with no table column gets only the New table item.
            Dim col As Data.TableColumn = WorkbookData.WorkbookDataStore.GetTableColumn(sscMain.ActiveWorksheet)
            If col Is Nothing Then
                Dim itemNewTable As New SpreadsheetMenuItem(bbiNewInstanceSchedule.Caption, AddressOf NewTable_Click, bbiNewInstanceSchedule.Glyph)
                e.Menu.Items.Insert(0, itemNewTable)
                Return
            End If

            Dim itemEdit As New SpreadsheetMenuItem(bbiEditSchedule.Caption, AddressOf EditScheduleMenuItem_Click, bbiEditSchedule.Glyph)
            e.Menu.Items.Insert(0, itemEdit)

            ' Preview is offered only when the active cell's row maps to a Revit element that has
            ' a category.
            Dim element As Autodesk.Revit.DB.Element = TryCast(col.Table.GetObjectByRow(sscMain.ActiveCell.RowIndex), Autodesk.Revit.DB.Element)
            If element IsNot Nothing AndAlso element.Category IsNot Nothing Then
                Dim itemPreview As New SpreadsheetMenuItem(bbiPreview.Caption, AddressOf Preview_Click, bbiPreview.Glyph)
                e.Menu.Items.Insert(0, itemPreview)
            End If

            ' A single selected object that is a view wins. Otherwise the view whose id is tagged
            ' on the worksheet is used, and if there is neither, no view item is added.
            Dim targetView As Autodesk.Revit.DB.View = Nothing
            Dim selectedObjects As List(Of Object) = col.Table.GetSelectedObjects(False, True)
            If selectedObjects.Count = 1 Then
                targetView = TryCast(selectedObjects.First(), Autodesk.Revit.DB.View)
            End If
            If targetView Is Nothing Then
                Dim viewId As Object = WorksheetTags.GetViewId(sscMain.ActiveWorksheet)
                If viewId IsNot Nothing AndAlso TypeOf viewId Is Autodesk.Revit.DB.ElementId Then
                    targetView = TryCast(m_Doc.GetElement(CType(viewId, Autodesk.Revit.DB.ElementId)), Autodesk.Revit.DB.View)
                End If
            End If
            If targetView IsNot Nothing Then
                Dim caption As String = String.Format(My.Resources.OpenViewFormat, targetView.Name)
                Dim img As System.Drawing.Image = My.Resources.View16
                Dim itemView As New SpreadsheetMenuItem(caption, AddressOf navigateToMRUView, img)
                itemView.Tag = targetView
                e.Menu.Items.Insert(0, itemView)
            End If

            ' The element list travels in Tag for ElementMenuItem_Click, and the caption ends with
            ' the bound attribute's name.
            Dim elements As List(Of Autodesk.Revit.DB.Element) = col.GetSelectionDatasource(m_Doc)
            If elements IsNot Nothing AndAlso elements.Count > 0 Then
                Dim selectCaption As String = My.Resources.SelectElementsText & col.BoundAttribute.Name
                Dim selectImage As System.Drawing.Image = My.Resources.Select16
                Dim itemSelect As New SpreadsheetMenuItem(selectCaption, AddressOf ElementMenuItem_Click, selectImage)
                itemSelect.Tag = elements
                e.Menu.Items.Insert(0, itemSelect)
                Return
            End If
        Catch ex As Exception
            Utils.Helpers.HandleException(ex)
        End Try
    End Sub

End Class
End Namespace
