Imports System.Threading.Tasks

Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomSaveDocumentCommand
        Inherits SaveDocumentCommand

        Public Sub New(control As ISpreadsheetControl)
            MyBase.New(control)
        End Sub

        Protected Overrides Sub ExecuteCore()
            ' Binding through MyBase makes the delegate run the base save, not this override.
            Dim action As Action = AddressOf MyBase.ExecuteCore
            ' Returns at once; the save runs about 200 ms later, invoked on MainThread.Control's
            ' thread.
            Task.Run(New Action(Async Sub()
                                    Await Task.Delay(200)
                                    MainThread.Control.Invoke(action)
                                End Sub))
        End Sub
    End Class
End Namespace
