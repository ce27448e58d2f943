Imports DevExpress.XtraBars

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Ribbon Controls - Builder Tab"
#End Region

    End Class
End Namespace
