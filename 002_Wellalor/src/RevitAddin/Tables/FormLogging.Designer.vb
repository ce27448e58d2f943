Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogging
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLogging))
        Me.TreeListDeleteLog = New DevExpress.XtraTreeList.TreeList()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbClose = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.TreeListDeleteLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeListDeleteLog
        '
        resources.ApplyResources(Me.TreeListDeleteLog, "TreeListDeleteLog")
        Me.TreeListDeleteLog.Name = "TreeListDeleteLog"
        Me.TreeListDeleteLog.OptionsBehavior.Editable = False
        '
        'sbOK
        '
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.Yes
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.Name = "sbOK"
        '
        'sbClose
        '
        Me.sbClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.sbClose, "sbClose")
        Me.sbClose.Name = "sbClose"
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'FormLogging
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.sbClose)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.TreeListDeleteLog)
        Me.Name = "FormLogging"
        Me.ShowIcon = False
        CType(Me.TreeListDeleteLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeListDeleteLog As DevExpress.XtraTreeList.TreeList
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
