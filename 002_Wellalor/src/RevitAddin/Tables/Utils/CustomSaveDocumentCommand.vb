Imports System.Threading.Tasks

Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomSaveDocumentCommand
        Inherits SaveDocumentCommand

        Public Sub New(control As ISpreadsheetControl)
            MyBase.New(control)
        End Sub

        Private saveAction As Action

        Public Sub New(control As ISpreadsheetControl, action As Action)
            MyBase.New(control)
            saveAction = action
        End Sub

        Protected Overrides Sub ExecuteCore()
            ' Binding through MyBase makes the delegate run the base save, not this override;
            ' a stored action runs in its place.
            Dim action As Action = If(saveAction, New Action(AddressOf MyBase.ExecuteCore))
            ' Returns at once; the save runs about 200 ms later, invoked on the thread of the
            ' thread.
            Task.Run(New Action(Async Sub()
                                    Await Task.Delay(200)
                                    CType(Control, System.Windows.Forms.Control).Invoke(action)
                                End Sub))
        End Sub
    End Class
End Namespace
