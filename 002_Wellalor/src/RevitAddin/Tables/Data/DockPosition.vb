' Four docking sides; Left is zero, the default value.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum DockPosition
        Left
        Right
        Top
        Bottom
    End Enum
End Namespace
