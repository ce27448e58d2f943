Namespace Wellalor.RevitAddin.Tables.Dialogs

    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    End Class
End Namespace
