Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElementPreview
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ElementPreview))
        Me.ehElementPreviewHost = New System.Windows.Forms.Integration.ElementHost()
        Me.SuspendLayout()
        '
        'ehElementPreviewHost
        '
        resources.ApplyResources(Me.ehElementPreviewHost, "ehElementPreviewHost")
        Me.ehElementPreviewHost.Name = "ehElementPreviewHost"
        Me.ehElementPreviewHost.Child = Nothing
        '
        'ElementPreview
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ehElementPreviewHost)
        Me.MinimizeBox = False
        Me.Name = "ElementPreview"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ehElementPreviewHost As System.Windows.Forms.Integration.ElementHost

End Class
End Namespace
