' Filter extents, from the whole project down to the selection; Project is zero.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum FilterScope
        Project
        CurrentView
        Selection
    End Enum
End Namespace
