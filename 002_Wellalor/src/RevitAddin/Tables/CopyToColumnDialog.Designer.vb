Namespace Wellalor.RevitAddin.Tables

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyToColumnDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyToColumnDialog))
        Me.LabelControlColumn = New DevExpress.XtraEditors.LabelControl()
        Me.LookUpEdit_Columns = New DevExpress.XtraEditors.LookUpEdit()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.TextEditPrefix = New DevExpress.XtraEditors.ButtonEdit()
        Me.TextEditSuffix = New DevExpress.XtraEditors.ButtonEdit()
        Me.CheckEditCopyStyleFormat = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.CheckEditNumberFormat = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.LookUpEdit_Columns.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditCopyStyleFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.CheckEditNumberFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControlColumn
        '
        resources.ApplyResources(Me.LabelControlColumn, "LabelControlColumn")
        Me.LabelControlColumn.Name = "LabelControlColumn"
        '
        'LookUpEdit_Columns
        '
        resources.ApplyResources(Me.LookUpEdit_Columns, "LookUpEdit_Columns")
        Me.LookUpEdit_Columns.Name = "LookUpEdit_Columns"
        Me.LookUpEdit_Columns.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LookUpEdit_Columns.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.sbOK.Name = "sbOK"
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Name = "sbCancel"
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'TextEditPrefix
        '
        resources.ApplyResources(Me.TextEditPrefix, "TextEditPrefix")
        Me.TextEditPrefix.Name = "TextEditPrefix"
        Me.TextEditPrefix.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("TextEditPrefix.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'TextEditSuffix
        '
        resources.ApplyResources(Me.TextEditSuffix, "TextEditSuffix")
        Me.TextEditSuffix.Name = "TextEditSuffix"
        Me.TextEditSuffix.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("TextEditSuffix.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'CheckEditCopyStyleFormat
        '
        resources.ApplyResources(Me.CheckEditCopyStyleFormat, "CheckEditCopyStyleFormat")
        Me.CheckEditCopyStyleFormat.Name = "CheckEditCopyStyleFormat"
        Me.CheckEditCopyStyleFormat.Properties.Caption = resources.GetString("CheckEditCopyStyleFormat.Properties.Caption")
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.CheckEditNumberFormat)
        Me.GroupControl1.Controls.Add(Me.CheckEditCopyStyleFormat)
        resources.ApplyResources(Me.GroupControl1, "GroupControl1")
        Me.GroupControl1.Name = "GroupControl1"
        '
        'CheckEditNumberFormat
        '
        resources.ApplyResources(Me.CheckEditNumberFormat, "CheckEditNumberFormat")
        Me.CheckEditNumberFormat.Name = "CheckEditNumberFormat"
        Me.CheckEditNumberFormat.Properties.Caption = resources.GetString("CheckEditNumberFormat.Properties.Caption")
        '
        'CopyToColumnDialog
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.LabelControlColumn)
        Me.Controls.Add(Me.LookUpEdit_Columns)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.TextEditPrefix)
        Me.Controls.Add(Me.TextEditSuffix)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyToColumnDialog"
        Me.ShowIcon = False
        CType(Me.LookUpEdit_Columns.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditSuffix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditCopyStyleFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.CheckEditNumberFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControlColumn As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LookUpEdit_Columns As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextEditPrefix As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TextEditSuffix As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents CheckEditCopyStyleFormat As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents CheckEditNumberFormat As DevExpress.XtraEditors.CheckEdit

End Class
End Namespace
