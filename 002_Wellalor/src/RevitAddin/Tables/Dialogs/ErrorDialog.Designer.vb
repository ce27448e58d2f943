Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorDialog))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lcMessage = New DevExpress.XtraEditors.LabelControl()
        Me.sbShowDetails = New DevExpress.XtraEditors.SimpleButton()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.recDetails = New DevExpress.XtraRichEdit.RichEditControl()
        Me.lcDummyLabel = New DevExpress.XtraEditors.LabelControl()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'lcMessage
        '
        resources.ApplyResources(Me.lcMessage, "lcMessage")
        Me.lcMessage.Appearance.Font = CType(resources.GetObject("lcMessage.Appearance.Font"), System.Drawing.Font)
        Me.lcMessage.Appearance.Options.UseFont = True
        Me.lcMessage.Name = "lcMessage"
        '
        'sbShowDetails
        '
        resources.ApplyResources(Me.sbShowDetails, "sbShowDetails")
        Me.sbShowDetails.Name = "sbShowDetails"
        '
        'sbOK
        '
        resources.ApplyResources(Me.sbOK, "sbOK")
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbOK.Name = "sbOK"
        '
        'recDetails
        '
        Me.recDetails.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        resources.ApplyResources(Me.recDetails, "recDetails")
        Me.recDetails.Appearance.Text.BackColor = CType(resources.GetObject("recDetails.Appearance.Text.BackColor"), System.Drawing.Color)
        Me.recDetails.Appearance.Text.Options.UseBackColor = True
        Me.recDetails.Name = "recDetails"
        Me.recDetails.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.recDetails.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.recDetails.ReadOnly = True
        Me.recDetails.Views.SimpleView.BackColor = System.Drawing.SystemColors.ButtonFace
        '
        'lcDummyLabel
        '
        resources.ApplyResources(Me.lcDummyLabel, "lcDummyLabel")
        Me.lcDummyLabel.Appearance.Font = CType(resources.GetObject("lcDummyLabel.Appearance.Font"), System.Drawing.Font)
        Me.lcDummyLabel.Appearance.Options.UseFont = True
        Me.lcDummyLabel.Name = "lcDummyLabel"
        '
        'ErrorDialog
        '
        Me.AcceptButton = Me.sbOK
        Me.Appearance.BackColor = CType(resources.GetObject("$this.Appearance.BackColor"), System.Drawing.Color)
        Me.Appearance.Options.UseBackColor = True
        Me.Appearance.Options.UseFont = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbOK
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.sbShowDetails)
        Me.Controls.Add(Me.lcDummyLabel)
        Me.Controls.Add(Me.recDetails)
        Me.Controls.Add(Me.lcMessage)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrorDialog"
        Me.ShowIcon = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lcMessage As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sbShowDetails As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents recDetails As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents lcDummyLabel As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
