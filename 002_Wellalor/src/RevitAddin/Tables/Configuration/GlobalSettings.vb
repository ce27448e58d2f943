' Groups settings shared across projects: preview size, update-check and progress options,
' start-file mode and path, and table presets kept as one XML string.
Imports System.Drawing

Namespace Wellalor.RevitAddin.Tables.Configuration

    Public Class GlobalSettings

        Public PreviewImageSize As Size
        Public IgnoreCellWithFormulaOnUpdate As Boolean
        Public StartFileMode As StartFileMode
        Public DefaultStartFilePath As String

        ''' <summary>
        ''' Пресеты таблиц в виде XML-строки
        ''' </summary>
        Public TablePresetsXmlString As String
        Public IsExpertMode As Boolean

        Public CheckUpdateOnStartup As Boolean

        Public HideProgressBar As Boolean

    End Class
End Namespace
