Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewStyleDialog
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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewStyleDialog))
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.ceNumberFormat = New DevExpress.XtraEditors.CheckEdit()
        Me.ceAlignment = New DevExpress.XtraEditors.CheckEdit()
        Me.ceFont = New DevExpress.XtraEditors.CheckEdit()
        Me.ceProtection = New DevExpress.XtraEditors.CheckEdit()
        Me.ceFill = New DevExpress.XtraEditors.CheckEdit()
        Me.ceBorder = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.teStyleName = New DevExpress.XtraEditors.ButtonEdit()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        CType(Me.ceNumberFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceAlignment.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceFont.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceProtection.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceFill.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceBorder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.teStyleName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.Name = "sbOK"
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Name = "sbCancel"
        '
        'ceNumberFormat
        '
        resources.ApplyResources(Me.ceNumberFormat, "ceNumberFormat")
        Me.ceNumberFormat.Name = "ceNumberFormat"
        Me.ceNumberFormat.Properties.Caption = resources.GetString("ceNumberFormat.Properties.Caption")
        '
        'ceAlignment
        '
        resources.ApplyResources(Me.ceAlignment, "ceAlignment")
        Me.ceAlignment.Name = "ceAlignment"
        Me.ceAlignment.Properties.Caption = resources.GetString("ceAlignment.Properties.Caption")
        '
        'ceFont
        '
        resources.ApplyResources(Me.ceFont, "ceFont")
        Me.ceFont.Name = "ceFont"
        Me.ceFont.Properties.Caption = resources.GetString("ceFont.Properties.Caption")
        '
        'ceProtection
        '
        resources.ApplyResources(Me.ceProtection, "ceProtection")
        Me.ceProtection.Name = "ceProtection"
        Me.ceProtection.Properties.Caption = resources.GetString("ceProtection.Properties.Caption")
        '
        'ceFill
        '
        resources.ApplyResources(Me.ceFill, "ceFill")
        Me.ceFill.Name = "ceFill"
        Me.ceFill.Properties.Caption = resources.GetString("ceFill.Properties.Caption")
        '
        'ceBorder
        '
        resources.ApplyResources(Me.ceBorder, "ceBorder")
        Me.ceBorder.Name = "ceBorder"
        Me.ceBorder.Properties.Caption = resources.GetString("ceBorder.Properties.Caption")
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.teStyleName)
        resources.ApplyResources(Me.GroupControl1, "GroupControl1")
        Me.GroupControl1.Name = "GroupControl1"
        '
        'teStyleName
        '
        resources.ApplyResources(Me.teStyleName, "teStyleName")
        Me.teStyleName.Name = "teStyleName"
        Me.teStyleName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("teStyleName.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.ceFont)
        Me.GroupControl2.Controls.Add(Me.ceNumberFormat)
        Me.GroupControl2.Controls.Add(Me.ceProtection)
        Me.GroupControl2.Controls.Add(Me.ceAlignment)
        Me.GroupControl2.Controls.Add(Me.ceFill)
        Me.GroupControl2.Controls.Add(Me.ceBorder)
        resources.ApplyResources(Me.GroupControl2, "GroupControl2")
        Me.GroupControl2.Name = "GroupControl2"
        '
        'NewStyleDialog
        '
        Me.CancelButton = Me.sbCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.sbOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewStyleDialog"
        CType(Me.ceNumberFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceAlignment.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceFont.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceProtection.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceFill.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.teStyleName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ceNumberFormat As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceAlignment As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceFont As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceProtection As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceFill As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ceBorder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents teStyleName As DevExpress.XtraEditors.ButtonEdit
End Class
End Namespace
