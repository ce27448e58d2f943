Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class MainForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

End Class
End Namespace
