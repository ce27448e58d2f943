Imports Wellalor.RevitAddin.Tables.Configuration

Namespace Wellalor.RevitAddin.Tables.Dialogs
    ''' <summary>
    ''' Edits My.Settings.GlobalSettings; OK writes the values back and saves the settings.
    ''' </summary>
    Public Class SettingDialog
        Inherits DevExpress.XtraEditors.XtraForm

        ''' <summary>
        ''' These controls hold the edited values until the dialog closes. SettingDialog_FormClosing
        ''' copies them back, so a control added here also needs its setting copied there.
        ''' </summary>
        Private ReadOnly cbIgnoreCellWithFormula As New CheckBox With {.Text = "Leave cells with formulas out of updates", .AutoSize = True}
        Private ReadOnly cbExpertMode As New CheckBox With {.Text = "Expert mode (all attribute sources)", .AutoSize = True}
        Private ReadOnly cbCheckUpdate As New CheckBox With {.Text = "Check for updates on start", .AutoSize = True}
        Private ReadOnly cbHideProgressBar As New CheckBox With {.Text = "Hide the progress bar", .AutoSize = True}
        Private ReadOnly cmbStartFileMode As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
        Private ReadOnly txtStartFile As New TextBox With {.Width = 360}

        Public Sub New()
            ' When no settings were ever stored, the controls start from the defaults of a new
            ' GlobalSettings. The dialog never writes to this object; the closing handler reads
            ' the settings again.
            Dim settings As GlobalSettings = If(My.Settings.GlobalSettings, New GlobalSettings())
            Text = My.Application.Info.Title
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            StartPosition = FormStartPosition.CenterParent
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            ' The combo lists every StartFileMode value. The stored value is selected in the Load
            ' handler, after the data binding has filled the items, not in the constructor.
            cmbStartFileMode.DataSource = [Enum].GetValues(GetType(StartFileMode))
            cbIgnoreCellWithFormula.Checked = settings.IgnoreCellWithFormulaOnUpdate
            cbExpertMode.Checked = settings.IsExpertMode
            cbCheckUpdate.Checked = settings.CheckUpdateOnStartup
            cbHideProgressBar.Checked = settings.HideProgressBar
            txtStartFile.Text = settings.DefaultStartFilePath
            ' Because each button has a DialogResult, a click closes the form with that result.
            ' AcceptButton and CancelButton map Enter and Esc to these buttons, so Esc closes as
            ' Cancel and nothing is written.
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            AcceptButton = ok
            CancelButton = cancel
            ' The top-down flow sizes itself, and so does the form (GrowAndShrink), so no control
            ' needs a size set by hand besides the combo and text box widths.
            Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10)}
            Dim buttons As New FlowLayoutPanel With {.AutoSize = True}
            buttons.Controls.AddRange(New Control() {ok, cancel})
            layout.Controls.AddRange(New Control() {cbIgnoreCellWithFormula, cbExpertMode, cbCheckUpdate, cbHideProgressBar,
                New Label With {.Text = "Start with", .AutoSize = True}, cmbStartFileMode,
                New Label With {.Text = "Default file", .AutoSize = True}, txtStartFile, buttons})
            Controls.Add(layout)
            ' The lambda captures the settings read above, so the selection shows the value stored
            ' when the dialog was built.
            AddHandler Load, Sub() cmbStartFileMode.SelectedItem = settings.StartFileMode
            AddHandler FormClosing, AddressOf SettingDialog_FormClosing
        End Sub

        Private Sub SettingDialog_FormClosing(sender As Object, e As FormClosingEventArgs)
            ' This handler runs on every close. Only an OK result writes, so Cancel, Esc and the
            ' title-bar close all leave the stored settings as they were.
            If DialogResult <> DialogResult.OK Then Return
            ' The settings are read again here and only these six properties are overwritten, so
            ' any other property of a stored GlobalSettings keeps its value.
            Dim settings As GlobalSettings = If(My.Settings.GlobalSettings, New GlobalSettings())
            settings.IgnoreCellWithFormulaOnUpdate = cbIgnoreCellWithFormula.Checked
            settings.IsExpertMode = cbExpertMode.Checked
            settings.CheckUpdateOnStartup = cbCheckUpdate.Checked
            settings.HideProgressBar = cbHideProgressBar.Checked
            ' SelectedItem is one of the boxed values from Enum.GetValues, so CType only unboxes
            ' it.
            settings.StartFileMode = CType(cmbStartFileMode.SelectedItem, StartFileMode)
            settings.DefaultStartFilePath = txtStartFile.Text
            ' Assigning back is needed when the stored value was Nothing and a new object was made
            ' above. Save then persists the user settings.
            My.Settings.GlobalSettings = settings
            My.Settings.Save()
        End Sub
    End Class

    ''' <summary> Settings commands of the application menu. </summary>
    Friend Module SettingCommands

        ''' <summary>
        ''' Using disposes the form once ShowDialog returns. The result is passed on, so the caller
        ''' can tell an OK, which saved the settings, from any other close.
        ''' </summary>
        Public Function ShowSettings(owner As IWin32Window) As DialogResult
            Using dialog As New SettingDialog()
                Return dialog.ShowDialog(owner)
            End Using
        End Function

        ''' <summary> Reads the stored settings again; what was never stored starts new. </summary>
        Public Sub LoadSettings(owner As Form)
            ' Reload discards unsaved in-memory changes and rereads the stored values. The two
            ' checks after it ensure that later readers never meet Nothing for either object.
            My.Settings.Reload()
            If My.Settings.GlobalSettings Is Nothing Then My.Settings.GlobalSettings = New GlobalSettings()
            If My.Settings.LastGUILayout Is Nothing Then My.Settings.LastGUILayout = New GUILayout()
        End Sub

        ''' <summary> Whether the settings are saved when the application ends (My.Settings' auto-save). </summary>
        Public Function IsAutoSaveEnabled(owner As Form) As Boolean
            Return My.Application.SaveMySettingsOnExit
        End Function

    End Module
End Namespace
