' Subclasses the DevExpress save-as command; Execute simply calls the base, so save-as behaves as
' inherited.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomSaveDocumentAsCommand
        Inherits SaveDocumentAsCommand

        Public Overrides Sub Execute()
            MyBase.Execute()
        End Sub
    End Class
End Namespace
