' Runs the add-in's main command. It sets up MyRegistry with the active document, makes sure
' global settings exist, forces TLS 1.2, and then validates the license. Only a valid license
' leads on to the optional update check and to the main form, shown modally over the Revit window;
' otherwise the command returns Failed. Flags in MyRegistry are cleared after the trial warning
' and the update check, so later runs skip them while the flags stay False. Any exception is
' wrapped with a command-failed message, passed to the helpers' handler, and reported as Failed.
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Imports Wellalor.RevitAddin.Tables.Dialogs
Imports Wellalor.RevitAddin.Tables.Licensing
Imports Wellalor.RevitAddin.Tables.Utils


Namespace Wellalor.RevitAddin.Tables
    <Regeneration(RegenerationOption.Manual)> _
    <Transaction(TransactionMode.Manual)> _
    Public Class MainCommand
        Implements IExternalCommand

        Public Function Execute(commandData As ExternalCommandData, _
                                ByRef message As String, _
                                elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute

            Try

                ' This runs before Validate and CheckUpdate, which both read the license manager
                ' and flags from MyRegistry.
                MyRegistry.Initialize(commandData.Application.ActiveUIDocument)

                ' Settings can be Nothing on first use. A fresh instance keeps the later
                ' CheckUpdateOnStartup read from failing, and it leaves that option False, so no
                ' update check runs.
                If My.Settings.GlobalSettings Is Nothing Then
                    My.Settings.GlobalSettings = New Configuration.GlobalSettings()
                End If

                ' The protocol is set process-wide before the license and update checks run.
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                Dim isLicensedOK As Boolean = Validate() 'License validation

                If Not isLicensedOK Then
                    Return Result.Failed
                Else
                    '... check update
                    CheckUpdate()
                    Using form As New MainForm(commandData.Application.ActiveUIDocument)
                        '... Show main form
                        form.ShowDialog(New RevitWindow)
                    End Using
                End If

                Return Result.Succeeded


            Catch ex As Exception

                Utils.Helpers.HandleException(New ApplicationException(My.Resources.CommandFailed + "", ex))

                Return Result.Failed
            End Try
        End Function

        ''' <summary>
        ''' Checks the license for this machine. If the check fails, it shows any reason given,
        ''' opens the license wizard, and checks once more, returning that second result. A valid
        ''' evaluation license with fewer than 5 days left shows a warning once: 4 days warns and 5
        ''' does not.
        ''' </summary>
        Private Function Validate() As Boolean

            Dim reason As String = String.Empty
            Dim isLicensed As Boolean
            Dim validator As LicenseValidator
            Dim daysOutOfWarningPeriod As Boolean

            validator = MyRegistry.GetLicenseManager
            isLicensed = validator.ValidateLicenseAtStartup(Environment.MachineName, daysOutOfWarningPeriod, reason)

            If Not isLicensed Then

                ' An empty reason shows no error, but the wizard still opens.
                If Not String.IsNullOrEmpty(reason) Then Utils.Helpers.ShowError(reason)

                Using wizard As New LicenseWizard()
                    wizard.ShowDialog()
                End Using

                isLicensed = validator.ValidateLicenseAtStartup(Environment.MachineName, daysOutOfWarningPeriod, reason)


            End If

            If isLicensed AndAlso validator.IsEvaluation AndAlso MyRegistry.ShowTrialExpirationWarning AndAlso validator.RemainingDays < 5 Then
                Utils.Helpers.ShowWarning(String.Format(My.Resources.TrialExpiresInDays, validator.RemainingDays))
                MyRegistry.ShowTrialExpirationWarning = False
            End If

            Return isLicensed

        End Function

        ''' <summary>
        ''' Runs only when both the user setting and the registry flag are on.
        ''' </summary>
        Private Sub CheckUpdate()

            If My.Settings.GlobalSettings.CheckUpdateOnStartup AndAlso MyRegistry.CheckUpdateOnStartup Then

                Dim checkVersion As ProductLatestVersion
                Dim validator As LicenseValidator

                ' The flag is cleared before the request, so the check is not retried even if
                ' GetLatestVersion throws.
                MyRegistry.CheckUpdateOnStartup = False

                validator = MyRegistry.GetLicenseManager()

                checkVersion = validator.GetLatestVersion()

                ' The dialog appears only for a strictly newer version that has a download link. A
                ' missing result, an equal or older version, or an empty link shows nothing.
                If checkVersion IsNot Nothing AndAlso checkVersion.Version > My.Application.Info.Version AndAlso Not String.IsNullOrEmpty(checkVersion.DownloadUrl) Then

                    Using dialog As New UpdateDialog(checkVersion)
                        If dialog.ShowDialog() = DialogResult.OK Then
                        End If
                    End Using
                End If

            End If
        End Sub

    End Class

End Namespace
