Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports Wellalor.RevitAddin.Tables.Dialogs

Namespace Wellalor.RevitAddin.Tables.Data
''' <summary>
''' Each Create method runs the same steps (CreateForNewElements) and differs only in category and
''' caption.
''' </summary>
Public Class CreationFactory

    ''' <summary>
    ''' Opens the dialog for a new levels table and adds the table to the worksheet only on OK.
    ''' </summary>
    Public Shared Sub CreateLevels(Worksheet As Worksheet)
        CreateForNewElements(Worksheet, BuiltInCategory.OST_Levels, My.Resources.Labels.Levels)
    End Sub

    ''' <summary>
    ''' Same steps as CreateLevels, for grids.
    ''' </summary>
    Public Shared Sub CreateGrids(Worksheet As Worksheet)
        CreateForNewElements(Worksheet, BuiltInCategory.OST_Grids, My.Resources.Labels.Grids)
    End Sub

    ''' <summary>
    ''' Same steps as CreateLevels, for views.
    ''' </summary>
    Public Shared Sub CreateViews(Worksheet As Worksheet)
        CreateForNewElements(Worksheet, BuiltInCategory.OST_Views, My.Resources.Labels.Views)
    End Sub

    ''' <summary>
    ''' Same steps as CreateLevels, for sheets.
    ''' </summary>
    Public Shared Sub CreateSheets(Worksheet As Worksheet)
        CreateForNewElements(Worksheet, BuiltInCategory.OST_Sheets, My.Resources.Labels.Sheets)
    End Sub

    ''' <summary>
    ''' Same steps as CreateLevels, for rooms.
    ''' </summary>
    Public Shared Sub CreateRooms(Worksheet As Worksheet)
        CreateForNewElements(Worksheet, BuiltInCategory.OST_Rooms, My.Resources.Labels.Rooms)
    End Sub

    Private Shared Sub CreateForNewElements(Worksheet As Worksheet, category As BuiltInCategory, caption As String)
        Dim cd As Table = Nothing

        ' Runs before the dialog opens, so it takes effect even when the user cancels.
        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim newElementCollection As ElementCollection = Nothing
        newElementCollection = ElementCollection.CreateOnlyForNewElements(category)

        cd = New Table(Nothing, newElementCollection, False)

        ' Set before the dialog is built so the dialog opens with this title.
        cd.Caption = caption
        dialog = New TableEditDialog(cd, Worksheet.Workbook)


        ' Disposing in Finally releases the dialog on OK, on Cancel and when ShowDialog throws.
        Try
            Dim result As DialogResult = dialog.ShowDialog

            ' Any other result drops the table without touching the worksheet.
            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try
    End Sub


End Class
End Namespace
