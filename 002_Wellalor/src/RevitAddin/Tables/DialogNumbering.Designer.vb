Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogNumbering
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

    Friend WithEvents sbCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl_Prefix As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Suffix As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LookUpEdit_Token As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_StartValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Step As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl_Format As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SpinEdit_Format As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SpinEdit_StartValue As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SpinEdit_Step As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents ComboBoxEdit_Prefix As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_Suffix As DevExpress.XtraEditors.ComboBoxEdit

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogNumbering))
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim EditorButtonImageOptions5 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl_Prefix = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_Suffix = New DevExpress.XtraEditors.LabelControl()
        Me.LookUpEdit_Token = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_StartValue = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_Step = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_Format = New DevExpress.XtraEditors.LabelControl()
        Me.SpinEdit_Format = New DevExpress.XtraEditors.SpinEdit()
        Me.SpinEdit_StartValue = New DevExpress.XtraEditors.SpinEdit()
        Me.SpinEdit_Step = New DevExpress.XtraEditors.SpinEdit()
        Me.ComboBoxEdit_Prefix = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBoxEdit_Suffix = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.LookUpEdit_Token.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit_Format.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit_StartValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit_Step.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_Prefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_Suffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbCancel
        '
        resources.ApplyResources(Me.sbCancel, "sbCancel")
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Name = "sbCancel"
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.sbOK.Name = "sbOK"
        '
        'LabelControl_Prefix
        '
        resources.ApplyResources(Me.LabelControl_Prefix, "LabelControl_Prefix")
        Me.LabelControl_Prefix.Name = "LabelControl_Prefix"
        '
        'LabelControl_Suffix
        '
        resources.ApplyResources(Me.LabelControl_Suffix, "LabelControl_Suffix")
        Me.LabelControl_Suffix.Name = "LabelControl_Suffix"
        '
        'LookUpEdit_Token
        '
        resources.ApplyResources(Me.LookUpEdit_Token, "LookUpEdit_Token")
        Me.LookUpEdit_Token.Name = "LookUpEdit_Token"
        Me.LookUpEdit_Token.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LookUpEdit_Token.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'LabelControl_StartValue
        '
        resources.ApplyResources(Me.LabelControl_StartValue, "LabelControl_StartValue")
        Me.LabelControl_StartValue.Name = "LabelControl_StartValue"
        '
        'LabelControl_Step
        '
        resources.ApplyResources(Me.LabelControl_Step, "LabelControl_Step")
        Me.LabelControl_Step.Name = "LabelControl_Step"
        '
        'LabelControl_Format
        '
        resources.ApplyResources(Me.LabelControl_Format, "LabelControl_Format")
        Me.LabelControl_Format.Name = "LabelControl_Format"
        '
        'SpinEdit_Format
        '
        resources.ApplyResources(Me.SpinEdit_Format, "SpinEdit_Format")
        Me.SpinEdit_Format.Name = "SpinEdit_Format"
        Me.SpinEdit_Format.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_Format.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_Format.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("SpinEdit_Format.Properties.Buttons2"), CType(resources.GetObject("SpinEdit_Format.Properties.Buttons3"), Integer), CType(resources.GetObject("SpinEdit_Format.Properties.Buttons4"), Boolean), CType(resources.GetObject("SpinEdit_Format.Properties.Buttons5"), Boolean), CType(resources.GetObject("SpinEdit_Format.Properties.Buttons6"), Boolean), EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), resources.GetString("SpinEdit_Format.Properties.Buttons7"))})
        Me.SpinEdit_Format.Properties.IsFloatValue = False
        Me.SpinEdit_Format.Properties.Mask.EditMask = resources.GetString("SpinEdit_Format.Properties.Mask.EditMask")
        Me.SpinEdit_Format.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinEdit_Format.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'SpinEdit_StartValue
        '
        resources.ApplyResources(Me.SpinEdit_StartValue, "SpinEdit_StartValue")
        Me.SpinEdit_StartValue.Name = "SpinEdit_StartValue"
        Me.SpinEdit_StartValue.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("SpinEdit_StartValue.Properties.Buttons2"), CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons3"), Integer), CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons4"), Boolean), CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons5"), Boolean), CType(resources.GetObject("SpinEdit_StartValue.Properties.Buttons6"), Boolean), EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), resources.GetString("SpinEdit_StartValue.Properties.Buttons7"))})
        Me.SpinEdit_StartValue.Properties.IsFloatValue = False
        Me.SpinEdit_StartValue.Properties.Mask.EditMask = resources.GetString("SpinEdit_StartValue.Properties.Mask.EditMask")
        Me.SpinEdit_StartValue.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.SpinEdit_StartValue.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'SpinEdit_Step
        '
        resources.ApplyResources(Me.SpinEdit_Step, "SpinEdit_Step")
        Me.SpinEdit_Step.Name = "SpinEdit_Step"
        Me.SpinEdit_Step.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_Step.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("SpinEdit_Step.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("SpinEdit_Step.Properties.Buttons2"), CType(resources.GetObject("SpinEdit_Step.Properties.Buttons3"), Integer), CType(resources.GetObject("SpinEdit_Step.Properties.Buttons4"), Boolean), CType(resources.GetObject("SpinEdit_Step.Properties.Buttons5"), Boolean), CType(resources.GetObject("SpinEdit_Step.Properties.Buttons6"), Boolean), EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), resources.GetString("SpinEdit_Step.Properties.Buttons7"))})
        Me.SpinEdit_Step.Properties.IsFloatValue = False
        Me.SpinEdit_Step.Properties.Mask.EditMask = resources.GetString("SpinEdit_Step.Properties.Mask.EditMask")
        Me.SpinEdit_Step.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.SpinEdit_Step.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboBoxEdit_Prefix
        '
        resources.ApplyResources(Me.ComboBoxEdit_Prefix, "ComboBoxEdit_Prefix")
        Me.ComboBoxEdit_Prefix.Name = "ComboBoxEdit_Prefix"
        Me.ComboBoxEdit_Prefix.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("ComboBoxEdit_Prefix.Properties.Buttons2"), CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons3"), Integer), CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons4"), Boolean), CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons5"), Boolean), CType(resources.GetObject("ComboBoxEdit_Prefix.Properties.Buttons6"), Boolean), EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), resources.GetString("ComboBoxEdit_Prefix.Properties.Buttons7"))})
        Me.ComboBoxEdit_Prefix.Properties.Sorted = True
        '
        'ComboBoxEdit_Suffix
        '
        resources.ApplyResources(Me.ComboBoxEdit_Suffix, "ComboBoxEdit_Suffix")
        Me.ComboBoxEdit_Suffix.Name = "ComboBoxEdit_Suffix"
        Me.ComboBoxEdit_Suffix.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("ComboBoxEdit_Suffix.Properties.Buttons2"), CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons3"), Integer), CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons4"), Boolean), CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons5"), Boolean), CType(resources.GetObject("ComboBoxEdit_Suffix.Properties.Buttons6"), Boolean), EditorButtonImageOptions5, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), resources.GetString("ComboBoxEdit_Suffix.Properties.Buttons7"))})
        Me.ComboBoxEdit_Suffix.Properties.Sorted = True
        '
        'DialogNumbering
        '
        Me.AcceptButton = Me.sbOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbCancel
        Me.Controls.Add(Me.ComboBoxEdit_Suffix)
        Me.Controls.Add(Me.ComboBoxEdit_Prefix)
        Me.Controls.Add(Me.SpinEdit_Step)
        Me.Controls.Add(Me.SpinEdit_StartValue)
        Me.Controls.Add(Me.SpinEdit_Format)
        Me.Controls.Add(Me.LabelControl_StartValue)
        Me.Controls.Add(Me.LabelControl_Step)
        Me.Controls.Add(Me.LabelControl_Format)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LookUpEdit_Token)
        Me.Controls.Add(Me.LabelControl_Suffix)
        Me.Controls.Add(Me.LabelControl_Prefix)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.sbCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogNumbering"
        Me.ShowIcon = False
        CType(Me.LookUpEdit_Token.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit_Format.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit_StartValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit_Step.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_Prefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_Suffix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
