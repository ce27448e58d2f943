' Lets the user pick one visible table column, enter a prefix and a suffix, and set two copy
' options. The constructor pairs each visible column's header text with its column index, Load
' binds these pairs to the lookup and preselects the first, and FormClosing stores the chosen
' index only on OK. Callers read the read-only properties after the dialog closes.
Imports DevExpress.XtraEditors.Controls
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables
Public Class CopyToColumnDialog
    Private CurrentColumn As TableColumn
    ''' <summary>
    ''' Stays 0 unless the dialog closes with OK.
    ''' </summary>
    Private SelectedColumnIndex As Integer
    ''' <summary>
    ''' Item1 is the header text and Item2 is the column index, kept in the order of the visible
    ''' columns.
    ''' </summary>
    Dim DataSource As List(Of Tuple(Of String, Integer)) = New List(Of Tuple(Of String, Integer))
    Public ReadOnly Property SelectedColumIndex As Integer
        Get
            Return SelectedColumnIndex
        End Get
    End Property
    Public ReadOnly Property Prefix As String
        Get
            Return TextEditPrefix.Text
        End Get
    End Property
    Public ReadOnly Property Suffix As String
        Get
            Return TextEditSuffix.Text
        End Get
    End Property
    Public ReadOnly Property CopyFormat As Boolean
        Get
            Return CheckEditCopyStyleFormat.Checked
        End Get
    End Property
    Public ReadOnly Property CopyNumberFormat As Boolean
        Get
            Return CheckEditNumberFormat.Checked
        End Get
    End Property
    Public Sub New(ByVal cols As List(Of TableColumn))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Filter cols which are visible
        Dim visCols = From it As TableColumn In cols Where it.Visible Select it
        For Each VisColumn As TableColumn In visCols
            Me.DataSource.Add(New Tuple(Of String, Integer)(VisColumn.HeaderText, VisColumn.GetColumnIndex))
        Next
    End Sub
    Private Sub CopyToColumDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Item1 and Item2 are the tuple's property names, so the lookup shows header text and
        ' takes the column index as its value.
        LookUpEdit_Columns.Properties.DisplayMember = "Item1"
        LookUpEdit_Columns.Properties.ValueMember = "Item2"

        Me.LookUpEdit_Columns.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Item1", Resources.MultiColumnTable.ColumnHeader))
        Me.LookUpEdit_Columns.Properties.DataSource = Me.DataSource
        ' Requires at least one visible column, since item 0 is read here.
        LookUpEdit_Columns.EditValue = Me.DataSource(0).Item2
    End Sub

    Private Sub CopyToColumDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If Me.DialogResult = DialogResult.OK Then

            ' EditValue holds the selected row's Item2, a column index, converted to Integer.
            SelectedColumnIndex = LookUpEdit_Columns.EditValue

        End If
    End Sub

    Private Sub TextEditPrefix_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles TextEditPrefix.ButtonClick
        ' The editor button clears the field, and the suffix field does the same through
        ' ResetText.
        TextEditPrefix.Text = String.Empty
    End Sub

    Private Sub TextEditSuffix_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles TextEditSuffix.ButtonClick
        TextEditSuffix.ResetText()
    End Sub
End Class
End Namespace
