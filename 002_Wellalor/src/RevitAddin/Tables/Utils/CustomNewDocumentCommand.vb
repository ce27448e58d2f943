Imports DevExpress.XtraSpreadsheet.Commands

Namespace Wellalor.RevitAddin.Tables.Utils
Public Class CustomNewDocumentCommand
    Inherits CreateEmptyDocumentCommand

    Private _action As Action

    ''' <summary>
    ''' Replaces the base behaviour: no empty document is created, only _action runs.
    ''' </summary>
    Public Overrides Sub Execute()
        _action.Invoke()
    End Sub
End Class
End Namespace
