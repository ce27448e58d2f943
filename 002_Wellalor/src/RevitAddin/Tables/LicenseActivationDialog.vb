Imports Wellalor.RevitAddin.Tables

Namespace Wellalor.RevitAddin.Tables
Public Class LicenseActivationDialog
    ''' <summary>
    ''' Without InitializeComponent, QlmActivationControl stays Nothing and the dialog opens empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

End Class
End Namespace
