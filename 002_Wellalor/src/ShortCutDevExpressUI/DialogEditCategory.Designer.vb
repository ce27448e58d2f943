Namespace ShortCutDevExpressUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogEditCategory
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As SingleAssemblyComponentResourceManager = New SingleAssemblyComponentResourceManager(GetType(DialogEditCategory))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.OK_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.TextBoxCategoryName = New DevExpress.XtraEditors.ButtonEdit()
        Me.EPCategory = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.LabelCategoryName = New DevExpress.XtraEditors.LabelControl()
        CType(Me.TextBoxCategoryName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EPCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Name = "OK_Button"
        '
        'TextBoxCategoryName
        '
        resources.ApplyResources(Me.TextBoxCategoryName, "TextBoxCategoryName")
        Me.TextBoxCategoryName.Name = "TextBoxCategoryName"
        Me.TextBoxCategoryName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("TextBoxCategoryName.Properties.Buttons1"), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons2"), Integer), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons3"), Boolean), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons4"), Boolean), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons5"), Boolean), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons6"), DevExpress.XtraEditors.ImageLocation), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons7"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, resources.GetString("TextBoxCategoryName.Properties.Buttons8"), resources.GetObject("TextBoxCategoryName.Properties.Buttons9"), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons10"), DevExpress.Utils.SuperToolTip), CType(resources.GetObject("TextBoxCategoryName.Properties.Buttons11"), Boolean))})
        Me.TextBoxCategoryName.Properties.NullValuePromptShowForEmptyValue = CType(resources.GetObject("TextBoxCategoryName.Properties.NullValuePromptShowForEmptyValue"), Boolean)
        '
        'EPCategory
        '
        Me.EPCategory.ContainerControl = Me
        '
        'LabelCategoryName
        '
        resources.ApplyResources(Me.LabelCategoryName, "LabelCategoryName")
        Me.LabelCategoryName.Name = "LabelCategoryName"
        '
        'DialogEditCategory
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.LabelCategoryName)
        Me.Controls.Add(Me.TextBoxCategoryName)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogEditCategory"
        Me.ShowInTaskbar = False
        CType(Me.TextBoxCategoryName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EPCategory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TextBoxCategoryName As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents EPCategory As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents LabelCategoryName As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
