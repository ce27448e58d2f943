' Holds a window's saved size, start position and maximized state together.
Imports System.Drawing

Namespace Wellalor.RevitAddin.Tables.Configuration

    Public Class GUILayout

        Public Property FormSize As Drawing.Size
        Public Property StartPosition As Drawing.Point
        Public Maximized As Boolean

    End Class

End Namespace
