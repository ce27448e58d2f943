' Subclasses the DevExpress save command; it overrides ExecuteCore rather than Execute, forwarding
' straight to the base.
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomSaveDocumentCommand
        Inherits SaveDocumentCommand

        Protected Overrides Sub ExecuteCore()
            MyBase.ExecuteCore()
        End Sub

    End Class
End Namespace
