Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalculationAttributeEditDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalculationAttributeEditDialog))
        Me.KryptonGroupBox1 = New DevExpress.XtraEditors.GroupControl()
        Me.gcAttributes = New DevExpress.XtraGrid.GridControl()
        Me.gvAttributes = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcolName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.kbtCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.kbtOK = New DevExpress.XtraEditors.SimpleButton()
        Me.KryptonLabel1 = New DevExpress.XtraEditors.LabelControl()
        Me.beFormula = New DevExpress.XtraEditors.ButtonEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.beName = New DevExpress.XtraEditors.ButtonEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.KryptonGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroupBox1.SuspendLayout()
        CType(Me.gcAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beFormula.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonGroupBox1
        '
        resources.ApplyResources(Me.KryptonGroupBox1, "KryptonGroupBox1")
        Me.KryptonGroupBox1.Controls.Add(Me.gcAttributes)
        Me.KryptonGroupBox1.Name = "KryptonGroupBox1"
        '
        'gcAttributes
        '
        resources.ApplyResources(Me.gcAttributes, "gcAttributes")
        Me.gcAttributes.MainView = Me.gvAttributes
        Me.gcAttributes.Name = "gcAttributes"
        Me.gcAttributes.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAttributes})
        '
        'gvAttributes
        '
        Me.gvAttributes.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcolName})
        Me.gvAttributes.GridControl = Me.gcAttributes
        Me.gvAttributes.Name = "gvAttributes"
        Me.gvAttributes.OptionsBehavior.Editable = False
        Me.gvAttributes.OptionsBehavior.ReadOnly = True
        Me.gvAttributes.OptionsFind.ShowClearButton = False
        Me.gvAttributes.OptionsFind.ShowCloseButton = False
        Me.gvAttributes.OptionsFind.ShowFindButton = False
        Me.gvAttributes.OptionsView.ShowAutoFilterRow = True
        Me.gvAttributes.OptionsView.ShowColumnHeaders = False
        Me.gvAttributes.OptionsView.ShowGroupPanel = False
        Me.gvAttributes.OptionsView.ShowIndicator = False
        '
        'gcolName
        '
        Me.gcolName.FieldName = "Name"
        Me.gcolName.Name = "gcolName"
        Me.gcolName.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        resources.ApplyResources(Me.gcolName, "gcolName")
        '
        'kbtCancel
        '
        resources.ApplyResources(Me.kbtCancel, "kbtCancel")
        Me.kbtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.kbtCancel.Name = "kbtCancel"
        '
        'kbtOK
        '
        resources.ApplyResources(Me.kbtOK, "kbtOK")
        Me.kbtOK.Name = "kbtOK"
        '
        'KryptonLabel1
        '
        resources.ApplyResources(Me.KryptonLabel1, "KryptonLabel1")
        Me.KryptonLabel1.Name = "KryptonLabel1"
        '
        'beFormula
        '
        resources.ApplyResources(Me.beFormula, "beFormula")
        Me.beFormula.Name = "beFormula"
        Me.beFormula.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("beFormula.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.beFormula.Properties.NullText = resources.GetString("beFormula.Properties.NullText")
        Me.beFormula.Properties.NullValuePrompt = resources.GetString("beFormula.Properties.NullValuePrompt")
        Me.beFormula.Properties.NullValuePromptShowForEmptyValue = CBool(resources.GetObject("beFormula.Properties.NullValuePromptShowForEmptyValue"))
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'beName
        '
        resources.ApplyResources(Me.beName, "beName")
        Me.beName.Name = "beName"
        Me.beName.Properties.NullText = resources.GetString("beName.Properties.NullText")
        Me.beName.Properties.NullValuePrompt = resources.GetString("beName.Properties.NullValuePrompt")
        Me.beName.Properties.NullValuePromptShowForEmptyValue = CBool(resources.GetObject("beName.Properties.NullValuePromptShowForEmptyValue"))
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'CalculationAttributeEditDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.kbtCancel
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.beName)
        Me.Controls.Add(Me.KryptonGroupBox1)
        Me.Controls.Add(Me.kbtCancel)
        Me.Controls.Add(Me.kbtOK)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.beFormula)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalculationAttributeEditDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.KryptonGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroupBox1.ResumeLayout(False)
        CType(Me.gcAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beFormula.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents KryptonGroupBox1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gcAttributes As DevExpress.XtraGrid.GridControl
    Friend WithEvents kbtCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents kbtOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents KryptonLabel1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gvAttributes As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents beFormula As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents beName As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gcolName As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
