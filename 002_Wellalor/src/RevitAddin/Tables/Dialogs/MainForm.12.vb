#Region "Imports"

Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports Wellalor.RevitAddin.Tables.CustomControls
Imports Wellalor.RevitAddin.Tables.Data
Imports cmnds = Wellalor.RevitAddin.Tables.Commands
Imports db = Wellalor.RevitAddin.Tables.Dialogs
Imports sc = DevExpress.XtraSpreadsheet.SpreadsheetControl
#End Region  ' Imports

#Region "MainForm"

Namespace Wellalor.RevitAddin.Tables.Dialogs

    ''' <summary>
    '''   Main User Interface Form of the ADDIN
    ''' </summary>
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Event Handlers"

#Region "Refreshers"

#Region "File Refresh"

        ''' <summary>
        '''   Writes the data of the current worksheet to the host model
        ''' </summary>
        Private Sub WriteCurrentSheetItems()

            ' Only objects found on the active worksheet are written; objects on other sheets keep
            ' their model values. An exception from one WriteData stops the loop, so the objects
            ' after it are not written.
            For Each objCO As ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(sscMain.Document).GetAllObjectsFromSheet(sscMain.ActiveWorksheet)
                objCO.WriteData()
            Next objCO

        End Sub

        ''' <summary>
        '''   Writes the data of all connected objects to the host model
        ''' </summary>
        Private Sub WriteConnectedItems()

            ' Covers every connected object in the storage, whatever sheet it is on. A failing
            ' WriteData stops the loop, leaving later objects unwritten.
            For Each objCO As ConnectedObject In WorkbookData.WorkbookDataStore.GetCustomData(sscMain.Document).ConnectedObjects
                objCO.WriteData()
            Next objCO

        End Sub

#End Region  ' File Refresh

#End Region  ' Refreshers

        ''' <summary>
        '''   Returns the name of an element
        ''' </summary>
        ''' <param name="it"></param>
        Private Shared Function GetElementName(it As Object) As String
            ' Throws InvalidCastException if the argument is not an Element, and
            ' NullReferenceException if it is Nothing.
            Return DirectCast(it, Element).Name
        End Function

#End Region  ' Event Handlers

    End Class

#End Region  ' MainForm

End Namespace
