' Subclasses the DevExpress spreadsheet open-document command; Execute only forwards to the base,
' so opening behaves as inherited.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomOpenDocumentCommand
        Inherits OpenDocumentCommand

        Public Overrides Sub Execute()
            MyBase.Execute()
        End Sub
    End Class

End Namespace
