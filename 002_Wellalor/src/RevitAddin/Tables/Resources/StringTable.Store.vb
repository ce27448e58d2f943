' The add-in's numbered string table; its texts are hidden and are not part of this source, so a lookup finds none.
Namespace StringStore
    Friend Module StringTable
        Friend Function GetString(id As Integer) As String
            Return Nothing
        End Function
    End Module
End Namespace
