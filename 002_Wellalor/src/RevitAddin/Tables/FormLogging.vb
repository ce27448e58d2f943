Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Namespace Wellalor.RevitAddin.Tables
Public Class FormLogging
    Public Sub New(LoggingData As List(Of DeletingLogItem))
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.TreeListDeleteLog.KeyFieldName = "ID"
        ' Each item nests under the item whose ID matches its HostID.
        Me.TreeListDeleteLog.ParentFieldName = "HostID"
        Me.TreeListDeleteLog.DataSource = LoggingData
    End Sub
    ''' <summary>
    ''' Close returns Cancel, while OK returns Yes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles sbClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
