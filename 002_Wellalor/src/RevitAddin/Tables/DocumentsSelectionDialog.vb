' A dialog for picking documents from a checked list; the ticked ones are copied into
' SelectedDocuments when OK is clicked. Candidates come from a caller's list or from the Revit
' application's open documents, and are bound to the list box on load.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Namespace Wellalor.RevitAddin.Tables
Public Class DocumentsSelectionDialog
    Dim Documents As New List(Of DocumentItem)
    Public SelectedDocuments As New List(Of DocumentItem)
    Sub New(ByVal Documents As List(Of DocumentItem))
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Documents = Documents
    End Sub
    Sub New(ByVal RevitDBDocument As Document)
        ' This call is required by the designer.
        InitializeComponent()
        Documents.Clear()
        For Each RevitDoc As Document In RevitDBDocument.Application.Documents
            ' Skips linked documents and the calling document, matched by title, so another open
            ' document with the same title is also left out.
            If Not RevitDoc.IsLinked AndAlso RevitDoc.Title <> RevitDBDocument.Title Then
                Documents.Add(New DocumentItem(RevitDoc, DocumentType.Document))
            End If
        Next
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub DocumentsSelectionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        clbDocuments.DisplayMember = "DocumentGroupName"
        clbDocuments.ValueMember = "DocumentGroupName"
        ' sbOK_Click reads IsSelected, so the check state relies on this binding.
        clbDocuments.CheckMember = "IsSelected"
        clbDocuments.DataSource = Documents
        clbDocuments.ForceInitialize()
        ' A lone candidate is ticked in advance.
        If Documents.Count = 1 Then
            clbDocuments.SetItemChecked(0, True)
        End If
    End Sub

    Private Sub sbOK_Click(sender As Object, e As EventArgs) Handles sbOK.Click
        ' This is rebuilt on each OK click and stays empty if OK is never clicked.
        SelectedDocuments = Documents.Where(Function(it) it.IsSelected).ToList()
    End Sub
End Class
End Namespace
