' Shows an exception's message in a modal form, with the full exception text in a details box that
' a button toggles by resizing the form.
Namespace Wellalor.RevitAddin.Tables.Dialogs
Public Class ErrorDialog

    Public Sub New(ex As Exception)
        InitializeComponent()
        lcMessage.Text = ex.Message
        recDetails.Text = ex.ToString()
    End Sub

    Public Shared Function Show(ByVal ex As Exception) As System.Windows.Forms.DialogResult
       
        ' The form is disposed once the modal dialog closes, and its result is passed back to the
        ' caller.
        Using dialog As New ErrorDialog(ex)
            Return dialog.ShowDialog()
        End Using
    End Function

    Private Sub sbShowDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbShowDetails.Click
        If (Me.recDetails.Visible = True) Then
            Me.recDetails.Visible = False
            Me.Height = Me.Height - Me.recDetails.Height
            Return
        End If
        Me.recDetails.Visible = True
        Me.Height = Me.Height + Me.recDetails.Height
    End Sub
End Class
End Namespace
