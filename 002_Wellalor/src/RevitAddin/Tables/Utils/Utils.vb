' Shared UI and conversion helpers for the Revit tables add-in. Exceptions are routed to message
' boxes or an error dialog, and long work can run behind an optional progress dialog. Spreadsheet
' cell styles are turned into GDI+ fonts, and GDI+ bitmaps into WPF images. Row helpers walk a
' worksheet's selected and visible rows. Revit and .NET values are reduced to values and strings
' fit for display in cells.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports Wellalor.RevitAddin.Tables.Dialogs
Imports System.Windows.Media.Imaging

Namespace Wellalor.RevitAddin.Tables.Utils
    ''' <summary>
    ''' WebClient whose requests use a configurable timeout.
    ''' </summary>
    Public Class ExtendedWebClient
        Inherits Net.WebClient
        Public Property TimeOut As Integer
        Protected Overrides Function GetWebRequest(address As Uri) As Net.WebRequest
            Dim r = MyBase.GetWebRequest(address)
            ' TimeOut is read each time a request is created, so it must be set before a download
            ' starts to affect it.
            r.Timeout = Me.TimeOut
            Return r
        End Function
    End Class

    Friend Module Helpers
        Public Sub HandleException(ex As Exception)
            ' Cancellations are swallowed silently, unsupported features get a localized message,
            ' and every other exception goes to the error dialog.
            If TypeOf ex Is OperationCanceledException Then
                Exit Sub
            ElseIf TypeOf ex Is NotImplementedException Then
                ShowError(LocalizedText.NotImplementedMessage())
            Else
                ErrorDialog.Show(ex)
            End If
        End Sub

        Public Sub ShowError(message As String)
            ' Unlike the warning and information boxes, which use the product name, errors use the
            ' localized caption.
            XtraMessageBox.Show(message, LocalizedText.MessageCaption(),
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Error,
                              MessageBoxDefaultButton.Button1)
        End Sub

        Public Sub ShowWarning(message As String)
            XtraMessageBox.Show(message, My.Application.Info.ProductName,
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Exclamation,
                              MessageBoxDefaultButton.Button1)
        End Sub

        Public Sub ShowInformation(message As String)
            XtraMessageBox.Show(message, My.Application.Info.ProductName,
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Information,
                              MessageBoxDefaultButton.Button1)
        End Sub

        Public Function HasRequiredVersion() As Boolean
            Using key = Registry.LocalMachine.OpenSubKey("")
                Dim val As Integer
                val = CInt(key.GetValue(""))

                ' Compares the integer stored under the registry value against 10.
                Return val >= 10
            End Using
        End Function

        Public Sub RunWithProgress(work As Action, owner As IWin32Window)
            ' Both operands of this non-short-circuit And are evaluated, so the registry check
            ' runs even when the progress bar is hidden in settings.
            If HasRequiredVersion() And Not My.Settings.GlobalSettings.HideProgressBar Then
                Using dlg = New ProgressDialog(work, False)
                    Dim res As DialogResult
                    If owner IsNot Nothing Then
                        res = dlg.ShowDialog(owner)
                    Else
                        res = dlg.ShowDialog()
                    End If
                    ' Abort signals that the work failed, and the exception captured by the dialog
                    ' is rethrown to the caller. Any other result returns normally.
                    If res = DialogResult.Abort Then
                        Throw dlg.Exception
                    End If
                End Using
            Else
                ' Without the dialog, the work runs directly on the calling thread.
                work.Invoke()
            End If
        End Sub

        Public Function ValuesEqual(ByVal x As Object, ByVal y As Object) As Boolean
            If x Is Nothing And y Is Nothing Then Return True
            If x Is Nothing Or y Is Nothing Then Return False
            ' Equality follows the runtime type, so boxed Integer 1 and boxed Long 1 compare
            ' False.
            Return x.Equals(y)
        End Function

        Public Function ColorFromArgb(argb As Integer) As System.Drawing.Color
            ' Zero, which is transparent black, maps to Color.Empty rather than to a real color.
            If argb = 0 Then Return System.Drawing.Color.Empty
            Return System.Drawing.Color.FromArgb(argb)
        End Function

        Public Function IsNumericType(ByVal value As Object) As Boolean
            ' Value must not be Nothing, because GetType is called on it. Char and Boolean fall to
            ' Case Else and return False.
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.SByte,
                     TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64,
                     TypeCode.Int16, TypeCode.Int32, TypeCode.Int64,
                     TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        Public Function GetFont(cellStyle As Style) As System.Drawing.Font
            Dim name As String
            Dim size As Single
            Dim styleFlags As System.Drawing.FontStyle

            ' Only these four combinations are mapped. Any other FontStyle value leaves styleFlags
            ' at its default, Regular.
            Select Case cellStyle.Font.FontStyle
                Case SpreadsheetFontStyle.Regular : styleFlags = System.Drawing.FontStyle.Regular
                Case SpreadsheetFontStyle.Italic : styleFlags = System.Drawing.FontStyle.Italic
                Case SpreadsheetFontStyle.Bold Or SpreadsheetFontStyle.Italic : styleFlags = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
                Case SpreadsheetFontStyle.Bold : styleFlags = System.Drawing.FontStyle.Bold
            End Select
            name = cellStyle.Font.Name
            size = CSng(cellStyle.Font.Size)
            ' Strikethrough and underline are added on top of the mapped style. For example,
            ' Bold|Italic with strikethrough gives Bold|Italic|Strikeout. Any underline type
            ' becomes plain Underline.
            If cellStyle.Font.Strikethrough Then styleFlags = styleFlags Or System.Drawing.FontStyle.Strikeout
            If cellStyle.Font.UnderlineType <> UnderlineType.None Then styleFlags = styleFlags Or System.Drawing.FontStyle.Underline
            Return New System.Drawing.Font(name, size, styleFlags)
        End Function

        Private Declare Function DeleteObject Lib "gdi32" (hObject As IntPtr) As Boolean

        Public Function ToBitmapSource(bmp As System.Drawing.Bitmap) As BitmapSource
            If bmp Is Nothing Then Throw New ArgumentNullException()
            ' GetHbitmap creates a new GDI handle that the caller owns.
            Dim hBitmap = bmp.GetHbitmap()
            Try
                Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
            Finally
                ' The handle is deleted in Finally, whether or not the conversion succeeds, so no
                ' GDI handle is left behind per call.
                DeleteObject(hBitmap)
            End Try
        End Function

        ''' <summary>
        ''' Row indexes of the sheet's selection, top to bottom; with onlyVisible, hidden rows are
        ''' left out.
        ''' </summary>
        Public Function GetSelectedRows(sheet As Worksheet, onlyVisible As Boolean) As List(Of Integer)
            Dim rows As New List(Of Integer)
            ' Every row from the selection's top row index to its bottom row index is considered.
            For rowIndex As Integer = sheet.Selection.TopRowIndex To sheet.Selection.BottomRowIndex
                If Not onlyVisible OrElse sheet.Rows(rowIndex).Visible Then rows.Add(rowIndex)
            Next
            Return rows
        End Function

        Public Function NextVisibleRowIndex(ByVal rowIndex As Integer, sheet As Worksheet) As Integer
            rowIndex += 1
            ' Skips hidden rows by recursion. For example, starting at 3 with rows 4 and 5 hidden
            ' and row 6 visible, the result is 6.
            If Not sheet.Rows(rowIndex).Visible Then
                Return NextVisibleRowIndex(rowIndex, sheet)
            End If
            Return rowIndex
        End Function

        Public Function GetDisplayValue(value As Object, Optional poColumnInfo As Wellalor.RevitAddin.Tables.Data.TableColumn = Nothing) As Object
            Dim lsEnumString As String

            If value Is Nothing Then Return Nothing
            ' Select Case on a Type matches the exact runtime type only. Subclasses reach Case
            ' Else, where any Revit Element is caught by the TypeOf test.
            Select Case value.GetType
                Case GetType(System.Drawing.Color)
                    Return DirectCast(value, System.Drawing.Color).ToString()
                Case GetType(Autodesk.Revit.DB.Color)
                    Dim revitColor = DirectCast(value, Autodesk.Revit.DB.Color)
                    If Not revitColor.IsValid Then Return Nothing
                    ' Example: a valid Revit color with red 255, green 128 and blue 0 becomes
                    ' "255,128,0".
                    Return String.Format("{0},{1},{2}", revitColor.Red, revitColor.Green, revitColor.Blue)
                Case GetType(Autodesk.Revit.DB.Material)
                    Return DirectCast(value, Autodesk.Revit.DB.Material).Name
                Case GetType(Autodesk.Revit.DB.Category)
                    Return DirectCast(value, Autodesk.Revit.DB.Category).Name
                Case GetType(Autodesk.Revit.DB.ElementId)
                    Dim id = DirectCast(value, Autodesk.Revit.DB.ElementId)
                    ' Key columns keep the raw integer id. Otherwise the id is resolved in the
                    ' active document, and an id with no element falls through with lsEnumString
                    ' unset, giving Nothing.
                    If poColumnInfo IsNot Nothing AndAlso poColumnInfo.IsKey Then
                        Return id.IntegerValue
                    Else
                        Dim lsElement = MyRegistry.ActiveUIDocument.Document.GetElement(id)
                        If lsElement IsNot Nothing Then
                            Return lsElement.Name
                        End If
                    End If
                Case Else
                    If TypeOf value Is Autodesk.Revit.DB.Element Then
                        Dim lsElement = DirectCast(value, Autodesk.Revit.DB.Element)
                        Return lsElement.Name
                    Else
                        If value.GetType.IsEnum Then
                            lsEnumString = value.ToString()
                        Else
                            ' Numbers, Booleans and DateTime are returned unchanged so cells keep
                            ' their type. Everything else becomes its ToString text.
                            Select Case True
                                Case IsNumericType(value),
                                     value.GetType() = GetType(Boolean),
                                     value.GetType() = GetType(DateTime)
                                    Return value
                                Case Else
                                    lsEnumString = value.ToString()
                            End Select
                        End If
                    End If
            End Select
            ' Empty text is normalized to Nothing, so callers see one "no value" result.
            If String.IsNullOrEmpty(lsEnumString) Then
                Return Nothing
            Else
                Return lsEnumString
            End If
        End Function

        Public Function ToDisplayString(value As Object) As String
            Dim val = GetDisplayValue(value)
            ' Nothing maps to an empty string. For example, an invalid Revit color yields "".
            Return If(val Is Nothing, String.Empty, val.ToString())
        End Function
    End Module
End Namespace
