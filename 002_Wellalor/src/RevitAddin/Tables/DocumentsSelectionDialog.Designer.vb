Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocumentsSelectionDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocumentsSelectionDialog))
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.clbDocuments = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.clbDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.Name = "sbOK"
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.Name = "sbCancel"
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'clbDocuments
        '
        resources.ApplyResources(Me.clbDocuments, "clbDocuments")
        Me.clbDocuments.CheckOnClick = True
        Me.clbDocuments.Name = "clbDocuments"
        Me.clbDocuments.SortOrder = System.Windows.Forms.SortOrder.Ascending
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.LineLocation = DevExpress.XtraEditors.LineLocation.Left
        Me.LabelControl1.Name = "LabelControl1"
        '
        'DocumentsSelectionDialog
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.clbDocuments)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.sbOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DocumentsSelectionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.clbDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents clbDocuments As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
