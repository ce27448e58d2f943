' Wraps a Revit Document together with a caller-supplied DocumentType and a selection flag that
' can be changed later. The title is read once when the item is built, and ToString returns it, so
' anything that displays the item as text shows the document title.
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables
Public Class DocumentItem
    Private _Title As String = String.Empty
    Private _Document As Document
    Private _DocumentType As DocumentType
    Private _IsSelected As Boolean = False

    Sub New(ByVal RevitDocument As Document, ByVal DocumentType As DocumentType)
        ' The title is copied here, not read from the document each time, so the Title property
        ' keeps the value it had at construction.
        _Title = RevitDocument.Title
        _Document = RevitDocument

        _DocumentType = DocumentType
    End Sub

    Public ReadOnly Property Title() As String
        Get
            Return _Title
        End Get
    End Property

    Public ReadOnly Property Document() As Document
        Get
            Return _Document
        End Get
    End Property

    Public ReadOnly Property DocumentType() As DocumentType
        Get
            Return _DocumentType
        End Get
    End Property

    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal Value As Boolean)
            _IsSelected = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _Title
    End Function

End Class
End Namespace
