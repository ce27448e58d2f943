' Kinds of starting file; EmptyFile is zero, the unset default.
Namespace Wellalor.RevitAddin.Tables.Configuration
    Public Enum StartFileMode
        EmptyFile
        DefaultFile
        ProjectDefaultFile
    End Enum
End Namespace
