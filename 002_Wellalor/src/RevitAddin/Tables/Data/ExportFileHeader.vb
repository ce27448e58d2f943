Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary> Header of an exported column: its caption on each header level, top level first. </summary>
    Public Class ExportFileHeader
        Private ReadOnly _captions As List(Of String)

        Public Sub New(captions As IEnumerable(Of String))
            _captions = captions.ToList()
        End Sub

        Public Function GetHeaderCaptions() As List(Of String)
            Return _captions
        End Function
    End Class

    Partial Public Class Table
        Private Const exc_paramheaderemptyornull As String = "headers"
    End Class
End Namespace
