Imports Wellalor.RevitAddin.Tables.Licensing
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.RevitAddin.Tables.Localization

Namespace Wellalor.RevitAddin.Tables.Dialogs
''' <summary>
''' Wizard dialog that offers a newer product version: it shows the release notes, asks where to
''' save the installer, downloads it, then launches it. Clicking Next on the welcome page opens a
''' save dialog and starts an asynchronous download to the chosen path. Progress events fill the bar
''' and status text, and the completion event enables Next on the download page. Next there starts
''' the saved file. The stored version and downloadPath carry state between these steps, so
''' downloadPath is set before the download page can move on.
''' </summary>
Public Class UpdateDialog

    Sub New(ByVal latestverion As ProductLatestVersion)

        ' This call is required by the designer.
        InitializeComponent()
        ' The release note is shown as HTML text.
        recReleaseNotes.HtmlText = latestverion.ReleaseNote
        wcMain.CancelText = Localizer.CancelButonText()
        ' Add any initialization after the InitializeComponent() call.
        Me.latestversion = latestverion
    End Sub

    Private latestversion As ProductLatestVersion
    ''' <summary>
    ''' Set when the user picks a save location and read again when Next is clicked on the download
    ''' page.
    ''' </summary>
    Private downloadPath As String

#Region "Event Handlers"
    'Raised to initialize the download page.
    Private Sub ReleaseNotesPageLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles wpDownload.PageInit
        lcDownloadStatus.Text = String.Empty
        ' Next stays disabled on each visit until client_DownloadFileCompleted turns it on.
        wpDownload.AllowNext = False
        wcMain.NextText = Localizer.NextStepText()
    End Sub

    Private Sub wcMain_NextClick(sender As Object, e As DevExpress.XtraWizard.WizardCommandButtonClickEventArgs) Handles wcMain.NextClick
        If e.Page Is WelcomeWizardPage Then
            Try
                Dim filedialog As New System.Windows.Forms.SaveFileDialog
                'Filter saving extension
                filedialog.Filter = Localizer.FileDialogSaveFilter()
                ' Suggests the last segment of the download URL as the file name, e.g.
                ' ".../setup.exe" gives "setup.exe".
                filedialog.FileName = IO.Path.GetFileName(latestversion.DownloadUrl)
                'If user selects any path otherwise cancel wizard
                If filedialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    downloadPath = filedialog.FileName
                    'start download
                    Using client As New ExtendedWebClient
                        'Set timeout to 20 seconds
                        client.TimeOut = 20000
                        'Start Asynchronous  download
                        client.DownloadFileAsync(New Uri(latestversion.DownloadUrl), downloadPath)
                        'Download completion
                        AddHandler client.DownloadFileCompleted, New System.ComponentModel.AsyncCompletedEventHandler(AddressOf client_DownloadFileCompleted)
                        AddHandler client.DownloadProgressChanged, New Net.DownloadProgressChangedEventHandler(AddressOf client_DownloadProgressChanged)
                    End Using
                Else
                    ' Declining the save dialog ends the whole wizard with Cancel rather than
                    ' moving to the download page.
                    DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Close()
                End If
            Catch ex As Exception
                Utils.Helpers.HandleException(ex)
                e.Handled = False
            End Try
        End If

        If e.Page Is wpDownload Then
            ' Opens the downloaded file through the shell, so an installer runs with its
            ' associated program.
            Process.Start(downloadPath)
        End If
    End Sub

    Private Sub client_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs)
        pbcDownload.Properties.Minimum = 0
        ' Bar values are kept in kilobytes, e.g. 5,242,880 total bytes gives a maximum of 5120.
        ' The status text uses megabytes (1,048,576 bytes each).
        pbcDownload.Properties.Maximum = CInt(e.TotalBytesToReceive / 1024)
        pbcDownload.EditValue = CInt(e.BytesReceived / 1024)
        'Status Text
        lcDownloadStatus.Text = String.Format(DialogLanguage.DownloadingStatusText, (e.BytesReceived / 1048576), (e.TotalBytesToReceive / 1048576))
    End Sub


    Private Sub client_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        ' A failed or cancelled download leaves Next off, so no partial file is started.
        If e.Error IsNot Nothing Then lcDownloadStatus.Text = e.Error.Message
        wpDownload.AllowNext = e.Error Is Nothing AndAlso Not e.Cancelled

    End Sub


#End Region

    Private Sub wcMain_FinishClick(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles wcMain.FinishClick
        ' Finish returns OK to the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub WelcomeWizardPage_PageInit(sender As Object, e As EventArgs) Handles WelcomeWizardPage.PageInit
        wcMain.NextText = Localizer.SetUpdateWizardText
    End Sub
End Class
End Namespace
