Namespace Wellalor.RevitAddin.Tables.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdateDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateDialog))
        Me.wcMain = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.recReleaseNotes = New DevExpress.XtraRichEdit.RichEditControl()
        Me.wpDownload = New DevExpress.XtraWizard.WizardPage()
        Me.lcDownloadStatus = New DevExpress.XtraEditors.LabelControl()
        Me.pbcDownload = New DevExpress.XtraEditors.ProgressBarControl()
        Me.CompletionWizardPage = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.lcInstallationHint = New DevExpress.XtraEditors.LabelControl()
        CType(Me.wcMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wcMain.SuspendLayout()
        Me.WelcomeWizardPage.SuspendLayout()
        Me.wpDownload.SuspendLayout()
        CType(Me.pbcDownload.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompletionWizardPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'wcMain
        '
        resources.ApplyResources(Me.wcMain, "wcMain")
        Me.wcMain.Controls.Add(Me.WelcomeWizardPage)
        Me.wcMain.Controls.Add(Me.wpDownload)
        Me.wcMain.Controls.Add(Me.CompletionWizardPage)
        Me.wcMain.Name = "wcMain"
        Me.wcMain.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage, Me.wpDownload, Me.CompletionWizardPage})
        Me.wcMain.WizardStyle = DevExpress.XtraWizard.WizardStyle.WizardAero
        '
        'WelcomeWizardPage
        '
        resources.ApplyResources(Me.WelcomeWizardPage, "WelcomeWizardPage")
        Me.WelcomeWizardPage.Controls.Add(Me.recReleaseNotes)
        Me.WelcomeWizardPage.Name = "WelcomeWizardPage"
        '
        'recReleaseNotes
        '
        resources.ApplyResources(Me.recReleaseNotes, "recReleaseNotes")
        Me.recReleaseNotes.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.recReleaseNotes.Name = "recReleaseNotes"
        Me.recReleaseNotes.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.recReleaseNotes.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.recReleaseNotes.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.recReleaseNotes.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.recReleaseNotes.ReadOnly = True
        '
        'wpDownload
        '
        resources.ApplyResources(Me.wpDownload, "wpDownload")
        Me.wpDownload.Controls.Add(Me.lcDownloadStatus)
        Me.wpDownload.Controls.Add(Me.pbcDownload)
        Me.wpDownload.Name = "wpDownload"
        '
        'lcDownloadStatus
        '
        resources.ApplyResources(Me.lcDownloadStatus, "lcDownloadStatus")
        Me.lcDownloadStatus.Name = "lcDownloadStatus"
        '
        'pbcDownload
        '
        resources.ApplyResources(Me.pbcDownload, "pbcDownload")
        Me.pbcDownload.Name = "pbcDownload"
        Me.pbcDownload.Properties.AccessibleDescription = resources.GetString("pbcDownload.Properties.AccessibleDescription")
        Me.pbcDownload.Properties.AccessibleName = resources.GetString("pbcDownload.Properties.AccessibleName")
        Me.pbcDownload.Properties.Appearance.FontSizeDelta = CType(resources.GetObject("pbcDownload.Properties.Appearance.FontSizeDelta"), Integer)
        Me.pbcDownload.Properties.Appearance.FontStyleDelta = CType(resources.GetObject("pbcDownload.Properties.Appearance.FontStyleDelta"), System.Drawing.FontStyle)
        Me.pbcDownload.Properties.Appearance.GradientMode = CType(resources.GetObject("pbcDownload.Properties.Appearance.GradientMode"), System.Drawing.Drawing2D.LinearGradientMode)
        Me.pbcDownload.Properties.Appearance.Image = CType(resources.GetObject("pbcDownload.Properties.Appearance.Image"), System.Drawing.Image)
        Me.pbcDownload.Properties.AppearanceDisabled.FontSizeDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceDisabled.FontSizeDelta"), Integer)
        Me.pbcDownload.Properties.AppearanceDisabled.FontStyleDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceDisabled.FontStyleDelta"), System.Drawing.FontStyle)
        Me.pbcDownload.Properties.AppearanceDisabled.GradientMode = CType(resources.GetObject("pbcDownload.Properties.AppearanceDisabled.GradientMode"), System.Drawing.Drawing2D.LinearGradientMode)
        Me.pbcDownload.Properties.AppearanceDisabled.Image = CType(resources.GetObject("pbcDownload.Properties.AppearanceDisabled.Image"), System.Drawing.Image)
        Me.pbcDownload.Properties.AppearanceFocused.FontSizeDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceFocused.FontSizeDelta"), Integer)
        Me.pbcDownload.Properties.AppearanceFocused.FontStyleDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceFocused.FontStyleDelta"), System.Drawing.FontStyle)
        Me.pbcDownload.Properties.AppearanceFocused.GradientMode = CType(resources.GetObject("pbcDownload.Properties.AppearanceFocused.GradientMode"), System.Drawing.Drawing2D.LinearGradientMode)
        Me.pbcDownload.Properties.AppearanceFocused.Image = CType(resources.GetObject("pbcDownload.Properties.AppearanceFocused.Image"), System.Drawing.Image)
        Me.pbcDownload.Properties.AppearanceReadOnly.FontSizeDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceReadOnly.FontSizeDelta"), Integer)
        Me.pbcDownload.Properties.AppearanceReadOnly.FontStyleDelta = CType(resources.GetObject("pbcDownload.Properties.AppearanceReadOnly.FontStyleDelta"), System.Drawing.FontStyle)
        Me.pbcDownload.Properties.AppearanceReadOnly.GradientMode = CType(resources.GetObject("pbcDownload.Properties.AppearanceReadOnly.GradientMode"), System.Drawing.Drawing2D.LinearGradientMode)
        Me.pbcDownload.Properties.AppearanceReadOnly.Image = CType(resources.GetObject("pbcDownload.Properties.AppearanceReadOnly.Image"), System.Drawing.Image)
        Me.pbcDownload.Properties.AutoHeight = CType(resources.GetObject("pbcDownload.Properties.AutoHeight"), Boolean)
        Me.pbcDownload.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        '
        'CompletionWizardPage
        '
        resources.ApplyResources(Me.CompletionWizardPage, "CompletionWizardPage")
        Me.CompletionWizardPage.Controls.Add(Me.lcInstallationHint)
        Me.CompletionWizardPage.Name = "CompletionWizardPage"
        '
        'lcInstallationHint
        '
        resources.ApplyResources(Me.lcInstallationHint, "lcInstallationHint")
        Me.lcInstallationHint.Name = "lcInstallationHint"
        '
        'UpdateDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.wcMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateDialog"
        Me.ShowInTaskbar = False
        CType(Me.wcMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wcMain.ResumeLayout(False)
        Me.WelcomeWizardPage.ResumeLayout(False)
        Me.wpDownload.ResumeLayout(False)
        Me.wpDownload.PerformLayout()
        CType(Me.pbcDownload.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompletionWizardPage.ResumeLayout(False)
        Me.CompletionWizardPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wcMain As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents recReleaseNotes As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents wpDownload As DevExpress.XtraWizard.WizardPage
    Friend WithEvents lcDownloadStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pbcDownload As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents CompletionWizardPage As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents lcInstallationHint As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
