' Records a Revit element as one log row. The constructor reads everything once: name, category
' name, integer id, whether it is an element type or an instance, its runtime class, and
' optionally a host element's id. Later reads use only these stored values and never go back to
' the element.
Imports Autodesk.Revit.DB
Namespace Wellalor.RevitAddin.Tables

    Public Class DeletingLogItem

        Public Enum RevitElementType
            isType = 0
            isInstance = 1
        End Enum

        Public ReadOnly Property ElementName As String
        Public ReadOnly Property HostID As Integer
        Public ReadOnly Property Category As String
        Public ReadOnly Property Type As RevitElementType
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property isDependent As Boolean

        Dim _classType As System.Type

        Public ReadOnly Property ObjectTypeName As String
            Get
                Dim dotIndex As Integer
                Dim classString As String
                classString = _classType.ToString
                ' Keeps the text after the last dot, so a runtime class Autodesk.Revit.DB.Wall
                ' gives "Wall". A name with no dot gives an empty string.
                dotIndex = classString.LastIndexOf("."c)
                If dotIndex <> -1 Then
                    Return classString.Substring(dotIndex + 1)
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        Public Sub New(ByVal RevitElement As Element, Optional ByVal RevitHostElement As Element = Nothing)
            If RevitElement.Category Is Nothing Then
                ' An element without a category gets an empty category name rather than Nothing.
                Category = ""
            Else
                Category = RevitElement.Category.Name
            End If
            ' The defaults are HostID -1 with isDependent False. Both change only when a host
            ' element is passed.
            HostID = -1
            isDependent = False
            Type = RevitElementType.isInstance
            ' Any ElementType subclass counts as a type. Every other element stays an instance.
            If (TypeOf RevitElement Is ElementType) Then
                Type = RevitElementType.isType
            End If
            _classType = RevitElement.GetType()
            ID = RevitElement.Id.IntegerValue
            If RevitHostElement IsNot Nothing Then
                HostID = RevitHostElement.Id.IntegerValue
                isDependent = True
            End If
            ElementName = RevitElement.Name
        End Sub
    End Class
End Namespace
