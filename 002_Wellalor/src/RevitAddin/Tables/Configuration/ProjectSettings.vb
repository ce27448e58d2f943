' Per-project settings holding a start file path, which starts out empty.
Namespace Wellalor.RevitAddin.Tables.Configuration
    Public Class ProjectSettings

        Public Property StartFilePath As String

        Public Sub New()

            StartFilePath = String.Empty

        End Sub

    End Class

End Namespace
