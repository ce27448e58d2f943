' Handles ribbon commands on the main form's spreadsheet control. These commands reload the
' sheet's objects, write numbering into selected rows, build a named workbook style from the
' selected cell's formatting, copy one column's values into another column, and fill selected rows
' with a color picked in Revit's color dialog. Every handler works on the active worksheet of
' sscMain. Handlers that change cells wrap the edits in BeginUpdate/EndUpdate so the control
' redraws once. Every handler sends its exceptions to Helpers.HandleException instead of letting
' them leave the event.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Dialogs
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs

    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm


        ''' <summary>
        ''' Reloads the sheet objects through LoadSheetObjects. A failure is passed to the shared
        ''' exception handler, so the form stays open.
        ''' </summary>
        Private Sub bbiRefreshTable_ItemClick(ByVal a As Object, ByVal c As ItemClickEventArgs)

            Try
                LoadSheetObjects()
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try

        End Sub

        Private Sub bbiNumberingDialog_ItemClick(ByVal a As Object, ByVal c As ItemClickEventArgs) Handles bbiNumberingDialog.ItemClick

            ' BeginUpdate is called before the Try, so the Finally always pairs it with EndUpdate.
            ' This holds even when the dialog or a cell write throws.
            Me.sscMain.BeginUpdate()
            Try

                Dim sheet As Worksheet = Me.sscMain.ActiveWorksheet
                ' Only the leftmost column of the selection receives the numbers, even when the
                ' selection spans several columns.
                Dim colIdx As Integer = sheet.SelectedCell.LeftColumnIndex
                ' The selected row indexes are handed to the numbering dialog, which decides the
                ' text for each row.
                Dim selRows As List(Of Integer) = Utils.Helpers.GetSelectedRows(sheet, True)

                Using dlgNumbering As New DialogNumbering(selRows, Nothing)

                    If (dlgNumbering.ShowDialog() = DialogResult.OK) Then
                        ' Each key in DictRows is used as a row index and its FormattedString is
                        ' written into the chosen column. Nothing is written when the dialog is
                        ' cancelled.
                        For Each numRow As KeyValuePair(Of Integer, NumItem) In dlgNumbering.DictRows
                            sheet(numRow.Key, colIdx).SetValue(numRow.Value.FormattedString)
                        Next
                    End If

                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            Finally
                Me.sscMain.EndUpdate()
            End Try

        End Sub

        Private Sub bbiNewStyle_ItemClick(ByVal a As Object, ByVal c As ItemClickEventArgs)

            Try

                Dim includes As StyleIncludes
                Dim sheet As Worksheet = Me.sscMain.ActiveWorksheet
                Dim selCell As Range = sheet.SelectedCell
                ' The selected cell's current value, as text, is offered as the proposed style
                ' name, which the user can change.
                Dim styleName As String = selCell.Value.ToString()

                Using dlgNewStyle As New NewStyleDialog()

                    dlgNewStyle.teStyleName.Text = styleName

                    ' Cancelling returns before the workbook is touched.
                    If (dlgNewStyle.ShowDialog(Me) <> DialogResult.OK) Then
                        Return
                    End If

                    ' The name and the include flags are read while the dialog still exists,
                    ' because it is disposed at End Using.
                    styleName = dlgNewStyle.StyleName
                    includes = dlgNewStyle.StylesInclude

                End Using

                ' Styles are looked up by name. Nothing means no style has that name yet, so a new
                ' one is added. An existing style is reused only after the checks below.
                Dim newStyle As Style = sheet.Workbook.Styles(styleName)

                If (newStyle Is Nothing) Then
                    newStyle = sheet.Workbook.Styles.Add(styleName)
                Else
                    Dim msg As String = String.Empty

                    ' Built-in styles are never overwritten. The user is told, and the handler
                    ' returns without changes.
                    If (newStyle.BuiltIn) Then
                        msg = String.Format(My.Resources.MsgStyleBuiltIn, styleName, "")
                        MessageBox.Show(msg, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    ' An existing user style is overwritten only after the user answers Yes. No
                    ' leaves it untouched.
                    msg = String.Format(My.Resources.MsgStyleOverwrite, styleName)

                    If (MessageBox.Show(msg, My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No) Then
                        Return
                    End If
                End If

                ' The property changes are grouped between BeginUpdate and EndUpdate. EndUpdate
                ' sits in Finally, so a failed copy does not leave the style in update mode.
                newStyle.BeginUpdate()
                Try

                    ' StyleIncludes is used as a flag set, and each formatting group is copied
                    ' only when its flag is present. For example, Font plus Fill copies just those
                    ' two blocks and leaves an existing style's alignment, borders, number format
                    ' and protection as they were.
                    If (includes.HasFlag(StyleIncludes.Alignment)) Then
                        With newStyle.Alignment
                            .Horizontal = selCell.Alignment.Horizontal
                            .Indent = selCell.Alignment.Indent
                            .RotationAngle = selCell.Alignment.RotationAngle
                            .ShrinkToFit = selCell.Alignment.ShrinkToFit
                            .Vertical = selCell.Alignment.Vertical
                            .WrapText = selCell.Alignment.WrapText
                        End With
                    End If

                    ' Each border side is copied as a color and a line style, together with the
                    ' diagonal and inside borders.
                    If (includes.HasFlag(StyleIncludes.Border)) Then
                        With newStyle.Borders
                            .BottomBorder.Color = selCell.Borders.BottomBorder.Color
                            .BottomBorder.LineStyle = selCell.Borders.BottomBorder.LineStyle
                            .DiagonalBorderColor = selCell.Borders.DiagonalBorderColor
                            .DiagonalBorderLineStyle = selCell.Borders.DiagonalBorderLineStyle
                            .DiagonalBorderType = selCell.Borders.DiagonalBorderType
                            .InsideHorizontalBorders.Color = selCell.Borders.InsideHorizontalBorders.Color
                            .InsideHorizontalBorders.LineStyle = selCell.Borders.InsideHorizontalBorders.LineStyle
                            .InsideVerticalBorders.Color = selCell.Borders.InsideVerticalBorders.Color
                            .InsideVerticalBorders.LineStyle = selCell.Borders.InsideVerticalBorders.LineStyle
                            .LeftBorder.Color = selCell.Borders.LeftBorder.Color
                            .LeftBorder.LineStyle = selCell.Borders.LeftBorder.LineStyle
                            .RightBorder.Color = selCell.Borders.RightBorder.Color
                            .RightBorder.LineStyle = selCell.Borders.RightBorder.LineStyle
                            .TopBorder.Color = selCell.Borders.TopBorder.Color
                            .TopBorder.LineStyle = selCell.Borders.TopBorder.LineStyle
                        End With
                    End If

                    If (includes.HasFlag(StyleIncludes.Font)) Then
                        With newStyle.Font
                            .Name = selCell.Font.Name
                            .Bold = selCell.Font.Bold
                            .Color = selCell.Font.Color
                            .FontStyle = selCell.Font.FontStyle
                            .Italic = selCell.Font.Italic
                            .Script = selCell.Font.Script
                            .Size = selCell.Font.Size
                            .Strikethrough = selCell.Font.Strikethrough
                            .UnderlineType = selCell.Font.UnderlineType
                        End With
                    End If

                    If (includes.HasFlag(StyleIncludes.Fill)) Then
                        With newStyle.Fill
                            .BackgroundColor = selCell.Fill.BackgroundColor
                            .FillType = selCell.Fill.FillType
                            .PatternColor = selCell.Fill.PatternColor
                            .PatternType = selCell.Fill.PatternType
                        End With
                    End If

                    If (includes.HasFlag(StyleIncludes.NumberFormat)) Then
                        ' The number format string is copied unchanged.
                        newStyle.NumberFormat = selCell.NumberFormat
                    End If

                    If (includes.HasFlag(StyleIncludes.Protection)) Then
                        With newStyle.Protection
                            .Hidden = selCell.Protection.Hidden
                            .Locked = selCell.Protection.Locked
                        End With
                    End If

                Finally
                    newStyle.EndUpdate()
                End Try

            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            End Try

        End Sub

        Private Sub bbiCopyToColumn_ItemClick(ByVal a As Object, ByVal c As ItemClickEventArgs)

            Try

                Dim tbl As Wellalor.RevitAddin.Tables.Data.Table
                Dim sheet As Worksheet = Me.sscMain.ActiveWorksheet
                ' Only sheets registered with a Table in WorkbookDataStore are handled. For any
                ' other sheet the command does nothing.
                tbl = WorkbookData.WorkbookDataStore.GetTable(sheet)

                If (tbl IsNot Nothing) Then

                    ' The target column is chosen in the dialog from the table's columns.
                    Using dlgCopy As New CopyToColumnDialog(tbl.Columns.ToList())

                        If (dlgCopy.ShowDialog(Me) = DialogResult.OK) Then

                            ' The update lock is taken only after OK, which is why the Finally
                            ' checks IsUpdateLocked before calling EndUpdate.
                            Me.sscMain.BeginUpdate()

                            ' The source is the leftmost selected column. The target index comes
                            ' from the dialog.
                            Dim srcColIdx As Integer = sheet.SelectedCell.LeftColumnIndex
                            Dim targetColIdx As Integer = dlgCopy.SelectedColumIndex
                            Dim prefix As String = dlgCopy.Prefix
                            Dim suffix As String = dlgCopy.Suffix
                            ' addText is True when the prefix or the suffix is non-empty. For
                            ' example, prefix "A" with an empty suffix gives True, and both empty
                            ' gives False.
                            Dim addText As Boolean = Not (String.IsNullOrEmpty(prefix) And String.IsNullOrEmpty(suffix))
                            Dim copyFormat As Boolean = dlgCopy.CopyFormat
                            Dim copyNumberFormat As Boolean = dlgCopy.CopyNumberFormat
                            Dim selRows As List(Of Integer) = Utils.Helpers.GetSelectedRows(sheet, True)

                            For Each rowIdx As Integer In selRows

                                Dim srcCell As Cell = sheet(rowIdx, srcColIdx)
                                Dim srcValue As CellValue = srcCell.Value
                                Dim targetCell As Cell = sheet(rowIdx, targetColIdx)
                                Dim srcStyle As Style = srcCell.Style

                                ' In the text branch only a value is written. The copyFormat and
                                ' copyNumberFormat options apply only to the plain copy branch.
                                If (addText) Then
                                    sheet(rowIdx, targetColIdx).SetValue(String.Format("", prefix, sheet(rowIdx, srcColIdx).Value.ToString(), suffix))
                                Else
                                    ' ToObject passes the raw cell value, so its type is kept
                                    ' rather than turned into text.
                                    targetCell.SetValue(srcValue.ToObject())

                                    If (copyFormat) Then
                                        ' The target takes the source cell's named style.
                                        targetCell.Style = srcStyle
                                    End If

                                    If (copyNumberFormat) Then
                                        ' The number format is copied separately, so it can be
                                        ' transferred without taking the whole style.
                                        targetCell.NumberFormat = srcCell.NumberFormat
                                    End If
                                End If
                            Next

                        End If

                    End Using

                End If

            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            Finally
                If (Me.sscMain.IsUpdateLocked) Then
                    Me.sscMain.EndUpdate()
                End If
            End Try

        End Sub

        Private Sub bbiPasteColors_Click(ByVal a As Object, ByVal c As ItemClickEventArgs)

            Try

                Dim tbl As Wellalor.RevitAddin.Tables.Data.Table
                Dim sheet As Worksheet = Me.sscMain.ActiveWorksheet
                ' Only sheets that have a Table are handled. Without one, the command returns at
                ' once.
                tbl = WorkbookData.WorkbookDataStore.GetTable(sheet)

                If (tbl Is Nothing) Then
                    Return
                End If

                ' If no objects are selected in the table, the handler returns before the color
                ' dialog opens.
                Dim selObjects As List(Of Object) = tbl.GetSelectedObjects(False, False)

                If (selObjects.Count = 0) Then
                    Return
                End If

                ' Revit's own color picker is used, and its result is applied only when it is
                ' Confirmed.
                Using dlgNewColor As New Autodesk.Revit.UI.ColorSelectionDialog()

                    Dim newColorResult As Autodesk.Revit.UI.ItemSelectionDialogResult = dlgNewColor.Show()

                    If (newColorResult = Autodesk.Revit.UI.ItemSelectionDialogResult.Confirmed) Then
                        With sscMain

                            .BeginUpdate()
                            ' Every range in AllRanges is visited. A range is filled when the row
                            ' at its top row index is selected.
                            For Each dgCell In sheet.AllRanges

                                Dim dgRowIdx As Integer = 0

                                If (sheet.Rows(dgCell.TopRowIndex).Selected) Then
                                    ' The Revit color's red, green and blue parts are rebuilt as a
                                    ' System.Drawing color. The three-argument FromArgb makes it
                                    ' fully opaque.
                                    dgCell.FillColor =
                                        Color.FromArgb(dlgNewColor.SelectedColor.Red, dlgNewColor.SelectedColor.Green, dlgNewColor.SelectedColor.Blue)
                                End If
                            Next
                        End With
                    End If

                End Using
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
            Finally
                ' The lock is released only if it was taken, since an early return or a cancelled
                ' dialog never calls BeginUpdate.
                If (Me.sscMain.IsUpdateLocked) Then
                    Me.sscMain.EndUpdate()
                End If
            End Try

        End Sub

    End Class

End Namespace
