Namespace Wellalor.RevitAddin.Tables.Dialogs
    ''' <summary>
    ''' Shows the add-in's product name, version, copyright and description, all taken from its
    ''' assembly information.
    ''' </summary>
    Public Class AboutBox
        Inherits DevExpress.XtraEditors.XtraForm

        ''' <summary>
        ''' Holds all four information lines as one multi-line text.
        ''' </summary>
        Private ReadOnly _info As New DevExpress.XtraEditors.LabelControl()
        Private ReadOnly _ok As New DevExpress.XtraEditors.SimpleButton()

        Public Sub New()
            Text = My.Application.Info.Title
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ' The client area excludes the border and title bar. The button position below is
            ' computed from this size, so the size must be set first.
            ClientSize = New Size(380, 150)

            _info.Text = String.Join(Environment.NewLine, {My.Application.Info.ProductName,
                                                           My.Application.Info.Version.ToString(),
                                                           My.Application.Info.Copyright,
                                                           My.Application.Info.Description})
            _info.Location = New Point(12, 12)
            ' The caption is the enum member's name, "OK".
            _ok.Text = DialogResult.OK.ToString()
            _ok.DialogResult = DialogResult.OK
            ' With the 380 × 150 client area, this puts the button at (293, 115), near the
            ' bottom-right corner.
            _ok.Location = New Point(ClientSize.Width - 87, ClientSize.Height - 35)
            ' The same button is both accept and cancel, so Enter and Esc both close the dialog
            ' with DialogResult.OK.
            AcceptButton = _ok
            CancelButton = _ok
            Controls.Add(_info)
            Controls.Add(_ok)
        End Sub
    End Class
End Namespace
