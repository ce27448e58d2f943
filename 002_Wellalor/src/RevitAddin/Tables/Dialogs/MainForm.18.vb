Imports DevExpress.Data.Filtering
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Data
Imports DB = Autodesk.Revit.DB
Imports UI = Autodesk.Revit.UI

Namespace Wellalor.RevitAddin.Tables.Dialogs

    ''' <summary>
    ''' The main form.
    ''' </summary>
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm


        ''' <summary>
        ''' Handler for the Write command. Write the selected range across the 
        ''' selected element identifiers.
        ''' </summary>
        Private Sub WriteSelectionAll()
            MonitorClass.Main.WatchOnce(MonitorEvents.BtnWriteSelection)
            Dim allids As List(Of Integer) = Nothing
            If ThisApp.TheApp.FilteredElementIds IsNot Nothing Then
                ' Only the ElementId values are kept, as integers; the dictionary keys are
                ' dropped.
                allids = (From q As KeyValuePair(Of Integer, ElementId) In ThisApp.TheApp.FilteredElementIds).Select(
            Function(it) it.Value.IntegerValue).ToList()

            End If
            Dim cds As CustomData = sscMain.Document.GetCustomData()
            For Each co As ConnectedObject In cds.GetAllObjectsFromSheet(sscMain.ActiveWorksheet)
                ' Filtered ids go in the first list and the selection list is Nothing, so this
                ' pass uses the filtered set.
                co.RefreshData(True, allids, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Handler for the Write command. Write the selected range.
        ''' </summary>
        Private Sub WriteSelection()
            MonitorClass.Main.WatchOnce(MonitorEvents.BtnWriteSelection)
            Dim cds As CustomData = sscMain.Document.GetCustomData()
            For Each co As ConnectedObject In cds.GetAllObjectsFromSheet(sscMain.ActiveWorksheet)
                ' Here the filtered list is Nothing and only m_selectedids is passed.
                co.RefreshData(True, Nothing, m_selectedids)
            Next
        End Sub

        Private Sub WriteAll()
            MonitorClass.Main.WatchOnce(MonitorEvents.BtnWriteAll)
            Dim cds As CustomData = sscMain.Document.GetCustomData()
            Dim allids As List(Of Integer) = Nothing
            ' When no filter result exists, allids stays Nothing and is passed on as such.
            If ThisApp.TheApp.FilteredElementIds IsNot Nothing Then
                allids = (From q As KeyValuePair(Of Integer, ElementId) In ThisApp.TheApp.FilteredElementIds).Select(
            Function(it) it.Value.IntegerValue).ToList()
            End If
            ' ToList takes a snapshot first, so the loop covers only the objects on the sheet when
            ' the command starts, even if writing changes the sheet's objects.
            Dim allobjs = (From co As ConnectedObject In cds.GetAllObjectsFromSheet(sscMain.ActiveWorksheet)).ToList()
            For Each co As ConnectedObject In allobjs
                co.WriteData(True, allids, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Handler for the Write command. Write the selected element identifiers.
        ''' </summary>
        Private Sub WriteSelectionIds()

            MonitorClass.Main.WatchOnce(MonitorEvents.BtnWriteSelectionIds)
            Dim cds As CustomData = sscMain.Document.GetCustomData()
            For Each co As ConnectedObject In cds.GetAllObjectsFromSheet(sscMain.ActiveWorksheet)
                co.WriteData(True, Nothing, m_selectedids)
            Next
            ' Recorded only after every object was written; an exception in the loop skips it.
            MonitorEvents.AddUsageEvent(MonitorEvents.BtnWriteSelectionIds, ThisApp.m_usagecounts, ThisApp.m_lastmonitortime)

        End Sub


        ''' <summary>
        ''' Clears the current element identifiers column and updates the worksheet
        ''' to the given selected element identifiers.
        ''' </summary>
        ''' <param name="clearall">True if the current range should be cleared</param>
        Private Sub LoadData(ByVal clearall As Boolean)
            MonitorClass.Main.WatchOnce(MonitorEvents.BtnReadSelection)

            Dim tbl As Data.Table = Nothing
            If sscMain.ActiveWorksheet.Name <> m_schedulesheet_name Then
                ' The active sheet itself qualifies here, so this never yields Nothing. It
                ' yields the active sheet, matched by its unique name.
                Dim wksht As DevExpress.Spreadsheet.Worksheet = (From ws As DevExpress.Spreadsheet.Worksheet In
                             sscMain.Document.Worksheets
                                                        Where ws.Name = sscMain.ActiveWorksheet.Name).FirstOrDefault()
                Dim cds As CustomData = ThisApp.TheApp.ActiveCustomData(ThisApp.TheApp.ThisDrawing.Document)
                tbl = cds.GetTableFromSheet(wksht)
            Else
                ' Only reached when the active sheet is the schedule sheet.
                tbl = ThisApp.TheApp.ActiveCustomData(ThisApp.TheApp.ThisDrawing.Document).GetTableFromSheet(sscMain.ActiveWorksheet)
            End If

            tbl.LoadData(clearall)

        End Sub

        ''' <summary>
        ''' Updates the element identifiers to those selected.
        ''' </summary>
        Private Sub ReadSelection()
            ' This only refreshes the selected ids; no sheet data is loaded.
            ThisApp.TheApp.SetSelectedElementIds(True)
        End Sub

        ''' <summary>
        ''' Read the element identifiers.
        ''' </summary>
        Private Sub ReadSelectionIds()
            ' False keeps the current range rather than clearing it.
            LoadData(False)
            MonitorEvents.AddUsageEvent(MonitorEvents.BtnReadSelectionIds, ThisApp.m_usagecounts, ThisApp.m_lastmonitortime)

        End Sub

        ''' <summary>
        ''' Clear all fields and identifiers from the worksheet leaving a blank table.
        ''' </summary>
        Private Sub ClearAll()
            LoadData(True)
        End Sub


    End Class
End Namespace
