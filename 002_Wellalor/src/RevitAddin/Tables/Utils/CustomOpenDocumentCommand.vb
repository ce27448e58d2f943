Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Partial Public Class CustomOpenDocumentCommand
        Inherits OpenDocumentCommand

        Public Sub New(control As ISpreadsheetControl)
            MyBase.New(control)
        End Sub

        ''' <summary>
        ''' Callback run in place of the built-in open; only the two-argument constructor assigns
        ''' it.
        ''' </summary>
        Private executeAction As Action

        ''' <summary>
        ''' The spreadsheet control is still passed to the base command, while opening is delegated
        ''' to the supplied callback.
        ''' </summary>
        Public Sub New(control As ISpreadsheetControl, action As Action)
            MyBase.New(control)
            executeAction = action
        End Sub

        ''' <summary>
        ''' The base open logic is not called; only executeAction runs.
        ''' </summary>
        Public Overrides Sub Execute()
            ' The callback runs synchronously, and any exception it throws propagates to the
            ' command's caller.
            executeAction.Invoke()
        End Sub
    End Class
End Namespace
