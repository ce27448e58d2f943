Namespace ShortCutDevExpressUI
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class DialogManage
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
      Dim resources As SingleAssemblyComponentResourceManager = New SingleAssemblyComponentResourceManager(GetType(DialogManage))
      Me.ListBoxItems = New DevExpress.XtraEditors.ListBoxControl()
      Me.ButtonClose = New DevExpress.XtraEditors.SimpleButton()
      Me.LabelItems = New DevExpress.XtraEditors.LabelControl()
      Me.ButtonEdit = New DevExpress.XtraEditors.SimpleButton()
      Me.ButtonDelete = New DevExpress.XtraEditors.SimpleButton()
      Me.btImport = New DevExpress.XtraEditors.SimpleButton()
      Me.btExport = New DevExpress.XtraEditors.SimpleButton()
      CType(Me.ListBoxItems, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'ListBoxItems
      '
      resources.ApplyResources(Me.ListBoxItems, "ListBoxItems")
      Me.ListBoxItems.Name = "ListBoxItems"
      '
      'ButtonClose
      '
      resources.ApplyResources(Me.ButtonClose, "ButtonClose")
      Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.ButtonClose.Name = "ButtonClose"
      '
      'LabelItems
      '
      resources.ApplyResources(Me.LabelItems, "LabelItems")
      Me.LabelItems.Name = "LabelItems"
      '
      'ButtonEdit
      '
      resources.ApplyResources(Me.ButtonEdit, "ButtonEdit")
      Me.ButtonEdit.Name = "ButtonEdit"
      '
      'ButtonDelete
      '
      resources.ApplyResources(Me.ButtonDelete, "ButtonDelete")
      Me.ButtonDelete.Name = "ButtonDelete"
      '
      'btImport
      '
      resources.ApplyResources(Me.btImport, "btImport")
      Me.btImport.Name = "btImport"
      '
      'btExport
      '
      resources.ApplyResources(Me.btExport, "btExport")
      Me.btExport.Name = "btExport"
      '
      'DialogManage
      '
      resources.ApplyResources(Me, "$this")
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.CancelButton = Me.ButtonClose
      Me.Controls.Add(Me.btExport)
      Me.Controls.Add(Me.btImport)
      Me.Controls.Add(Me.ButtonDelete)
      Me.Controls.Add(Me.ButtonEdit)
      Me.Controls.Add(Me.LabelItems)
      Me.Controls.Add(Me.ButtonClose)
      Me.Controls.Add(Me.ListBoxItems)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "DialogManage"
      Me.ShowInTaskbar = False
      CType(Me.ListBoxItems, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

    Friend WithEvents ListBoxItems As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents ButtonClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelItems As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ButtonEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ButtonDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btImport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btExport As DevExpress.XtraEditors.SimpleButton
  End Class
End Namespace
