' Kinds of document source; ActiveDocument is zero, the default.
Namespace Wellalor.RevitAddin.Tables
    Public Enum DocumentType
        ActiveDocument
        Document
        LinkedDocument
    End Enum
End Namespace
