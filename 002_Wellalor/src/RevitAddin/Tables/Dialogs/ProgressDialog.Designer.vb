Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressDialog))
        Me.pbMain = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lbMainStatus = New DevExpress.XtraEditors.LabelControl()
        Me.sbtCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pbMain.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbMain
        '
        resources.ApplyResources(Me.pbMain, "pbMain")
        Me.pbMain.Name = "pbMain"
        '
        'lbMainStatus
        '
        resources.ApplyResources(Me.lbMainStatus, "lbMainStatus")
        Me.lbMainStatus.Name = "lbMainStatus"
        '
        'sbtCancel
        '
        resources.ApplyResources(Me.sbtCancel, "sbtCancel")
        Me.sbtCancel.Appearance.ForeColor = CType(resources.GetObject("lbMainStatus.Appearance.ForeColor"), System.Drawing.Color)
        Me.sbtCancel.Appearance.Options.UseForeColor = True
        Me.sbtCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat
        Me.sbtCancel.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.sbtCancel.Name = "sbtCancel"
        '
        'ProgressDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.sbtCancel)
        Me.Controls.Add(Me.lbMainStatus)
        Me.Controls.Add(Me.pbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressDialog"
        Me.ShowInTaskbar = False
        CType(Me.pbMain.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbMain As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lbMainStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sbtCancel As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
