Namespace ShortCutDevExpressUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogEditShortcut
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As SingleAssemblyComponentResourceManager = New SingleAssemblyComponentResourceManager(GetType(DialogEditShortcut))
        Me.EPEditShortcut = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.OK_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelName = New DevExpress.XtraEditors.LabelControl()
        Me.ComboBoxName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.DropDownButtonCategory = New DevExpress.XtraEditors.DropDownButton()
        Me.PopupMenuCategory = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.BarManagerCategories = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.barButtonItemNewCategory = New DevExpress.XtraBars.BarButtonItem()
        Me.LabelCategory = New DevExpress.XtraEditors.LabelControl()
        Me.LabelDescription = New DevExpress.XtraEditors.LabelControl()
        Me.TextBoxDescription = New DevExpress.XtraEditors.MemoEdit()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.EPEditShortcut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenuCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManagerCategories, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBoxDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EPEditShortcut
        '
        Me.EPEditShortcut.ContainerControl = Me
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
        'LabelName
        '
        resources.ApplyResources(Me.LabelName, "LabelName")
        Me.LabelName.Name = "LabelName"
        '
        'ComboBoxName
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ComboBoxName, 2)
        resources.ApplyResources(Me.ComboBoxName, "ComboBoxName")
        Me.ComboBoxName.Name = "ComboBoxName"
        Me.ComboBoxName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("ComboBoxName.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'DropDownButtonCategory
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.DropDownButtonCategory, 2)
        resources.ApplyResources(Me.DropDownButtonCategory, "DropDownButtonCategory")
        Me.DropDownButtonCategory.DropDownControl = Me.PopupMenuCategory
        Me.DropDownButtonCategory.Name = "DropDownButtonCategory"
        '
        'PopupMenuCategory
        '
        Me.PopupMenuCategory.Manager = Me.BarManagerCategories
        Me.PopupMenuCategory.Name = "PopupMenuCategory"
        '
        'BarManagerCategories
        '
        Me.BarManagerCategories.DockControls.Add(Me.barDockControlTop)
        Me.BarManagerCategories.DockControls.Add(Me.barDockControlBottom)
        Me.BarManagerCategories.DockControls.Add(Me.barDockControlLeft)
        Me.BarManagerCategories.DockControls.Add(Me.barDockControlRight)
        Me.BarManagerCategories.Form = Me
        Me.BarManagerCategories.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barButtonItemNewCategory})
        Me.BarManagerCategories.MaxItemId = 1
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        resources.ApplyResources(Me.barDockControlTop, "barDockControlTop")
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        resources.ApplyResources(Me.barDockControlBottom, "barDockControlBottom")
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        resources.ApplyResources(Me.barDockControlLeft, "barDockControlLeft")
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        resources.ApplyResources(Me.barDockControlRight, "barDockControlRight")
        '
        'barButtonItemNewCategory
        '
        resources.ApplyResources(Me.barButtonItemNewCategory, "barButtonItemNewCategory")
        Me.barButtonItemNewCategory.Id = 0
        Me.barButtonItemNewCategory.Name = "barButtonItemNewCategory"
        '
        'LabelCategory
        '
        resources.ApplyResources(Me.LabelCategory, "LabelCategory")
        Me.LabelCategory.Name = "LabelCategory"
        '
        'LabelDescription
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.LabelDescription, 2)
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'TextBoxDescription
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.TextBoxDescription, 3)
        resources.ApplyResources(Me.TextBoxDescription, "TextBoxDescription")
        Me.TextBoxDescription.Name = "TextBoxDescription"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxDescription, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxName, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelDescription, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCategory, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DropDownButtonCategory, 1, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'DialogEditShortcut
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogEditShortcut"
        Me.ShowInTaskbar = False
        CType(Me.EPEditShortcut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenuCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManagerCategories, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBoxDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EPEditShortcut As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboBoxName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DropDownButtonCategory As DevExpress.XtraEditors.DropDownButton
    Friend WithEvents LabelCategory As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextBoxDescription As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents LabelDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PopupMenuCategory As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarManagerCategories As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barButtonItemNewCategory As DevExpress.XtraBars.BarButtonItem

End Class
End Namespace
