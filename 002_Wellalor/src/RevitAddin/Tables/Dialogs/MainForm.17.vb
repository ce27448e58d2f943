' Handles the ribbon's report buttons. A click shows a loading form, fills the active worksheet
' with one report on the active Revit project, then switches the ribbon to the report page.
' ReportFactory supplies the report's name, which also becomes the worksheet's name, and picks
' which builder writes the cells.
Imports System.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Office.Utils
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Actions
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Forms
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Helpers
Imports Application = Autodesk.Revit.ApplicationServices.Application
Namespace Wellalor.RevitAddin.Tables.Dialogs

	Partial Public Class MainForm
		Private Sub OnViewFamilyReport(sender As Object, e As BarItemEventArgs)
			Dim activeWorksheet As Worksheet = spreadsheetControl.ActiveWorksheet
			' Goes through m_Document rather than ReportFactory, with no null checks or update
			' batching around the call.
			m_Document.CreateReportViewsOnSheets(activeWorksheet)
		End Sub

		Private Sub OnViewReports(sender As Object, e As BarItemEventArgs)
			' A missing form state throws to the caller, while a missing project or worksheet
			' below only shows a message and returns.
			If (Me.Application Is Nothing) Then
				Throw New ArgumentNullException(NameOf(Application))
			End If
			If (Me.Document Is Nothing) Then
				Throw New ArgumentNullException(NameOf(Document))
			End If

			Dim activeProject = Me.Document.Application.ActiveUIDocument.Document
			If (activeProject Is Nothing) Then
				System.Windows.Forms.MessageBox.Show("Active Project is null", CaptionStr)
				Return
			End If

			Dim activeWorksheet As Worksheet = spreadsheetControl.ActiveWorksheet
			If (activeWorksheet Is Nothing) Then
				System.Windows.Forms.MessageBox.Show("Active WorkSheet is null", CaptionStr)
				Return
			End If

			' The Finally ends the update on every exit, including the early Return for a blank
			' report name.
			spreadsheetControl.BeginUpdate()
			Try
			' Clearing runs before the name check, so a blank name leaves A1:S1000 emptied under
			' the old sheet name.
			activeWorksheet.Clear(activeWorksheet("A1:S1000"))
			Dim sheetName As String = ReportFactory.GetReportNameFromActiveRibbonTab()
			If String.IsNullOrWhiteSpace(sheetName) Then
				Return
			End If
			activeWorksheet.Name = sheetName
			' A name matching no case leaves the sheet renamed but empty.
			Select Case sheetName
				Case ReportFactory.ElementsOfWorksetsReportName
					ReportFactory.ElementsOfWorksetsReport(activeWorksheet, activeProject)
					Exit Select
				Case ReportFactory.PlacedRoomsReportName
					ReportFactory.CreatePlacedRoomsReport(activeWorksheet, activeProject)
					Exit Select
				Case ReportFactory.ViewFamilyReportName
					ReportFactory.CreateViewFamilyReport(activeWorksheet, activeProject)
					Exit Select
				Case ReportFactory.ViewReportOnSheet
					ReportFactory.CreateReportViewsOnSheets(activeWorksheet, activeProject)
					Exit Select
			End Select
			Finally
				spreadsheetControl.EndUpdate()
			End Try
		End Sub

		Private Sub ViewReportItemClick(sender As Object, e As EventArgs) Handles viewReportFamilyBttn.ItemClick, viewReportSheetBttn.ItemClick, viewReportRoomBttn.ItemClick, viewReportElementBttn.ItemClick
			my_frmLogging = New FormLogging()
			my_frmLogging.LabelControl1.Text = "Loading Views..."
			my_frmLogging.Show(Me)
			Try
				OnViewReports(Nothing, Nothing)
			Finally
				my_frmLogging.Close()
			End Try
			' Reached only when OnViewReports returns normally; an exception skips the page switch
			' after the form closes.
			ribbonControl.SelectedPage = ribbonPageReport
		End Sub
	End Class
End Namespace
