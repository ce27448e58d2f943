' A modal progress form that runs a caller-supplied action directly on the UI thread when it is
' first shown, then closes with OK on success or Abort on an exception. The exception is kept for
' the caller in Exception. Progress reaches the form through a callback registered with the
' ProgressMonitor instance.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Dialogs
Public NotInheritable Class ProgressDialog
    Private _progressMonitor As ProgressMonitor
    Private _inited As Boolean = False

    Private _backgroundWork As Action
    Private _exception As Exception

    Public ReadOnly Property Exception As Exception
        Get
            Return _exception
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Me.Controls.Add(pbMain)
        Me.Controls.Add(Me.sbtCancel)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
    End Sub

    ''' <summary> Runs the work once the dialog shows; the cancel button is offered only when allowCancel. </summary>
    Public Sub New(work As Action, allowCancel As Boolean)
        Me.New()
        _backgroundWork = work
        ' Only this constructor sets the monitor and work. A dialog built with New() alone would
        ' fail when shown.
        _progressMonitor = ProgressMonitor.Instance()
        sbtCancel.Visible = allowCancel
    End Sub

    Private Sub CancelWork(a As Object, c As EventArgs) Handles sbtCancel.Click
        Try
            _progressMonitor.CancelWork()
        Catch ex As Exception
            ' If cancelling throws, the dialog ends with Abort, just as a failure inside the work
            ' does.
            _exception = ex
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End Try
    End Sub

    Private Sub ExecBackgroundWork(a As Object, c As EventArgs) Handles MyBase.Shown
        _progressMonitor.Enabled = True
        Try
            _progressMonitor.RegisterFunction(AddressOf UpdateProgressStatus)
            _backgroundWork()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            _exception = ex
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Finally
            ' Running this in Finally disables the monitor whether the work succeeded or threw.
            _progressMonitor.Enabled = False
        End Try
        Me.Close()
    End Sub
    Private Sub UpdateProgressStatus(message As String, progress As Integer)
        lbMainStatus.Text = message
        pbMain.EditValue = progress
        ' Pumping messages here repaints the bar and lets a Cancel click be handled while the work
        ' is still running.
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
End Namespace
