' Holds descriptive data about a Revit parameter: its name and UI name, category, integer id,
' whether it is built-in, shared or project-defined, and whether it is read-only. ToString returns
' the UI name for display.
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables
Public Class ParameterItem
    Public Enum ParameterDefinitionType
        BuiltIn
        [Shared]
        Project
    End Enum

    Public Property Name() As String

    Public Property NameUI() As String

    Public Property CategoryName() As String

    Public Property ID() As Integer

    Public Property DefinitionType() As ParameterDefinitionType

    Public Property IsReadOnly() As Boolean


    Public ReadOnly Property RevitParamter() As Parameter

    Public Overrides Function ToString() As String
        Return Me.NameUI
    End Function
End Class
End Namespace
