' Shows a Revit view inside a dialog by hosting a PreviewControl, built from the view's document
' and id, in an element host.
Imports DevExpress.XtraEditors
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Controls

Namespace Wellalor.RevitAddin.Tables.Dialogs
Public Class ElementPreview
    Private _rvtView As Autodesk.Revit.DB.View
    Public Property RevitView() As Autodesk.Revit.DB.View
        Get
            Return _rvtView
        End Get
        Set(ByVal value As Autodesk.Revit.DB.View)
            ' Assigning Nothing is ignored, so the property keeps the last non-null view.
            If (Nothing Is value) Then
                Return
            End If

            If _rvtView IsNot Nothing Then

                If _rvtView.Id <> value.Id Then
                    _rvtView = value
                End If
            End If
            _rvtView = value
        End Set
    End Property

    Public Sub New(ByVal uiview As Autodesk.Revit.DB.View)
        InitializeComponent()

        _rvtView = uiview

        ' This runs after InitializeComponent, which creates the host; a Nothing view fails here.
        ehElementPreviewHost.Child = New PreviewControl(uiview.Document, uiview.Id)

    End Sub
End Class
End Namespace
