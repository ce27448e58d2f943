Namespace Wellalor.RevitAddin.Tables.Licensing
''' <summary> Product latest version </summary>
Public Class ProductLatestVersion
    ''' <summary>
    ''' The constructor takes no arguments; every property stays Nothing until it is set.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary> Latest version </summary>
    Public Property Version As Version

    ''' <summary> Download url </summary>
    Public Property DownloadUrl As String

    ''' <summary> Release note </summary>
    Public Property ReleaseNote As String
End Class
End Namespace
