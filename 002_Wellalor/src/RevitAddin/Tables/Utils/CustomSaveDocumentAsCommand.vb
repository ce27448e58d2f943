Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Forms.Design
Imports DevExpress.XtraSpreadsheet.Localization
Imports Wellalor.RevitAddin.Tables.Logger

Namespace Wellalor.RevitAddin.Tables.Utils
    ''' <summary>
    ''' Save As runs the stored action instead of the built-in handling.
    ''' </summary>
    Public Class CustomSaveDocumentAsCommand
        Inherits SaveDocumentAsCommand

        ''' <summary>
        ''' Execution never calls the base Save As logic and only invokes the delegate passed to the
        ''' constructor, so any saving must happen inside that delegate.
        ''' </summary>
        Public Overrides Sub Execute()
            saveAction.Invoke()
        End Sub

        ''' <summary>
        ''' Set only by the constructor; if Nothing was passed, Execute throws a
        ''' NullReferenceException.
        ''' </summary>
        Dim saveAction As Action

        Public Sub New(control As DevExpress.XtraSpreadsheet.ISpreadsheetControl, action As Action)
            MyBase.New(control)
            saveAction = action
        End Sub
    End Class
End Namespace
