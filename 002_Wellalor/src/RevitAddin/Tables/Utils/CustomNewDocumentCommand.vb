' Stands in for the spreadsheet's create-empty-document command, so that executing it runs only
' the action supplied by the caller.
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
Public Class CustomNewDocumentCommand
    Inherits CreateEmptyDocumentCommand

    Private _action As Action

    Public Sub New(control As DevExpress.XtraSpreadsheet.ISpreadsheetControl, action As Action)
        MyBase.New(control)
        _action = action
    End Sub

    ''' <summary>
    ''' Base Execute is not called, so no document is created unless the action creates one.
    ''' </summary>
    Public Overrides Sub Execute()
        _action.Invoke()
    End Sub
End Class
End Namespace
