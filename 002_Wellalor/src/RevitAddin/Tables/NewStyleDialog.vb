' Shows a dialog that collects a name for a new style and the set of style parts to include, one
' check box per StyleIncludes flag. The OK handler rebuilds the flags and the name on every click
' and closes with OK only when both are valid. Otherwise it shows a message and leaves the dialog
' open. Callers read StyleName and StylesInclude after the dialog returns OK.
Imports DevExpress.Skins
Imports DevExpress.UserSkins
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.ComponentModel
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables
Public Class NewStyleDialog

    ''' <summary>
    ''' Runs once per type, before the first dialog is built, so the bonus skins and skinned form
    ''' frames are available to every instance.
    ''' </summary>
    Shared Sub New()
        DevExpress.UserSkins.BonusSkins.Register()
        DevExpress.Skins.SkinManager.EnableFormSkins()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private _StyleName As String
    Public ReadOnly Property StyleName() As String
        Get
            Return _StyleName
        End Get
    End Property

    Private _StylesInclude As StyleIncludes
    Public ReadOnly Property StylesInclude As StyleIncludes
        Get
            Return _StylesInclude
        End Get
    End Property

    Private Sub sbOK_Click(sender As Object, e As EventArgs) Handles sbOK.Click

        ' Resets the flags on each click so boxes unchecked since an earlier rejected click are
        ' dropped. Checking Number Format and Font, for example, yields NumberFormat Or Font.
        _StylesInclude = Utils.StyleIncludes.None

        If ceNumberFormat.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.NumberFormat
        End If

        If ceAlignment.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.Alignment
        End If

        If ceFont.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.Font
        End If

        If ceBorder.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.Border
        End If

        If ceFill.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.Fill
        End If

        If ceProtection.Checked Then
            _StylesInclude = _StylesInclude Or Utils.StyleIncludes.Protection
        End If

        _StyleName = CStr(teStyleName.Text)

        ' An empty name keeps the dialog open and moves focus to the name box. The fields still
        ' hold the values just read.
        If String.IsNullOrEmpty(Me._StyleName) Then
            System.Windows.MessageBox.Show(My.Resources.frmNewStyleDialog_ActionDenied, My.Application.Info.Title, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Me.teStyleName.Focus()
            Exit Sub
        End If

        ' With no box checked, the dialog also stays open.
        If _StylesInclude = Utils.StyleIncludes.None Then
            System.Windows.MessageBox.Show(My.Resources.frmNewStyleDialog_NoOptionSelected, My.Application.Info.Title, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Exit Sub
        End If

        ' Reached only with a non-empty name and at least one flag set.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub sbCancel_Click(sender As Object, e As EventArgs) Handles sbCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' The editor's button clears the name text.
    ''' </summary>
    Private Sub teStyleName_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles teStyleName.ButtonClick
        teStyleName.Text = String.Empty
    End Sub

End Class
End Namespace
