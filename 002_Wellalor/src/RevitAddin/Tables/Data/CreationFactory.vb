' Creates a worksheet table bound to one Revit built-in category: levels, views, sheets, rooms or
' grids. Each method clears the given worksheet through WorkbookData.WorkbookDataStore and builds
' an ElementCollection for that category with CreateOnlyForNewElements. It wraps the collection in
' a captioned Table and shows it modally in a TableEditDialog tied to the worksheet's workbook.
' The table is registered with the store only when the dialog returns OK, and the dialog is
' disposed in a Finally block.
Imports Autodesk.Revit.DB
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports Wellalor.RevitAddin.Tables.Dialogs

Namespace Wellalor.RevitAddin.Tables.Data
''' <summary>
''' Has only shared methods and keeps no state of its own; every effect goes through the worksheet
''' passed in and through WorkbookDataStore.
''' </summary>
Public Class CreationFactory

    Public Shared Sub CreateLevels(Worksheet As Worksheet)
        Dim cd As Table = Nothing

        ' The clear runs before the dialog opens, so it happens even when the user then cancels
        ' and no table is added.
        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim levelsElementCollection As ElementCollection = Nothing
        ' The methods differ only in this category and the caption; everything else in the
        ' sequence is the same.
        levelsElementCollection = ElementCollection.CreateOnlyForNewElements(BuiltInCategory.OST_Levels)

        ' The table is always built with Nothing as the first argument and False as the third,
        ' whatever the category.
        cd = New Table(Nothing, levelsElementCollection, False)

        cd.Caption = My.Resources.Labels.Levels
        ' The same cd instance goes to the dialog and later to AddTable, so any changes the dialog
        ' makes to it are what gets stored.
        dialog = New TableEditDialog(cd, Worksheet.Workbook)


        Try
            Dim result As DialogResult = dialog.ShowDialog

            ' Only OK adds the table; any other result, such as Cancel, leaves the worksheet
            ' cleared and empty of a new table.
            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            ' Because this runs in Finally, the dialog is released even if ShowDialog or AddTable
            ' throws.
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as CreateLevels, using the views category and the Views caption.
    ''' </summary>
    Public Shared Sub CreateViews(Worksheet As Worksheet)
        Dim cd As Table = Nothing

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim viewsElementCollection As ElementCollection = Nothing
        viewsElementCollection = ElementCollection.CreateOnlyForNewElements(BuiltInCategory.OST_Views)
        cd = New Table(Nothing, viewsElementCollection, False)
        cd.Caption = My.Resources.Labels.Views
        dialog = New TableEditDialog(cd, Worksheet.Workbook)


        Try
            Dim result As DialogResult = dialog.ShowDialog

            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as CreateLevels, using the sheets category and the Sheets caption.
    ''' </summary>
    Public Shared Sub CreateSheets(Worksheet As Worksheet)
        Dim cd As Table = Nothing

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim sheetsElementCollection As ElementCollection = Nothing
        sheetsElementCollection = ElementCollection.CreateOnlyForNewElements(BuiltInCategory.OST_Sheets)
        cd = New Table(Nothing, sheetsElementCollection, False)
        cd.Caption = My.Resources.Labels.Sheets
        dialog = New TableEditDialog(cd, Worksheet.Workbook)

        Try
            Dim result As DialogResult = dialog.ShowDialog

            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Same sequence as CreateLevels, using the rooms category and the Rooms caption.
    ''' </summary>
    Public Shared Sub CreateRooms(Worksheet As Worksheet)
        Dim cd As Table = Nothing

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim roomsElementCollection As ElementCollection = Nothing
        roomsElementCollection = ElementCollection.CreateOnlyForNewElements(BuiltInCategory.OST_Rooms)
        cd = New Table(Nothing, roomsElementCollection, False)
        cd.Caption = My.Resources.Labels.Rooms
        dialog = New TableEditDialog(cd, Worksheet.Workbook)


        Try
            Dim result As DialogResult = dialog.ShowDialog

            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as CreateLevels, for grids.
    ''' </summary>
    Public Shared Sub CreateGrids(Worksheet As Worksheet)
        Dim cd As Table = Nothing

        WorkbookData.WorkbookDataStore.ClearWorksheet(Worksheet)

        Dim dialog As TableEditDialog = Nothing
        Dim gridsElementCollection As ElementCollection = Nothing
        gridsElementCollection = ElementCollection.CreateOnlyForNewElements(BuiltInCategory.OST_Grids)
        cd = New Table(Nothing, gridsElementCollection, False)
        cd.Caption = My.Resources.Labels.Grids
        dialog = New TableEditDialog(cd, Worksheet.Workbook)

        Try
            Dim result As DialogResult = dialog.ShowDialog

            If result = DialogResult.OK Then
                WorkbookData.WorkbookDataStore.AddTable(Worksheet, cd)

            End If
        Finally
            ' As in the other methods, disposal runs on the OK path, on the cancel path and when
            ' an exception is thrown.
            If Not dialog Is Nothing Then
                dialog.Dispose()
            End If
        End Try
    End Sub


End Class
End Namespace
